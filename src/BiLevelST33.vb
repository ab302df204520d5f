''' <summary>
''' Specialises the BiLevelST device class for one device type. It sets that device's parameter
''' ranges and defaults, lays out the patient form and the parameter popup, draws the axes of the
''' settings chart, and copies device parameters into the settings and end-check forms.
''' DefStructPara stores pressures and times as scaled integers (Value, Min, Max, Convert,
''' ConvertAdd, VStep), and every other method turns them into text by dividing by Convert or VStep
''' and adding ConvertAdd. The patient DesignView and the settings WriteValuesOfView build some
''' controls only while the form's IsInitialized flag is False, and DesignView sets that flag once
''' its layout succeeds. Most methods catch their own exceptions and either show them only when
''' Debugvar is set or log them, so a failure leaves a form partly updated instead of raising.
''' </summary>
Public Class BiLevelST33
    Inherits BiLevelST

    ''' <summary>
    ''' Subclass constructor for setting device specific parameters
    ''' </summary> 
    Public Sub New()
        ' The constructor only assigns fields. The parameter table is filled later by
        ' DefStructPara, so nothing set here depends on DevicePara.
        ShowAll = True
        Bound = Deklarationen.EnumBounds.Bound95

        ' wait time of 0,5 seconds
        Deklarationen.WaitTime = 500
    End Sub

#Region " DesignView "

    ''' <summary> 
    ''' Updates FrmPatient with device specific controls
    ''' 
    ''' </summary>
    ''' <remarks>Panelbar has four different modes: Nasal CPAP, Mask CPAP, Nasal Bilevel, Mask Bilevel</remarks>
    ''' <param name="Frm">Patient Data input form</param>
    Public Overloads Overrides Function DesignView(ByVal Frm As FrmPatient) As Object
        ' Lays out the patient form in proportion to its current size, in three boxes: patient
        ' data, display data and character. It fills them from PatientPara and DevicePara. Sizes
        ' flow from top to bottom: the patient box height becomes final only after the accept and
        ' reset buttons are placed, and the display and character boxes get the height that
        ' remains.
        Dim Pen As New Pen(Color.DarkGoldenrod)
        Dim PanelGap As Long
        Dim SFormat As New StringFormat
        Dim I1 As Integer
        Dim PnlWidth As Long
        Dim PnlHeight As Long, X As Long, Y As Long
        Dim FrmWidth As Long, FrmHeight As Long
        Dim BtnWidth As Integer
        Dim LngIdx As Integer

        Try
            SFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            ' Brush is an inherited field that UpdateSettingsGraphicDisplay later recolours. The
            ' old instance is disposed before it is replaced, so repeated layout calls do not
            ' leave brushes behind.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' ***************************************************************************************************
            ' patient box
            FrmWidth = Frm.Width
            FrmHeight = Frm.Height
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' The patient box starts at 94 % of the form width and 45 % of its height, 3 % from
            ' the top and 4 % from the left. This height is only provisional and is replaced
            ' further down by one fitted to the buttons. Every row size below is derived from the
            ' provisional height, so changing the 0.45 factor rescales all patient rows.
            Frm.PnlPatient.Width = CInt(FrmWidth * 0.94)
            Frm.PnlPatient.Height = CInt(FrmHeight * 0.45)
            Frm.PnlPatient.Top = CInt(FrmHeight * 0.03)
            Frm.PnlPatient.Left = CInt(FrmWidth * 0.04)
            Frm.PnlPatient.Parent = Frm

            Frm.LblPatient.Font = FontHead
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            ' Captions come from the language tables on PRFrmMain by fixed index. With AutoSize
            ' on, the labels grow to whatever length the current language gives.
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = CInt(0.03 * Frm.PnlPatient.Width)
            ' These offsets come from the provisional box size. They are reused as the bottom
            ' margin of the patient box and as the caption position of the display and character
            ' boxes.
            Frm.LblPatient.Top = CInt(0.015 * Frm.PnlPatient.Height)

            ' the standard button height is datermined by the search button
            PnlHeight = CLng(0.1 * Frm.PnlPatient.Height)
            ' the standard width of the textbox is two times the search button
            PnlWidth = CLng(0.9174468085106382 * Frm.PnlPatient.Width / 2)

            ' the left side
            X = CLng(0.01 * Frm.PnlPatient.Width)
            ' the upper point of the patient id panel
            Y = CLng(0.12 * Frm.PnlPatient.Height)
            ' the distance between the panels
            PanelGap = CLng(0.01 * Frm.PnlPatient.Height)

            ' Patient ID
            Frm.PnlPatID.Left = CInt(X)
            ' Each left-column row is one panel of PnlWidth by PnlHeight at (X, Y). The caption
            ' sits at 2 % of the row width and the input at 37 %, 60 % wide so it ends at 97 %.
            ' Both are centred vertically by (PnlHeight - control height) / 2. Rows start at 12 %
            ' of the patient box height, and each next row moves down PnlHeight + PanelGap, which
            ' is 11 % of that height.
            Frm.PnlPatID.Top = CInt(Y)
            Frm.PnlPatID.Width = CInt(PnlWidth)
            Frm.PnlPatID.Height = CInt(PnlHeight)
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = CInt(0.02 * PnlWidth)
            Frm.LblPatID.Top = CInt((PnlHeight - Frm.LblPatID.Height) / 2)
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)
            Frm.TxtPatID.Height = CInt(PnlHeight * 0.9)
            Frm.TxtPatID.Width = CInt(PnlWidth * 0.6)
            Frm.TxtPatID.Left = CInt(0.37 * PnlWidth)
            Frm.TxtPatID.Top = CInt((PnlHeight - Frm.TxtPatID.Height) / 2)
            Frm.TxtPatID.ForeColor = Color.Black
            ' The stored patient value is assigned to Text through implicit conversion, with no
            ' explicit formatting.
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value

            ' Last name
            Y = Y + PnlHeight + PanelGap
            ' This row repeats the ID row layout one step lower. First name, sex, birthday,
            ' street, city, zip and phone follow the same pattern, so a new row needs only the Y
            ' increment and the same relative offsets.
            Frm.PnlLName.Left = CInt(X)
            Frm.PnlLName.Top = CInt(Y)
            Frm.PnlLName.Width = CInt(PnlWidth)
            Frm.PnlLName.Height = CInt(PnlHeight)
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = CInt(0.02 * PnlWidth)
            Frm.LblLName.Top = CInt((PnlHeight - Frm.LblLName.Height) / 2)
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)
            Frm.TxtLName.Height = CInt(PnlHeight * 0.9)
            Frm.TxtLName.Width = CInt(PnlWidth * 0.6)
            Frm.TxtLName.Left = CInt(0.37 * PnlWidth)
            Frm.TxtLName.Top = CInt((PnlHeight - Frm.TxtLName.Height) / 2)
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value

            ' First name
            Y = Y + PnlHeight + PanelGap
            Frm.PnlFName.Left = CInt(X)
            Frm.PnlFName.Top = CInt(Y)
            Frm.PnlFName.Width = CInt(PnlWidth)
            Frm.PnlFName.Height = CInt(PnlHeight)
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = CInt(0.02 * PnlWidth)
            Frm.LblFName.Top = CInt((PnlHeight - Frm.LblFName.Height) / 2)
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)
            Frm.TxtFName.Height = CInt(PnlHeight * 0.9)
            Frm.TxtFName.Width = CInt(PnlWidth * 0.6)
            Frm.TxtFName.Left = CInt(0.37 * PnlWidth)
            Frm.TxtFName.Top = CInt((PnlHeight - Frm.TxtFName.Height) / 2)
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value

            ' Sex
            Y = Y + PnlHeight + PanelGap
            Frm.PnlSex.Left = CInt(X)
            Frm.PnlSex.Top = CInt(Y)
            Frm.PnlSex.Width = CInt(PnlWidth)
            Frm.PnlSex.Height = CInt(PnlHeight)
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = CInt(0.02 * PnlWidth)
            Frm.LblSex.Top = CInt((PnlHeight - Frm.LblSex.Height) / 2)
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)
            Frm.RBtnMale.Height = CInt(PnlHeight * 0.9)
            Frm.RBtnFemale.Height = CInt(PnlHeight * 0.9)
            ' The two sex options share the 60 % input area. Each is 30 % of the row wide, male
            ' starting at 37 % and female at 67 %.
            Frm.RBtnMale.Width = CInt((PnlWidth * 0.6) / 2)
            Frm.RBtnFemale.Width = CInt((PnlWidth * 0.6) / 2)
            Frm.RBtnMale.Left = CInt(0.37 * PnlWidth)
            Frm.RBtnMale.Top = CInt((PnlHeight - Frm.RBtnMale.Height) / 2)
            Frm.RBtnFemale.Left = CInt(0.67 * PnlWidth)
            Frm.RBtnFemale.Top = CInt((PnlHeight - Frm.RBtnFemale.Height) / 2)
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Sex is a number: 1 checks the male option and 2 the female option. Any other value,
            ' such as 0, clears both, so no option is preselected.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            ' Birthday
            Y = Y + PnlHeight + PanelGap
            Frm.PnlBirthday.Left = CInt(X)
            Frm.PnlBirthday.Top = CInt(Y)
            Frm.PnlBirthday.Width = CInt(PnlWidth)
            Frm.PnlBirthday.Height = CInt(PnlHeight)
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = CInt(0.02 * PnlWidth)
            Frm.LblBirthday.Top = CInt((PnlHeight - Frm.LblBirthday.Height) / 2)
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)
            Frm.TxtBirthday.Height = CInt(PnlHeight * 0.9)
            ' The width comes from PnlBirthday.Width, which was just set to PnlWidth, so the
            ' result matches the other rows' inputs.
            Frm.TxtBirthday.Width = CInt(Frm.PnlBirthday.Width * 0.6)
            Frm.TxtBirthday.Left = CInt(0.37 * PnlWidth)
            Frm.TxtBirthday.Top = CInt((PnlHeight - Frm.TxtBirthday.Height) / 2)
            Frm.TxtBirthday.ForeColor = Color.Black
            ' A zero birthday leaves the text box unchanged, so nothing is converted for an empty
            ' value.
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
                ' The birthday is packed into one integer: year times 65536, plus month times 256,
                ' plus day. For 1980-05-17 the stored value is 129762577; \ 65536 gives 1980, \
                ' 256 then And 255 gives 5, and And 255 alone gives 17.
                Frm.TxtBirthday.Text = DateSerial(PatientPara(PatientNames.Birthday).Value \ 65536, (PatientPara(PatientNames.Birthday).Value \ 256) And 255, (PatientPara(PatientNames.Birthday).Value) And 255)
            End If

            ' Street
            Y = Y + PnlHeight + PanelGap
            Frm.PnlStreet.Left = CInt(X)
            Frm.PnlStreet.Top = CInt(Y)
            Frm.PnlStreet.Width = CInt(PnlWidth)
            Frm.PnlStreet.Height = CInt(PnlHeight)
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = CInt(0.02 * PnlWidth)
            Frm.LblStreet.Top = CInt((PnlHeight - Frm.LblStreet.Height) / 2)
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)
            Frm.TxtStreet.Height = CInt(PnlHeight * 0.9)
            Frm.TxtStreet.Width = CInt(PnlWidth * 0.6)
            Frm.TxtStreet.Left = CInt(0.37 * PnlWidth)
            Frm.TxtStreet.Top = CInt((PnlHeight - Frm.TxtStreet.Height) / 2)
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value

            ' City
            Y = Y + PnlHeight + PanelGap
            Frm.PnlCity.Left = CInt(X)
            Frm.PnlCity.Top = CInt(Y)
            Frm.PnlCity.Width = CInt(PnlWidth)
            Frm.PnlCity.Height = CInt(PnlHeight)
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = CInt(0.02 * PnlWidth)
            Frm.LblCity.Top = CInt((PnlHeight - Frm.LblCity.Height) / 2)
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)
            Frm.TxtCity.Height = CInt(PnlHeight * 0.9)
            Frm.TxtCity.Width = CInt(PnlWidth * 0.6)
            ' TxtCity is placed relative to PnlCity.Width rather than PnlWidth; both are equal
            ' after the width assignment above.
            Frm.TxtCity.Left = CInt(0.37 * Frm.PnlCity.Width)
            Frm.TxtCity.Top = CInt((PnlHeight - Frm.TxtCity.Height) / 2)
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value

            ' Zip
            Y = Y + PnlHeight + PanelGap
            Frm.PnlZipCode.Left = CInt(X)
            Frm.PnlZipCode.Top = CInt(Y)
            Frm.PnlZipCode.Width = CInt(PnlWidth)
            Frm.PnlZipCode.Height = CInt(PnlHeight)
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = CInt(0.02 * PnlWidth)
            Frm.LblZipCode.Top = CInt((PnlHeight - Frm.LblZipCode.Height) / 2)
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)
            Frm.TxtZipCode.Height = CInt(PnlHeight * 0.9)
            Frm.TxtZipCode.Width = CInt(PnlWidth * 0.6)
            Frm.TxtZipCode.Left = CInt(0.37 * PnlWidth)
            Frm.TxtZipCode.Top = CInt((PnlHeight - Frm.TxtZipCode.Height) / 2)
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value

            ' Phone
            Y = Y + PnlHeight + PanelGap
            Frm.PnlPhone.Left = CInt(X)
            Frm.PnlPhone.Top = CInt(Y)
            Frm.PnlPhone.Width = CInt(PnlWidth)
            Frm.PnlPhone.Height = CInt(PnlHeight)
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = CInt(0.02 * PnlWidth)
            Frm.LblPhone.Top = CInt((PnlHeight - Frm.LblPhone.Height) / 2)
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)
            Frm.TxtPhone.Height = CInt(PnlHeight * 0.9)
            Frm.TxtPhone.Width = CInt(PnlWidth * 0.6)
            Frm.TxtPhone.Left = CInt(0.37 * PnlWidth)
            Frm.TxtPhone.Top = CInt((PnlHeight - Frm.TxtPhone.Height) / 2)
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value


            ' ********************************************** Kolumne 2 *******************************
            Y = Frm.PnlPatID.Top
            ' The right column starts at about 53.13 % of the patient box width. PnlWidth is about
            ' 45.87 % of that width (0.9174... / 2), so the column ends at exactly 99 %, mirroring
            ' the 1 % left margin of the first column. Y restarts at the first row so both columns
            ' align row by row.
            X = CLng(0.5312765957446809 * Frm.PnlPatient.Width)

            ' Weight
            Frm.PnlWeight.Left = CInt(X)
            Frm.PnlWeight.Top = CInt(Y)
            Frm.PnlWeight.Width = CInt(PnlWidth)
            Frm.PnlWeight.Height = CInt(PnlHeight)
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = CInt(0.02 * PnlWidth)
            Frm.LblWeight.Top = CInt((PnlHeight - Frm.LblWeight.Height) / 2)
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)
            Frm.TxtWeight.Height = CInt(PnlHeight * 0.9)
            ' The weight row holds a narrow 20 % input at 37 %, a unit label at 58 % and two unit
            ' options of 15 % each at 68 % and 83 %, ending at 98 % of the row.
            Frm.TxtWeight.Width = CInt(PnlWidth * 0.2)
            Frm.TxtWeight.Left = CInt(0.37 * PnlWidth)
            Frm.TxtWeight.Top = CInt((PnlHeight - Frm.TxtWeight.Height) / 2)
            Frm.TxtWeight.ForeColor = Color.Black
            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = CInt(0.58 * PnlWidth)
            Frm.LblWeightUnit.Top = CInt((PnlHeight - Frm.LblWeightUnit.Height) / 2)
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnKg.Height = CInt(PnlHeight * 0.9)
            Frm.RBtnLb.Height = CInt(PnlHeight * 0.9)
            Frm.RBtnKg.Width = CInt(PnlWidth * 0.15)
            Frm.RBtnLb.Width = CInt(PnlWidth * 0.15)
            Frm.RBtnKg.Left = CInt(0.68 * PnlWidth)
            Frm.RBtnKg.Top = CInt((PnlHeight - Frm.RBtnKg.Height) / 2)
            Frm.RBtnLb.Left = CInt(0.83 * PnlWidth)
            Frm.RBtnLb.Top = CInt((PnlHeight - Frm.RBtnLb.Height) / 2)
            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Height
            Y = Y + PnlHeight + PanelGap
            Frm.PnlHeight.Left = CInt(X)
            Frm.PnlHeight.Top = CInt(Y)
            Frm.PnlHeight.Width = CInt(PnlWidth)
            Frm.PnlHeight.Height = CInt(PnlHeight)
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = CInt(0.02 * PnlWidth)
            Frm.LblHeight.Top = CInt((PnlHeight - Frm.LblHeight.Height) / 2)
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)
            Frm.TxtHeight.Height = CInt(PnlHeight * 0.9)
            Frm.TxtHeight.Width = CInt(PnlWidth * 0.2)
            Frm.TxtHeight.Left = CInt(0.37 * PnlWidth)
            Frm.TxtHeight.Top = CInt((PnlHeight - Frm.TxtHeight.Height) / 2)
            Frm.TxtHeight.ForeColor = Color.Black
            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = CInt(0.58 * PnlWidth)
            Frm.LblHeightUnit.Top = CInt((PnlHeight - Frm.LblHeightUnit.Height) / 2)
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnCm.Height = CInt(PnlHeight * 0.9)
            Frm.RBtnIn.Height = CInt(PnlHeight * 0.9)
            Frm.RBtnCm.Width = CInt(PnlWidth * 0.15)
            Frm.RBtnIn.Width = CInt(PnlWidth * 0.15)
            Frm.RBtnCm.Left = CInt(0.68 * PnlWidth)
            Frm.RBtnCm.Top = CInt((PnlHeight - Frm.RBtnCm.Height) / 2)
            Frm.RBtnIn.Left = CInt(0.83 * PnlWidth)
            Frm.RBtnIn.Top = CInt((PnlHeight - Frm.RBtnIn.Height) / 2)
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight and UnitHeight choose the display unit: 0 means kg or cm, and any other
            ' value means lb or in. The unit label and the checked option are set in the same
            ' branch, so they always agree.
            If UnitWeight = 0 Then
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

            ' A zero weight counts as not entered and leaves the box unchanged. Otherwise the
            ' stored value is divided by its Convert factor, and in pound mode also multiplied by
            ' 2.204623. For example a quotient of 75 shows as 75.0 in kg mode or 165.3 in lb mode.
            If PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            End If
            ' Height text uses the raw stored value without its Convert factor. In inch mode it is
            ' multiplied by 0.393701 and rounded to whole inches, so 180 becomes 70.87, shown as
            ' 71.
            If PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            End If

            ' BMI
            Y = Y + PnlHeight + PanelGap
            ' The BMI and blood-pressure row splits one row width. BMI takes 40 % at X; the BP
            ' panel starts at X + 42 % and takes 58 %. With the 2 % gap the two together span
            ' exactly PnlWidth.
            Frm.PnlBMI.Left = CInt(X)
            Frm.PnlBMI.Top = CInt(Y)
            Frm.PnlBMI.Width = CInt(PnlWidth * 0.4)
            Frm.PnlBMI.Height = CInt(PnlHeight)
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = CInt(0.02 * PnlWidth)
            Frm.LblBMI.Top = CInt((PnlHeight - Frm.LblBMI.Height) / 2)
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)
            Frm.LblBMIValue.AutoSize = True
            ' The BMI value starts after the caption's measured width plus 4 % of the row width,
            ' so it follows the caption length of the current language.
            Frm.LblBMIValue.Left = CInt(0.04 * PnlWidth + Frm.LblBMI.Width)
            Frm.LblBMIValue.Top = CInt((PnlHeight - Frm.LblBMIValue.Height) / 2)
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' BP
            Frm.PnlBP.Left = CInt(X + 0.42 * PnlWidth)
            Frm.PnlBP.Top = CInt(Y)
            Frm.PnlBP.Width = CInt(PnlWidth * 0.58)
            Frm.PnlBP.Height = CInt(PnlHeight)
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = CInt(0.02 * PnlWidth)
            Frm.LblBP.Top = CInt((PnlHeight - Frm.LblBP.Height) / 2)
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            ' Inside the BP panel the systolic box (TxtMax) sits at 60 %, the slash at 75 % and
            ' the diastolic box (TxtMin) at 80 %. Each box is 15 % of the panel wide, so the
            ' values read systolic / diastolic.
            Frm.TxtMin.Height = CInt(PnlHeight * 0.9)
            Frm.TxtMin.Width = CInt(Frm.PnlBP.Width * 0.15)
            Frm.TxtMin.Left = CInt(0.8 * Frm.PnlBP.Width)
            Frm.TxtMin.Top = CInt((PnlHeight - Frm.TxtMin.Height) / 2)
            Frm.TxtMin.ForeColor = Color.Black
            ' A zero pressure is treated as not entered and leaves the box unchanged; the systolic
            ' value below follows the same rule.
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            End If
            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = CInt(0.75 * Frm.PnlBP.Width)
            Frm.LblSlash.Top = CInt((PnlHeight - Frm.LblSlash.Height) / 2)
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.TxtMax.Height = CInt(PnlHeight * 0.9)
            Frm.TxtMax.Width = CInt(Frm.PnlBP.Width * 0.15)
            Frm.TxtMax.Left = CInt(0.6 * Frm.PnlBP.Width)
            Frm.TxtMax.Top = CInt((PnlHeight - Frm.TxtMax.Height) / 2)
            Frm.TxtMax.ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            End If

            ' BMI is computed only when both boxes have text and the stored height is non-zero,
            ' which guards the division. It is weight over height squared, each first divided by
            ' its own Convert factor, independent of the display units chosen above. For example,
            ' quotients of 75 and 1.8 give 75 / 3.24 = 23.1.
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim Weight As Single
                    Dim Height As Single
                    Weight = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
                    Height = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
                    Frm.LblBMIValue.Text = Format(Weight / (Height ^ 2), "0.0")
                End If
            End If

            ' gesundheitskasse
            Y = Y + PnlHeight + PanelGap
            Frm.PnlInsurance.Left = CInt(X)
            Frm.PnlInsurance.Top = CInt(Y)
            Frm.PnlInsurance.Width = CInt(PnlWidth)
            Frm.PnlInsurance.Height = CInt(PnlHeight)
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = CInt(0.02 * PnlWidth)
            Frm.LblInsurance.Top = CInt((PnlHeight - Frm.LblInsurance.Height) / 2)
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)
            Frm.TxtInsurance.Height = CInt(PnlHeight * 0.9)
            Frm.TxtInsurance.Width = CInt(PnlWidth * 0.6)
            Frm.TxtInsurance.Left = CInt(0.37 * PnlWidth)
            Frm.TxtInsurance.Top = CInt((PnlHeight - Frm.TxtInsurance.Height) / 2)
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value

            ' GP
            Y = Y + PnlHeight + PanelGap
            Frm.PnlGP.Left = CInt(X)
            Frm.PnlGP.Top = CInt(Y)
            Frm.PnlGP.Width = CInt(PnlWidth)
            Frm.PnlGP.Height = CInt(PnlHeight)
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = CInt(0.02 * PnlWidth)
            Frm.LblGP.Top = CInt((PnlHeight - Frm.LblGP.Height) / 2)
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)
            Frm.TxtGP.Height = CInt(PnlHeight * 0.9)
            Frm.TxtGP.Width = CInt(PnlWidth * 0.6)
            Frm.TxtGP.Left = CInt(0.37 * PnlWidth)
            Frm.TxtGP.Top = CInt((PnlHeight - Frm.TxtGP.Height) / 2)
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value

            ' Comment
            Y = Y + PnlHeight + PanelGap
            ' The comment caption is styled like a box heading (form background, heading font
            ' colour), not like a row panel. It is indented from the column start by
            ' LblPatient.Left.
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            Frm.LblComment.Left = CInt(X + Frm.LblPatient.Left)
            Frm.LblComment.Top = CInt(Y + 0.02 * Frm.PnlPatient.Height)
            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value
            ' Y moves one full row past the caption so the multiline comment box starts below it.
            ' The box is three rows high, including the two gaps, and as wide as a row.
            Y = Y + PnlHeight + PanelGap
            Frm.TxtComment.Height = CInt(PnlHeight * 3 + (PanelGap * 2))
            Frm.TxtComment.Width = CInt(PnlWidth)
            Frm.TxtComment.Left = CInt(X)
            Frm.TxtComment.Top = CInt(Y)
            Frm.TxtComment.Multiline = True

            ' reset and accept buttons
            Y = Y + Frm.TxtComment.Height + (PanelGap * 2)
            ' LblTest acts as a measuring label: its Width is read after each button caption is
            ' assigned. The larger of the two widths, times 2.5, becomes the width of both
            ' buttons, so they stay equal in every language.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            BtnWidth = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(37)
            If BtnWidth < Frm.LblTest.Width Then BtnWidth = Frm.LblTest.Width
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)
            Frm.BtnReset.Width = CInt(BtnWidth * 2.5)
            Frm.BtnAccept.Width = CInt(BtnWidth * 2.5)
            Frm.BtnReset.Height = CInt(PnlHeight)
            Frm.BtnAccept.Height = CInt(PnlHeight)
            Frm.BtnReset.Top = CInt(Y)
            Frm.BtnAccept.Top = CInt(Y)
            ' Accept is right-aligned with the comment box. Reset is placed two button widths
            ' further left, which leaves a gap one button wide between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width

            ' adjust the bounds to the height of the buttons
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            ' Display panel
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            ' Worked example for an 800 pixel high form. The provisional patient box is 360 high,
            ' giving PnlHeight 36, PanelGap 4 and a first row at 43. The buttons end up at top 407
            ' with height 36, and LblPatient.Top is 5, so the patient box becomes 448 high at top
            ' 24. The display box then gets 720 - 448 = 272 pixels and starts at 24 + 448 + 24 =
            ' 496.
            Frm.PnlDisplay.Width = CInt(FrmWidth * 0.6)
            Frm.PnlDisplay.Height = CInt(FrmHeight * 0.9 - Frm.PnlPatient.Height)
            Frm.PnlDisplay.Top = CInt(Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * FrmHeight)
            Frm.PnlDisplay.Left = CInt(FrmWidth * 0.04)
            Frm.PnlDisplay.Parent = Frm

            ' Charakter panel
            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = CInt(FrmWidth * 0.3)
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The character box is 30 % wide and starts at 68 % of the form width, so it ends at
            ' 98 %. That leaves a 4 % gap after the 60 % display box, which starts at 4 %. It
            ' copies the display box's top and height.
            Frm.PnlCharacter.Left = CInt(FrmWidth * 0.08 + FrmWidth * 0.6)
            Frm.PnlCharacter.Parent = Frm

            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            ' Both section captions reuse LblPatient's offsets, so all three boxes show their
            ' headings at the same relative position.
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top


            ' ***************************************************************************************************
            ' Display data 
            X = CLng(0.01 * Frm.PnlPatient.Width)
            Y = Frm.PnlPatID.Top
            ' Below the first-row offset the display box is divided into six equal parts: 95 % of
            ' each part is row height and 5 % is gap. With the example above (height 272, offset
            ' 43) each part is about 38.2, giving PnlHeight 36 and PanelGap 2. PnlWidth keeps its
            ' patient-row value.
            PnlHeight = CLng(0.95 * (Frm.PnlDisplay.Height - Y) / 6)
            PanelGap = CLng(0.05 * (Frm.PnlDisplay.Height - Y) / 6)

            ' blower data panel
            Frm.PnlBlower.Left = CInt(X)
            Frm.PnlBlower.Top = CInt(Y)
            Frm.PnlBlower.Width = CInt(PnlWidth)
            ' The blower panel spans three rows plus the two gaps between them. It holds the
            ' on/off button in its first row, the pressure bar starting at 1.3 row heights, and
            ' the pressure caption near its bottom.
            Frm.PnlBlower.Height = CInt(PnlHeight * 3 + 2 * PanelGap)
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Each icon is a square 40 % of a row high (row height / 2.5), at 5 % of the row
            ' width. Its caption starts at 10 %; the therapy, soft-start, leakage and automatic
            ' rows repeat this pattern.
            Frm.PicBlower.Width = CInt(PnlHeight / 2.5)
            Frm.PicBlower.Height = CInt(PnlHeight / 2.5)
            Frm.PicBlower.Left = CInt(0.05 * PnlWidth)
            Frm.PicBlower.Top = CInt((PnlHeight - Frm.PicBlower.Height) / 2)
            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = CInt(0.1 * PnlWidth)
            Frm.LblBlower.Top = CInt((PnlHeight - Frm.LblBlower.Height) / 2)
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)
            ' A temporary label in the normal font measures the height of the combined on/off
            ' caption; it is not added to the form.
            Dim TestLabel As New Label
            TestLabel.AutoSize = True
            TestLabel.Font = FontNormal
            TestLabel.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            ' If the caption is taller than 70 % of the row, the button grows to 71 % and its top
            ' moves to 7.5 % of the row height. Otherwise it is 70 % high and centred, which puts
            ' its top at 15 %.
            If 0.7 * PnlHeight < TestLabel.Height Then
                Frm.BtnOnoff.Height = CInt(0.71 * PnlHeight)
                Frm.BtnOnoff.Top = CInt(0.15 * PnlHeight / 2)
            Else
                Frm.BtnOnoff.Height = CInt(0.7 * PnlHeight)
                Frm.BtnOnoff.Top = CInt((PnlHeight - Frm.BtnOnoff.Height) / 2)
            End If
            Frm.BtnOnoff.Width = CInt(0.3 * PnlWidth)
            ' The button is 30 % of the row wide, with its right edge at 98 % of the row.
            Frm.BtnOnoff.Left = CInt(0.98 * PnlWidth - Frm.BtnOnoff.Width)
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            ' Y is advanced here but not used again before it is reset for the right column.
            Y = Y + PanelGap + PnlHeight
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = CInt(0.05 * PnlWidth)
            ' The caption's top is three row heights minus 110 % of its own height, which puts it
            ' just above the bottom of the three-row blower panel. The unit label shares that top
            ' and starts at 40 % of the row width.
            Frm.LblPressure.Top = CInt(PnlHeight * 3 - 1.1 * Frm.LblPressure.Height)
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)
            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = CInt(0.4 * PnlWidth)
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            ' pressurebar
            Dim BarWidth As Long
            Dim BarDistance As Long
            Dim DistWidth As Long

            ' Each of the 65 bars gets the whole-number share of 70 % of the row width. DistWidth,
            ' the gap between bars, is three bar widths divided by 65, but at least 2 pixels. For
            ' example, PnlWidth 400 gives 280 / 65 = 4.3, so BarWidth is 4; 12 / 65 rounds to 0,
            ' so DistWidth becomes 2.
            BarWidth = CInt(CInt(0.7 * PnlWidth) / 65)
            BarDistance = CInt(BarWidth * 3)
            DistWidth = CLng(BarDistance / 65)
            If DistWidth < 2 Then DistWidth = 2


            ' From here on BarDistance is a running total of gaps already placed, so it must be 0
            ' before each of the two loops.
            BarDistance = 0
            ' The bar is built only while the form is not initialized. IsInitialized becomes True
            ' at the end of a successful call, so later calls keep the bar geometry from the first
            ' call even when the rows around it are resized.
            If Not Frm.IsInitialized Then
                ' Background of pressurebar
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = CInt(1.3 * PnlHeight)
                Frm.PnlBack.Height = CInt(PnlHeight)
                ' The background fits 65 bars and 66 gaps, one gap before each bar and one after
                ' the last. With the example sizes that is 4 * 65 + 2 * 66 = 392 pixels.
                Frm.PnlBack.Width = CInt(BarWidth * 65 + DistWidth * 66)
                Frm.PnlBack.Left = CInt(0.05 * PnlWidth)

                ' The coloured strip is 10 % of a row high at the top of the background. Because
                ' it is a child of PnlBack, its coordinates are relative to the background.
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = CInt(0.1 * PnlHeight)
                Frm.PnlColor.Width = CInt(BarWidth * 65 + DistWidth * 66)
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack

                ' Panels from an earlier build are removed from their container, last first,
                ' before a new array replaces them, so a rebuild leaves no stale panels behind.
                If Not (PnlPressureBack Is Nothing) Then
                    If PnlPressureBack.Count > 0 Then
                        For I1 = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(I1))
                        Next I1
                    End If
                End If
                PnlPressureBack = New PnlArray(Frm)
                ' Indices 0 to 64 give 65 separator panels. The bar loop below runs 0 to 64,
                ' giving 65 bars.
                For I1 = 0 To 64
                    PnlPressureBack.AddNewPanel()
                    ' neccessary to visualize seccond onward
                    Frm.PnlColor.Controls.Add(PnlPressureBack(I1))

                    PnlPressureBack(I1).Top = 0
                    PnlPressureBack(I1).Height = CInt(PnlHeight)
                    ' Separator I1 starts where bar I1 ends, at (I1 + 1) * (BarWidth + DistWidth),
                    ' because BarDistance equals I1 * DistWidth when read and grows afterwards.
                    ' With BarWidth 4 and DistWidth 2, separator 0 spans 6 to 8 and separator 1
                    ' spans 12 to 14. As children of the thin strip, they are drawn only within
                    ' its bounds.
                    PnlPressureBack(I1).Left = CInt(DistWidth + BarWidth + I1 * BarWidth + BarDistance)
                    PnlPressureBack(I1).Width = CInt(DistWidth)
                    BarDistance += DistWidth
                    PnlPressureBack(I1).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next I1

                ' The bars, held directly by PnlBack, follow the same rebuild rule as the
                ' separators.
                If Not (PnlPressureBar Is Nothing) Then
                    If PnlPressureBar.Count > 0 Then
                        For I1 = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(I1))
                        Next I1
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)
                BarDistance = 0
                For I1 = 0 To 64
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(I1))
                    PnlPressureBar(I1).Top = CInt(0.15 * PnlHeight)
                    PnlPressureBar(I1).Height = CInt(0.8 * PnlHeight)
                    PnlPressureBar(I1).Width = CInt(BarWidth)
                    BarDistance += DistWidth
                    ' Here BarDistance grows before it is read, so bar I1 starts at I1 * BarWidth
                    ' + (I1 + 1) * DistWidth. With the example sizes, bar 0 spans 2 to 6 and bar 1
                    ' spans 8 to 12, each with one gap before it. Bars cover 15 % to 95 % of the
                    ' row height.
                    PnlPressureBar(I1).Left = CInt(I1 * BarWidth + BarDistance)
                    PnlPressureBar(I1).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next I1

                ' The scale texts are fixed. The end value 33 equals the largest inspiratory
                ' pressure DefStructPara allows, 200 / 5 - 7.
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "16"
                Frm.LblEndPress.Text = "33"
                ' All three labels take their top from LblFirstPress's height, so their bottom
                ' edges sit at 1.4 row heights. They are centred on the left edge, the middle and
                ' the right edge of the background; the middle one is also shifted half a bar
                ' width left.
                Frm.LblFirstPress.Top = CInt(PnlHeight * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblMiddlePress.Top = CInt(PnlHeight * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblEndPress.Top = CInt(PnlHeight * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblFirstPress.Left = CInt(0.05 * PnlWidth - Frm.LblFirstPress.Width * 0.5)
                Frm.LblMiddlePress.Left = CInt(0.05 * PnlWidth + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5 - 0.5 * BarWidth)
                Frm.LblEndPress.Left = CInt(0.05 * PnlWidth + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5)

            End If

            ' Y returns to the first row for the right column of the display box.
            Y = Frm.PnlPatID.Top

            ' therapy blower data panel
            Frm.PnlTherapy.Left = CInt(2 * X + Frm.PnlBlower.Width)
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = CInt(Frm.PnlDisplay.Width - 3 * X - PnlWidth)
            Frm.PnlTherapy.Height = CInt(PnlHeight)
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicTherapy.Width = CInt(PnlHeight / 2.5)
            Frm.PicTherapy.Height = CInt(PnlHeight / 2.5)
            Frm.PicTherapy.Left = CInt(0.05 * PnlWidth)
            Frm.PicTherapy.Top = CInt((PnlHeight - Frm.PicTherapy.Height) / 2)
            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = CInt(0.1 * PnlWidth)
            Frm.LblTherapy.Top = CInt((PnlHeight - Frm.LblTherapy.Height) / 2)
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True
            Y = Y + PanelGap + PnlHeight

            ' softstart data panel
            Frm.PnlSoftstart.Left = CInt(2 * X + Frm.PnlBlower.Width)
            Frm.PnlSoftstart.Top = CInt(Y)
            Frm.PnlSoftstart.Width = CInt(Frm.PnlDisplay.Width - 3 * X - PnlWidth)
            Frm.PnlSoftstart.Height = CInt(PnlHeight)
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicSoftstart.Width = CInt(PnlHeight / 2.5)
            Frm.PicSoftstart.Height = CInt(PnlHeight / 2.5)
            Frm.PicSoftstart.Left = CInt(0.05 * PnlWidth)
            Frm.PicSoftstart.Top = CInt((PnlHeight - Frm.PicSoftstart.Height) / 2)
            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = CInt(0.1 * PnlWidth)
            Frm.LblSoftstart.Top = CInt((PnlHeight - Frm.LblSoftstart.Height) / 2)
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True

            ' The mask-test panel is hidden and gets no row, so leakage and automatic take the
            ' third and fourth rows.
            Frm.PnlMasktest.Visible = False

            Y = Y + PanelGap + PnlHeight

            ' leakge data panel
            Frm.PnlLeakage.Left = CInt(2 * X + Frm.PnlBlower.Width)
            Frm.PnlLeakage.Top = CInt(Y)
            Frm.PnlLeakage.Width = CInt(Frm.PnlDisplay.Width - 3 * X - PnlWidth)
            Frm.PnlLeakage.Height = CInt(PnlHeight)
            Frm.PnlLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicLeakage.Width = CInt(PnlHeight / 2.5)
            Frm.PicLeakage.Height = CInt(PnlHeight / 2.5)
            Frm.PicLeakage.Left = CInt(0.05 * PnlWidth)
            Frm.PicLeakage.Top = CInt((PnlHeight - Frm.PicLeakage.Height) / 2)
            Frm.LblLeakage.AutoSize = True
            Frm.LblLeakage.Left = CInt(0.1 * PnlWidth)
            Frm.LblLeakage.Top = CInt((PnlHeight - Frm.LblLeakage.Height) / 2)
            Frm.LblLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLeakage.Text = PRFrmMain.DataLng(25)
            Frm.PnlLeakage.Visible = True

            Y = Y + PanelGap + PnlHeight

            ' automatic data panel
            Frm.PnlAutomatic.Left = CInt(2 * X + Frm.PnlBlower.Width)
            Frm.PnlAutomatic.Top = CInt(Y)
            Frm.PnlAutomatic.Width = CInt(Frm.PnlDisplay.Width - 3 * X - PnlWidth)
            Frm.PnlAutomatic.Height = CInt(PnlHeight)
            Frm.PnlAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicAutomatic.Width = CInt(PnlHeight / 2.5)
            Frm.PicAutomatic.Height = CInt(PnlHeight / 2.5)
            Frm.PicAutomatic.Left = CInt(0.05 * PnlWidth)
            Frm.PicAutomatic.Top = CInt((PnlHeight - Frm.PicAutomatic.Height) / 2)
            Frm.LblAutomatic.AutoSize = True
            Frm.LblAutomatic.Left = CInt(0.1 * PnlWidth)
            Frm.LblAutomatic.Top = CInt((PnlHeight - Frm.LblAutomatic.Height) / 2)
            Frm.LblAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblAutomatic.Text = PRFrmMain.PatLng(39)
            Frm.PnlAutomatic.Visible = True

            ' PnlDisplay2 sits one gap below the three-row blower panel, in the fourth row of the
            ' left column. PnlDisplay1 is hidden, so only the second display row appears.
            Y = Frm.PnlPatID.Top + PanelGap + Frm.PnlBlower.Height
            ' Display data panel (rsp2)
            Frm.PnlDisplay1.Visible = False
            Frm.PnlDisplay2.Left = CInt(X)
            Frm.PnlDisplay2.Top = CInt(Y)
            Frm.PnlDisplay2.Width = CInt(PnlWidth)
            Frm.PnlDisplay2.Height = CInt(PnlHeight)
            Frm.PnlDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.AutoSize = True
            Frm.LblDisplay2.Left = CInt(0.1 * PnlWidth)
            Frm.LblDisplay2.Top = CInt((PnlHeight - Frm.LblDisplay2.Height) / 2)
            Frm.LblDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.Text = PRFrmMain.PatLng(40)
            Frm.LblDisplayValue2.AutoSize = True
            Frm.LblDisplayValue2.Left = CInt(0.4 * PnlWidth)
            Frm.LblDisplayValue2.Top = CInt((PnlHeight - Frm.LblDisplayValue2.Height) / 2)
            Frm.LblDisplayValue2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplayValue2.Text = ""
            Frm.PnlDisplay2.Visible = True

            ' X and Y restart at the top-left margins for a column of five rows: mode, start
            ' pressure, minimum pressure, serial number and software version. Each row is 65 % of
            ' PnlWidth, with its value at 45 %.
            X = CLng(0.01 * Frm.PnlPatient.Width)
            Y = Frm.PnlPatID.Top

            ' Mode panel
            Frm.PnlMode.Left = CInt(X)
            Frm.PnlMode.Top = CInt(Y)
            Frm.PnlMode.Width = CInt(PnlWidth * 0.65)
            Frm.PnlMode.Height = CInt(PnlHeight)
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = CInt(0.02 * PnlWidth)
            Frm.LblMode.Top = CInt((PnlHeight - Frm.LblMode.Height) / 2)
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)
            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = CInt(0.45 * PnlWidth)
            Frm.LblModeValue.Top = CInt((PnlHeight - Frm.LblModeValue.Height) / 2)
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The mode text comes from the inherited getModeLabel. The maximum-pressure panel is
            ' hidden, so only the start and minimum pressure rows follow.
            Frm.LblModeValue.Text = getModeLabel()
            Frm.PnlMaxPressure.Visible = False

            Y = Y + PanelGap + PnlHeight

            ' PepStartValue panel
            Frm.PnlStartPressure.Left = CInt(X)
            Frm.PnlStartPressure.Top = CInt(Y)
            Frm.PnlStartPressure.Width = CInt(PnlWidth * 0.65)
            Frm.PnlStartPressure.Height = CInt(PnlHeight)
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
            Frm.LblStartPressure.Left = CInt(0.02 * PnlWidth)
            Frm.LblStartPressure.Top = CInt((PnlHeight - Frm.LblStartPressure.Height) / 2)
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = CInt(0.45 * PnlWidth)
            Frm.LblStartPressureValue.Top = CInt((PnlHeight - Frm.LblStartPressureValue.Height) / 2)
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Shown pressure = Value / Convert + ConvertAdd, then the unit. With the defaults from
            ' DefStructPara, 115 / 5 - 7 gives 16.
            Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).Convert) + DevicePara(ParaNames.PressureInsp).ConvertAdd & " " & DevicePara(ParaNames.PressureInsp).Unit


            Y = Y + PanelGap + PnlHeight

            ' MinPressure panel
            Frm.PnlMinPressure.Left = CInt(X)
            Frm.PnlMinPressure.Top = CInt(Y)
            Frm.PnlMinPressure.Width = CInt(PnlWidth * 0.65)
            Frm.PnlMinPressure.Height = CInt(PnlHeight)
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
            Frm.LblMinPressure.Left = CInt(0.02 * PnlWidth)
            Frm.LblMinPressure.Top = CInt((PnlHeight - Frm.LblMinPressure.Height) / 2)
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = CInt(0.45 * PnlWidth)
            Frm.LblMinPressureValue.Top = CInt((PnlHeight - Frm.LblMinPressureValue.Height) / 2)
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The minimum pressure uses the same scaling, so the default 65 gives 65 / 5 - 7 = 6.
            Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.PressureExsp).Value / DevicePara(ParaNames.PressureExsp).Convert) + DevicePara(ParaNames.PressureExsp).ConvertAdd & " " & DevicePara(ParaNames.PressureExsp).Unit

            Y = Y + PanelGap + PnlHeight

            ' SN panel
            Frm.PnlSN.Left = CInt(X)
            Frm.PnlSN.Top = CInt(Y)
            Frm.PnlSN.Width = CInt(PnlWidth * 0.65)
            Frm.PnlSN.Height = CInt(PnlHeight)
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = CInt(0.02 * PnlWidth)
            Frm.LblSN.Top = CInt((PnlHeight - Frm.LblSN.Height) / 2)
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)
            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = CInt(0.45 * PnlWidth)
            Frm.LblSNValue.Top = CInt((PnlHeight - Frm.LblSNValue.Height) / 2)
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' At most the first 16 characters of the serial number are shown; a shorter value is
            ' shown whole.
            Frm.LblSNValue.Text = Left(DevicePara(ParaNames.SerialNumber).Value, 16)

            Y = Y + PanelGap + PnlHeight

            ' VN panel
            Frm.PnlSVersion.Left = CInt(X)
            Frm.PnlSVersion.Top = CInt(Y)
            Frm.PnlSVersion.Width = CInt(PnlWidth * 0.65)
            Frm.PnlSVersion.Height = CInt(PnlHeight)
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = CInt(0.02 * PnlWidth)
            Frm.LblSVersion.Top = CInt((PnlHeight - Frm.LblSVersion.Height) / 2)
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = CInt(0.45 * PnlWidth)
            Frm.LblSVersionValue.Top = CInt((PnlHeight - Frm.LblSVersionValue.Height) / 2)
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version number is shown as its whole part, a dot and its fraction in thousandths
            ' with three digits, so 6.75 becomes 6.750.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            ' ***************************************************************************************************
            Frm.PnlPatient.Visible = True
            ' This is reached only if every step above succeeded. An exception skips it, so the
            ' next call builds the pressure bar again.
            Frm.IsInitialized = True

        Catch ex As Exception
            ' The error is shown only when Debugvar is set. Otherwise it is dropped and the form
            ' stays as far as the layout got.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function

#End Region

#Region "UpdateParameterData"

    ''' <summary>
    ''' Adding FrmParameters with device specific controls
    ''' </summary>
    Public Overloads Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' The flag is False while the popup is laid out and set True only after the listeners are
        ' registered again, so code that checks it can tell the form is still being built.
        Frm.IsInitialized = False
        Try
            Try

                ' The base class lays out the common controls first; this override only adjusts
                ' the trigger control afterwards, so the order matters.
                MyBase.DesignView(Frm)
                ' unregister (to avoid unneccessary calls while initializing GUI)
                Frm.unregisterCtrlListener()
                ' Listeners are detached after the base layout, and the outer Finally attaches
                ' them again even if a step here throws. The trigger control is shown only for
                ' software versions 6.7 to 6.9 inclusive: 6.8 shows it, while 6.6 and 7.0 hide it.
                If 6.7F <= PrSWVersion And PrSWVersion <= 6.9F Then
                    ' mask alarm trigger visible
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                    Frm.LblPress5.Text = PRFrmMain.DeviceLng(49)
                    ' The fifth pressure combo box is bound to the Trigger parameter and then
                    ' coloured for that parameter by the ViewUtils helpers.
                    ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress5, DevicePara(ParaNames.Trigger), False)
                    ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.Trigger)
                Else
                    ' mask alarm trigger invisible
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                End If
                ' Alignment runs after the trigger control's visibility has been decided.
                Frm.alignControls()

            Catch ex As Exception
                ' Only the stack trace is reported, and only when Debugvar is set.
                If Debugvar Then ErrorMessage("error while design view of FrmParameter " + ex.StackTrace, "BiLevelST33")
            End Try
        Finally
            ' register again
            Frm.registerCtrlListener()
        End Try
        ' This runs after the Finally block, so the flag becomes True once the listeners are back.
        Frm.IsInitialized = True

    End Sub
#End Region

#Region " DefStructPara "
    ' ### Class ###
    ''' <summary>
    ''' Sets the range and value of Mode and initializes startpressure  and minpressure.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DefStructPara()
        ' The base class fills the common parameter table first. Every assignment below overrides
        ' a base value for this device, so these lines must stay after the base call.
        MyBase.DefStructPara()

        ' With Convert 5, the settings list shows mask-alarm pressure steps as (I * VStep + Min) /
        ' 5 with one decimal.
        DevicePara(ParaNames.MaskAlarmPress).Convert = 5

        ' Default, saved and current mode are all set to BIPAPST, so a new parameter set starts in
        ' that mode.
        DevicePara(ParaNames.Mode).Def = devicedef.DeviceMode.BIPAPST.Value
        DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.BIPAPST.Value
        DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value

        ' Language is marked Factory for device software below 6.7 and cleared from 6.7 on. The
        ' version is read from the DeviceModel singleton's current device, not from PrSWVersion.
        If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion < 6.7F Then
            DevicePara(ParaNames.Language).Factory = True
        Else
            DevicePara(ParaNames.Language).Factory = False
        End If

        ' Inspiratory pressure is shown as Value / 5 - 7. Min 50 shows as 3, Max 200 as 33 and the
        ' default 115 as 16, in the parameter's unit.
        DevicePara(ParaNames.PressureInsp).Min = 50
        DevicePara(ParaNames.PressureInsp).Max = 200
        DevicePara(ParaNames.PressureInsp).Convert = 5
        DevicePara(ParaNames.PressureInsp).Def = 115
        DevicePara(ParaNames.PressureInsp).Saved = 115
        DevicePara(ParaNames.PressureInsp).Value = 115
        DevicePara(ParaNames.PressureInsp).ConvertAdd = -7

        ' Expiratory pressure uses the same scale and range; its default of 65 shows as 6.
        DevicePara(ParaNames.PressureExsp).Min = 50
        DevicePara(ParaNames.PressureExsp).Max = 200
        DevicePara(ParaNames.PressureExsp).Convert = 5
        DevicePara(ParaNames.PressureExsp).Def = 65
        DevicePara(ParaNames.PressureExsp).Saved = 65
        DevicePara(ParaNames.PressureExsp).Value = 65
        DevicePara(ParaNames.PressureExsp).ConvertAdd = -7

        ' Only the default of the inspiration percentage is changed; its saved and current values
        ' stay as the base class set them.
        DevicePara(ParaNames.InspirationPerCent).Def = 40

        ' BlockTMode starts at 0 in its default, saved and current value.
        DevicePara(ParaNames.BlockTMode).Def = 0
        DevicePara(ParaNames.BlockTMode).Saved = 0
        DevicePara(ParaNames.BlockTMode).Value = 0

    End Function
#End Region


#Region " UpdateSettingsGraphic "

    ' ### Class ###
    ''' <summary>
    ''' Overrides UpdateSettingsGraphicDisplay method of class DevicCommon for a 20% Pressure and Flow axis in
    ''' UpperSited chart.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        ' Redraws the axes and grid of the settings chart for the curve selected on prFrmSettings.
        ' It draws nothing until the canvas has an image.
        Dim Bmp As Bitmap
        Dim SelectedIndex As Integer
        Dim Grf As Graphics = Nothing
        Dim I As Integer
        Dim Y As Single
        Dim YR As Integer
        Dim X As Single
        Dim StepSize As Integer
        Dim Max As Integer

        Dim FntArial As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim pn As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim NormAC As Integer
        Dim StepAC As Integer

        Try
            ' All text below is drawn with the shared FontNormal; the locally created font is
            ' disposed before it is replaced.
            FntArial.Dispose()
            FntArial = FontNormal

            With prFrmSettings
                SelectedIndex = .SelectedCurveIndex
                ' The chart caption copies the caption of the selected curve: 1 pressure, 2
                ' respiration, 3 soft start, 4 mask alarm. Any other index leaves the caption
                ' unchanged and draws no axes below.
                Select Case SelectedIndex
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text

                End Select

                ' if Form is not yet initialized
                If .PicDrawCanvas.Image Is Nothing Then Exit Sub

                ' From here on the canvas image exists. The early exit above still runs Finally,
                ' where the Nothing check skips disposing a graphics object that was never
                ' created.
                Grf = Graphics.FromImage(.PicDrawCanvas.Image)
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                ' Two surfaces are used. Grf draws grid lines into the canvas bitmap in picture
                ' coordinates, while GraPnlGraphic draws axis text on the surrounding panel, so
                ' text positions add PicLeft and PicTop. The panel surface is recreated on each
                ' call after the old one is disposed.
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                Grf.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                ' Max is the largest inspiratory pressure in display units and sets the y range
                ' for curves 1 to 3. With DefStructPara's values it is 200 / 5 - 7 = 33. That is
                ' divisible by 3 but not by 5, so NormAC is 3 and the axis is labelled 33, 30,
                ' ..., 0. A Max divisible by neither 5 nor 3 falls back to 5.
                Max = CInt(DevicePara(ParaNames.PressureInsp).Max / DevicePara(ParaNames.PressureInsp).Convert + DevicePara(ParaNames.PressureInsp).ConvertAdd)
                If Max Mod 5 = 0 Then
                    NormAC = 5
                ElseIf Max Mod 3 = 0 Then
                    NormAC = 3
                Else
                    NormAC = 5
                End If
                Select Case SelectedIndex
                    Case 1
                        ' Curve 1 maps Max pressure units onto the picture height and splits the
                        ' time axis into 20 equal steps.
                        .StepY = CSng(.PicHeight / Max)
                        .StepX = CSng(.PicWidth / 20)


                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop

                        pn.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        ' The y axis runs from Max at the top to 0 at the bottom. Every NormAC-th
                        ' value is labelled, right-aligned to the picture's left edge using
                        ' LblTest's measured width. A background-coloured line is drawn for each
                        ' unit except the top and bottom edges.
                        For I = 0 To Max
                            .LblTest.Text = CStr(Max - I)

                            Y = .PicTop + I * .StepY
                            If I Mod NormAC = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If
                            If I <> 0 And I <> Max Then
                                Grf.DrawLine(pn, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next I

                        .LblTest.Text = "s"
                        X = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        ' 0.5
                        pn.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' Solid vertical lines at steps 3, 9, 13 and 19 mark the ends of two
                        ' half-second scales.
                        X = 3 * .StepX
                        Grf.DrawLine(pn, X, 0, X, .PicHeight)
                        X = 9 * .StepX
                        Grf.DrawLine(pn, X, 0, X, .PicHeight)
                        X = 13 * .StepX
                        Grf.DrawLine(pn, X, 0, X, .PicHeight)
                        X = 19 * .StepX
                        Grf.DrawLine(pn, X, 0, X, .PicHeight)

                        ' 0
                        X = 13 * .StepX
                        ' The scale from step 13 counts down 1.5, 1.0, 0.5, 0.0 at steps 13, 15,
                        ' 17 and 19. Inner lines are added only at 15 and 17, because the outer
                        ' ones are already drawn. The scale from step 3 counts up 0.0 to 1.5 at
                        ' steps 3, 5, 7 and 9 in the same way.
                        For I = 0 To 3
                            If I <> 0 And I <> 3 Then
                                Grf.DrawLine(pn, X + (2 * I * .StepX), 0, X + (2 * I * .StepX), .PicHeight)
                            End If
                            .LblTest.Text = Format((3 - I) * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X + .PicLeft + (2 * I * .StepX) - .LblTest.Width / 2, Y + .PicHeight)
                        Next I

                        X = 3 * .StepX
                        For I = 0 To 3
                            If I <> 0 And I <> 3 Then
                                Grf.DrawLine(pn, X + (2 * I * .StepX), 0, X + (2 * I * .StepX), .PicHeight)
                            End If
                            .LblTest.Text = Format(I * 0.5, "0.0")
                            .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X + .PicLeft + (2 * I * .StepX) - .LblTest.Width / 2, Y + .PicHeight)
                        Next I

                        ' The auxiliary bitmaps are taken from PicAux1 for the vertical pair and
                        ' PicAux4 for the horizontal pair. Both slots of a pair receive the same
                        ' image object.
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                    Case 2
                        .StepY = CSng(.PicHeight / Max)
                        ' Curve 2 keeps the pressure axis but divides the x axis into 7 steps.
                        ' Lines at steps 1 to 6 are labelled 20 * (I - 1), i.e. 0, 20, ..., 100 %.
                        .StepX = CSng(.PicWidth / 7)

                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop

                        pn.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For I = 0 To Max
                            .LblTest.Text = CStr(Max - I)
                            Y = .PicTop + I * .StepY
                            If I Mod NormAC = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If
                            If I <> 0 And I <> Max Then
                                Grf.DrawLine(pn, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next I

                        .LblTest.Text = "%"
                        X = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        pn.Color = ColorTranslator.FromOle(COLOR_FONT)
                        For I = 1 To 6
                            X = I * .StepX
                            Grf.DrawLine(pn, X, 0, X, .PicHeight)
                            .LblTest.Text = CStr(20 * (I - 1))
                            .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                        Next I

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)

                    Case 3
                        ' Curve 3 repeats the pressure axis with 20 time steps.
                        .StepY = CSng(.PicHeight / Max)
                        .StepX = CSng(.PicWidth / 20)

                        ' weiß
                        X = 0
                        Y = .LblGraphic.Top + .LblGraphic.Height
                        .LblTest.Text = "hPa"
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X, Y)

                        X = .PicLeft
                        Y = .PicTop
                        pn.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For I = 0 To Max
                            .LblTest.Text = CStr(Max - I)

                            Y = .PicTop + I * .StepY
                            If I Mod NormAC = 0 Then
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If
                            If I <> 0 And I <> Max Then
                                Grf.DrawLine(pn, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next I

                        ' schwarz
                        YR = CInt(Max - ((DevicePara(ParaNames.PressureInsp).Min / DevicePara(ParaNames.PressureInsp).Convert) + DevicePara(ParaNames.PressureInsp).ConvertAdd))
                        ' A black line marks the lowest settable inspiratory pressure. YR is Max
                        ' minus that minimum in display units: 33 - (50 / 5 - 7) = 30 with the
                        ' defaults. The line is therefore drawn 30 steps below the top, at the
                        ' level labelled 3.
                        pn.Color = Color.Black
                        Grf.DrawLine(pn, 0, .StepY * YR, .PicWidth, .StepY * YR)

                        X = .PicLeft
                        Y = .PicTop + .PicHeight
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X, Y)
                        Brush.Color = Color.Black

                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X + .PicWidth - .LblTest.Width, Y)


                        ' Steps 1 to 19 each get a vertical line, black at step 10 and
                        ' font-coloured elsewhere. Even steps 4 to 8 are labelled in red as -60,
                        ' -40, -20, matching the red sec. caption, and step 10 is labelled 0. Even
                        ' steps 12 to 16 are labelled in black as 20, 40, 60, matching the min.
                        ' caption.
                        For I = 1 To 19
                            X = .PicLeft + I * .StepX
                            ' alle 10
                            If I < 10 And I >= 4 And I Mod 2 = 0 Then
                                .LblTest.Text = CStr((-(10 - I)) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width / 2, Y)
                            ElseIf I > 10 And I <= 16 And I Mod 2 = 0 Then
                                .LblTest.Text = CStr((I - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width / 2, Y)
                            ElseIf I = 10 Then
                                .LblTest.Text = "0"
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width / 2, Y)
                            End If
                            If I = 10 Then
                                pn.Color = Color.Black
                            Else
                                pn.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            Grf.DrawLine(pn, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                        Next I

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)

                    Case 4
                        ' Curve 4 has its own axes, 14 horizontal and 12 vertical steps,
                        ' independent of Max.
                        .StepX = CSng(.PicWidth / 14)
                        .StepY = CSng(.PicHeight / 12)

                        X = .PicLeft
                        Y = .PicTop
                        ' Horizontal lines are drawn at steps 1 to 11 from the bottom. Odd steps
                        ' are labelled I * 2 - 12, i.e. -10, -6, -2, 2, 6, 10, and step 6, the
                        ' zero level, is red.
                        For I = 1 To 11
                            Y = .PicTop + .PicHeight - (I * .StepY)
                            If I Mod 2 = 1 Then
                                .LblTest.Text = CStr((I * 2) - 12)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If
                            If I = 6 Then
                                pn.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                pn.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If

                            Grf.DrawLine(pn, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                        Next I

                        X = .PicLeft
                        Y = .PicTop + .PicHeight

                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."

                        .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X + .PicWidth - .LblTest.Width, Y)

                        pn.Color = ColorTranslator.FromOle(COLOR_FONT)

                        ' Time labels sit at even steps 0 to 12 as I * 5, giving 0 to 60. Vertical
                        ' lines are drawn only at steps 1 to 12.
                        For I = 0 To 14
                            X = .PicLeft + I * .StepX
                            If I < 14 And I Mod 2 = 0 Then
                                .LblTest.Text = CStr(I * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, FntArial, Brush, X - .LblTest.Width / 2, Y)
                            End If
                            If I <> 0 And I < 13 Then
                                Grf.DrawLine(pn, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                            End If
                        Next I

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)

                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)

                End Select

                ' After drawing, the bitmap selection is reset and all auxiliary pictures and the
                ' second auxiliary panel are hidden. The canvas is then invalidated so it repaints
                ' from its updated image.
                .SelectedBitmapIndex = 0

                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False

                .PnlAux2.Visible = False
                .PicDrawCanvas.Invalidate()
            End With

        Catch ex As Exception
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "BiLevelST33.vb")
        Finally
            ' The canvas graphics and the pen are released whether drawing finished, exited early
            ' or failed. GraPnlGraphic stays with the form and is disposed on the next call.
            If Grf IsNot Nothing Then Grf.Dispose()
            pn.Dispose()
        End Try
    End Sub

#End Region

#Region "WriteValueOfView"
    ''' <summary>
    ''' Write Values to FrmPatient
    ''' </summary>
    ''' <param name="Frm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmPatient) As Object
        ' The base implementation fills the common fields first; only the two pressure texts are
        ' overwritten here.
        MyBase.WriteValuesOfView(Frm)
        Dim val2 As Single
        Dim val4 As Single

        Try
            ' Pressure text is Value divided by VStep plus ConvertAdd, then a space and the unit,
            ' taken from the table DefStructPara filled.
            Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).VStep) + DevicePara(ParaNames.PressureInsp).ConvertAdd & " " & DevicePara(ParaNames.PressureInsp).Unit
            Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.PressureExsp).Value / DevicePara(ParaNames.PressureExsp).VStep) + DevicePara(ParaNames.PressureExsp).ConvertAdd & " " & DevicePara(ParaNames.PressureExsp).Unit

        Catch ex As Exception
            ' The error is reported only when Debugvar is set; otherwise the labels keep their
            ' earlier text.
            If Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString(), "AutoTREND")
        End Try
    End Function

#End Region

#Region "WriteValuesOfview(FrmSettings)"
    ''' <summary>
    ''' Write Values to FrmSettings. This is a special formatted string, which
    ''' contains a unit, and is not able to display by UpdateDisplayData.
    ''' </summary>
    ''' <param name="Frm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function WriteValuesOfView(ByVal Frm As FrmSettings)
        ' Copies DevicePara into the settings form. On the first call it builds the combo lists;
        ' on every call it selects the entries matching the current values and sets derived texts
        ' such as the I:E ratio.
        Dim I As Integer
        Dim Radio As Single
        Dim Alarm As String

        Try
            'combobox filling routine
            If Not Frm.IsInitialized Then

                ' should be extracted to the same function as in the endcheck form

                With Frm.CboMode
                    ' Lists are built only while the form is not initialized, and this method
                    ' never sets the flag itself. Later calls only move selections, so the list
                    ' contents reflect the parameter ranges at the time of the build.
                    .Items.Clear()
                    ' Entries are in the order S, ST, T. The selection below is the mode value
                    ' minus 3, so mode values 3, 4 and 5 map to these entries.
                    .Items.Add("Bilevel-S")
                    .Items.Add("Bilevel-ST")
                    .Items.Add("Bilevel-T")
                End With

                With Frm.CboLanguage
                    .Items.Clear()
                    .Items.Add(PRFrmMain.LngLng(0))
                    .Items.Add(PRFrmMain.LngLng(1))
                End With
                With Frm.CboMenuType
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(35))
                    .Items.Add(PRFrmMain.DeviceLng(34))
                End With
                With Frm.CboThreshold
                    .Items.Clear()
                    .Items.Add("50 %")
                    .Items.Add("100 %")
                End With
                With Frm.CboDelay
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(18))
                    .Items.Add(PRFrmMain.DeviceLng(19))
                End With
                With Frm.CboAccuracy
                    .Items.Clear()
                    .Items.Add(Format(0.1, "0.0") & " hPa")
                    .Items.Add(Format(0.5, "0.0") & " hPa")
                End With
                With Frm.CboHeating
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(51))
                    .Items.Add(PRFrmMain.DeviceLng(52))
                End With

                With Frm.CboIntroText
                    .Items.Clear()
                    ' Indices 0 to 17 hold Intro1 to Intro18, and index 18 holds the extra
                    ' DeviceLng(32) entry that is selected below.
                    For I = 1 To 18
                        .Items.Add("Intro" & I)
                    Next I
                    .Items.Add(PRFrmMain.DeviceLng(32))
                End With

                With Frm.CboSTime
                    .Items.Clear()
                    I = 0
                    ' Each ranged list enumerates Min, Min + VStep, ... up to and including Max,
                    ' showing each step divided by Convert, plus the unit. An entry's index
                    ' therefore equals (Value - Min) / VStep, which the selection code relies on.
                    ' VStep must be positive for the loop to end.
                    Do While I * DevicePara(ParaNames.SoftStartTime).VStep + DevicePara(ParaNames.SoftStartTime).Min <= DevicePara(ParaNames.SoftStartTime).Max
                        .Items.Add(((I * DevicePara(ParaNames.SoftStartTime).VStep + DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).Convert) & " " & DevicePara(ParaNames.SoftStartTime).Unit)
                        I += 1
                    Loop
                End With

                With Frm.CboMaskTest
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.MaskTestTime).VStep + DevicePara(ParaNames.MaskTestTime).Min <= DevicePara(ParaNames.MaskTestTime).Max
                        .Items.Add(((I * DevicePara(ParaNames.MaskTestTime).VStep + DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).Convert) & " " & DevicePara(ParaNames.MaskTestTime).Unit)
                        I += 1
                    Loop
                End With
                With Frm.CboMaskAlertOnOff
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    .Items.Add(PRFrmMain.DeviceLng(18))
                End With

                With Frm.CboAlarmDelay
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.MaskAlarmTime).VStep + DevicePara(ParaNames.MaskAlarmTime).Min <= DevicePara(ParaNames.MaskAlarmTime).Max
                        .Items.Add(((I * DevicePara(ParaNames.MaskAlarmTime).VStep + DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).Convert) & " " & DevicePara(ParaNames.MaskAlarmTime).Unit)
                        I += 1
                    Loop
                End With

                With Frm.CboPressDiff
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Mask-alarm pressure entries read +/- followed by the step divided by
                        ' Convert (5, from DefStructPara) with one decimal.
                        .Items.Add("+/- " & Format((I * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & DevicePara(ParaNames.MaskAlarmPress).Unit)
                        I += 1
                    Loop
                End With

                With Frm.CboPress1
                    .Items.Clear()
                    I = 0
                    ' Pressure entries also add ConvertAdd. With Min 50, Max 200 and, for example,
                    ' a VStep of 5, the list holds 31 entries from 3.0 to 33.0, and the value 115
                    ' is index 13, shown as 16.0.
                    Do While I * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min <= DevicePara(ParaNames.PressureInsp).Max
                        .Items.Add(Format((I * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert + DevicePara(ParaNames.PressureInsp).ConvertAdd, "0.0") & " " & DevicePara(ParaNames.PressureInsp).Unit)
                        I += 1
                    Loop
                End With
                With Frm.CboPress2
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min <= DevicePara(ParaNames.PressureExsp).Max
                        .Items.Add(Format((I * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).Convert + DevicePara(ParaNames.PressureExsp).ConvertAdd, "0.0") & " " & DevicePara(ParaNames.PressureExsp).Unit)
                        I += 1
                    Loop
                End With

                With Frm.CboPress3
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.SlopeInsp).VStep + DevicePara(ParaNames.SlopeInsp).Min <= DevicePara(ParaNames.SlopeInsp).Max
                        .Items.Add(Format((I * DevicePara(ParaNames.SlopeInsp).VStep + DevicePara(ParaNames.SlopeInsp).Min) / DevicePara(ParaNames.SlopeInsp).Convert, "0.0") & " " & DevicePara(ParaNames.SlopeInsp).Unit)
                        I += 1
                    Loop
                End With

                With Frm.CboPress4
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.SlopeExsp).VStep + DevicePara(ParaNames.SlopeExsp).Min <= DevicePara(ParaNames.SlopeExsp).Max
                        .Items.Add(Format((I * DevicePara(ParaNames.SlopeExsp).VStep + DevicePara(ParaNames.SlopeExsp).Min) / DevicePara(ParaNames.SlopeExsp).Convert, "0.0") & " " & DevicePara(ParaNames.SlopeExsp).Unit)
                        I += 1
                    Loop
                End With
                With Frm.CboPress5
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.Trigger).VStep + DevicePara(ParaNames.Trigger).Min <= DevicePara(ParaNames.Trigger).Max
                        .Items.Add(((I * DevicePara(ParaNames.Trigger).VStep + DevicePara(ParaNames.Trigger).Min) / DevicePara(ParaNames.Trigger).Convert) & " " & DevicePara(ParaNames.Trigger).Unit)
                        I += 1
                    Loop
                End With
                With Frm.CboRsp1
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.Frequency).VStep + DevicePara(ParaNames.Frequency).Min <= DevicePara(ParaNames.Frequency).Max
                        .Items.Add(((I * DevicePara(ParaNames.Frequency).VStep + DevicePara(ParaNames.Frequency).Min) / DevicePara(ParaNames.Frequency).Convert) & " " & DevicePara(ParaNames.Frequency).Unit)
                        I += 1
                    Loop
                End With
                With Frm.CboRsp2
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.InspirationPerCent).VStep + DevicePara(ParaNames.InspirationPerCent).Min <= DevicePara(ParaNames.InspirationPerCent).Max
                        .Items.Add(((I * DevicePara(ParaNames.InspirationPerCent).VStep + DevicePara(ParaNames.InspirationPerCent).Min) / DevicePara(ParaNames.InspirationPerCent).Convert) & " " & DevicePara(ParaNames.InspirationPerCent).Unit)
                        I += 1
                    Loop
                End With

                With Frm.CboRsp3
                    .Items.Clear()
                    I = 0
                    Do While I * DevicePara(ParaNames.DelayTime).VStep + DevicePara(ParaNames.DelayTime).Min <= DevicePara(ParaNames.DelayTime).Max
                        .Items.Add(((I * DevicePara(ParaNames.DelayTime).VStep + DevicePara(ParaNames.DelayTime).Min) / DevicePara(ParaNames.DelayTime).Convert) & " " & DevicePara(ParaNames.DelayTime).Unit)
                        I += 1
                    Loop
                End With
            End If

            With Frm.CboMode
                .ForeColor = Color.Black
                ' A mode value outside 3 to 5 makes this assignment throw. The exception is logged
                ' at the end and every control after this point is left unchanged.
                .SelectedIndex = DevicePara(ParaNames.Mode).Value - 3
            End With

            ' change of language is only ment to be changed with TREND 5.7 or higher and heigher.
            ' older devices (maybe with these software) should be not touched, because changing
            ' language with german without user name, needs longer than 5 minutes to start
            With Frm.CboLanguage
                .ForeColor = Color.Black
                ' The selection is skipped when the language list is empty.
                If .Items.Count > 0 Then .SelectedIndex = DevicePara(ParaNames.Language).Value
            End With

            ' the blocking of the language and menu field is done automatically in 
            ' the language dependent update function, based on the device type and 
            ' state
            If Not DevicePara(ParaNames.MenuTypeChangeBlocked).Value Then
                ' The combo is left alone while menu-type changes are blocked. Otherwise the index
                ' is 1 minus the stored value, so 1 selects the first entry (DeviceLng(35)) and 0
                ' the second.
                With Frm.CboMenuType
                    .ForeColor = Color.Black
                    If .Items.Count > 0 Then .SelectedIndex = 1 - DevicePara(ParaNames.MenuType).Value
                End With
            End If

            With Frm.LblAutomaticValue
                ' The label shows DeviceLng(18) when the automatic state is 1 and DeviceLng(19)
                ' otherwise; the button below shows the opposite text.
                If DevicePara(ParaNames.AutoState).Value = 1 Then
                    .Text = PRFrmMain.DeviceLng(18)
                Else
                    .Text = PRFrmMain.DeviceLng(19)
                End If
                .ForeColor = Color.Black
            End With

            With Frm.BtnAutomatic
                If DevicePara(ParaNames.AutoState).Value = 1 Then
                    .Text = PRFrmMain.DeviceLng(19)
                Else ' = O  (0 Or Other)
                    .Text = PRFrmMain.DeviceLng(18)
                End If
                ' The automatic button is enabled only in BIPAPS mode.
                If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            With Frm.TxtPINCode
                .Text = DevicePara(ParaNames.PinCode).Value
                .ForeColor = Color.Black
            End With
            With Frm.CboThreshold
                .ForeColor = Color.Black
                ' The stored value 0 or 1 is used directly as the index, selecting 50 % or 100 %.
                .SelectedIndex = DevicePara(ParaNames.LCD).Value
            End With

            With Frm.CboDelay
                .ForeColor = Color.Black
                ' Scroll delay and display accuracy are stored reversed: value 1 selects index 0
                ' and value 0 selects index 1. For accuracy, 1 shows 0.1 hPa and 0 shows 0.5 hPa.
                .SelectedIndex = 1 - DevicePara(ParaNames.MenuScroll).Value
            End With

            With Frm.CboAccuracy
                .ForeColor = Color.Black
                .SelectedIndex = 1 - DevicePara(ParaNames.DisplayAccuracy).Value
            End With

            With Frm.CboHeating
                .ForeColor = Color.Black
                .SelectedIndex = DevicePara(ParaNames.HeatingDisplay).Value
            End With

            ' The intro boxes are switched to idle before their text is written and back to normal
            ' afterwards.
            Frm.setIntroTextBoxesToIdle(True)
            ' The intro text is split into two lines of at most 16 characters. The first 16 go to
            ' the first box and characters 17 to 32 to the second, each with trailing spaces
            ' trimmed. A 20-character text puts characters 17 to 20 in the second box; a text of
            ' 16 or fewer leaves the second box empty.
            If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                ' if text > 16
                Alarm = Left(DevicePara(ParaNames.IntroText).Value, 16)
                Frm.TxtIntro1.Text = Alarm.TrimEnd(" "c)
                Alarm = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                Frm.TxtIntro2.Text = Alarm.TrimEnd(" "c)
            Else
                ' if text <= 16
                If Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    Alarm = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    Frm.TxtIntro1.Text = Alarm.TrimEnd(" "c)
                    Frm.TxtIntro2.Text = ""
                Else
                    ' unknown Intro 
                    Frm.TxtIntro1.Text = ""
                    Frm.TxtIntro2.Text = ""
                End If
            End If
            Frm.TxtIntro1.ForeColor = Color.Black
            Frm.TxtIntro2.ForeColor = Color.Black
            Frm.setIntroTextBoxesToIdle(False)

            With Frm.CboIntroText
                .ForeColor = Color.Black
                ' Index 18 is the extra entry after the 18 presets, so no preset appears selected
                ' after the values are written.
                .SelectedIndex = 18
            End With

            With Frm.CboSTime
                .ForeColor = Color.Black
                ' The selection index is (Value - Min) / VStep, the inverse of the list building
                ' above, converted implicitly to an integer. A value outside Min..Max throws and
                ' ends the update here.
                .SelectedIndex = (DevicePara(ParaNames.SoftStartTime).Value - DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).VStep
            End With

            With Frm.CboMaskTest
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.MaskTestTime).Value - DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).VStep
            End With
            ' Mask-alarm on/off follows the same index rule; its entries were added as
            ' DeviceLng(19) then DeviceLng(18).
            Frm.CboMaskAlertOnOff.SelectedIndex = (DevicePara(ParaNames.MaskAlarmState).Value - DevicePara(ParaNames.MaskAlarmState).Min) / DevicePara(ParaNames.MaskAlarmState).VStep
            Frm.CboMaskAlertOnOff.ForeColor = Color.Black

            With Frm.CboAlarmDelay
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.MaskAlarmTime).Value - DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).VStep
            End With

            With Frm.CboPressDiff
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
            End With

            With Frm.CboPress1
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep
            End With
            With Frm.CboPress2
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.PressureExsp).Value - DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).VStep
            End With

            With Frm.CboPress3
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.SlopeInsp).Value - DevicePara(ParaNames.SlopeInsp).Min) / DevicePara(ParaNames.SlopeInsp).VStep
            End With
            With Frm.CboPress4
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.SlopeExsp).Value - DevicePara(ParaNames.SlopeExsp).Min) / DevicePara(ParaNames.SlopeExsp).VStep
            End With
            With Frm.CboPress5
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.Trigger).Value - DevicePara(ParaNames.Trigger).Min) / DevicePara(ParaNames.Trigger).VStep
            End With

            With Frm.CboRsp1
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.Frequency).Value - DevicePara(ParaNames.Frequency).Min) / DevicePara(ParaNames.Frequency).VStep
            End With

            With Frm.CboRsp2
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.InspirationPerCent).Value - DevicePara(ParaNames.InspirationPerCent).Min) / DevicePara(ParaNames.InspirationPerCent).VStep
            End With

            With Frm.CboRsp3
                .ForeColor = Color.Black
                .SelectedIndex = (DevicePara(ParaNames.DelayTime).Value - DevicePara(ParaNames.DelayTime).Min) / DevicePara(ParaNames.DelayTime).VStep
            End With

            With Frm.LblRsp4Value
                ' For the I:E ratio, Radio is the breath period, 60 divided by the frequency in
                ' display units, and p is the inspiration percentage divided by Convert, times
                ' 0.01. The ratio (Radio * (1 - p)) / (Radio * p) reduces to (1 - p) / p, so p =
                ' 0.4 gives 0.6 / 0.4, shown as 1:1.5.
                Radio = 60 / (DevicePara(ParaNames.Frequency).Value / DevicePara(ParaNames.Frequency).Convert)
                .Text = "1:" & Format((Radio * (1 - 0.01 * DevicePara(ParaNames.InspirationPerCent).Value / DevicePara(ParaNames.InspirationPerCent).Convert)) / (((Radio * 0.01) * DevicePara(ParaNames.InspirationPerCent).Value) / DevicePara(ParaNames.InspirationPerCent).Convert), "0.0")
                .ForeColor = Color.Black
            End With


        Catch ex As Exception
            ' Failures are logged, not shown; controls after the failing step keep their previous
            ' values.
            log.Error("error in write values of view in Class BilevelST", ex)
        End Try

    End Function

#End Region

#Region "EndcheckUpdateDisplayData"
    ''' <summary>
    ''' Sets items of combobox according to device and selects active device settings
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function EndcheckUpdateDisplayData()
        ' Fills the end-check form from the device parameters: the language list and whether it
        ' may be changed, the serial number field and the intro text with its preset list. The
        ' lists are cleared and refilled on every call, unlike the settings form.
        Dim I As Integer
        Dim Alarm As String

        Try
            'langauge
            With Deklarationen.prFrmEndcheck.CboLanguage
                .Items.Clear()
                .Items.Add(PRFrmMain.LngLng(0))
                .Items.Add(PRFrmMain.LngLng(1))
                ' The stored language value is used directly as the index into the two languages.
                .SelectedIndex = DevicePara(ParaNames.Language).Value
            End With

            ' change of language is only ment to be changed in TREND 5.7 with software
            ' (maybe older devices with these software) versions, older devices should be not touched, because
            ' changing language with german without user name, needs longer than 5 minutes to start
            If (((PrSWVersion < 4.7F) And (PrSWVersion >= 4)) Or ((PrSWVersion < 5.6F) And (PrSWVersion >= 5)) Or ((PrSWVersion < 6.7F) And (PrSWVersion >= 6)) Or (PrSWVersion = 7)) Then
                ' Language editing stays enabled only for versions in [4, 4.7), [5, 5.6), [6, 6.7)
                ' or exactly 7, so 6.5 enables it. For 6.7 the language option is unticked, its
                ' panel disabled and the list filled just above is emptied again.
                Deklarationen.prFrmEndcheck.PnlLanguage.Enabled = True
            Else
                Deklarationen.prFrmEndcheck.ChkLanguage.Checked = False
                Deklarationen.prFrmEndcheck.PnlLanguage.Enabled = False
                Deklarationen.prFrmEndcheck.CboLanguage.Items.Clear()
            End If

            'serial number
            With Deklarationen.prFrmEndcheck
                ' Only the first serial field is used. It gets the first 8 characters of the
                ' serial number, trimmed, while the second is cleared and disabled.
                .TxtSerial1.MaxLength = 8
                .TxtSerial2.MaxLength = 8
                .TxtSerial1.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 8))
                .TxtSerial2.Text = ""
                .TxtSerial2.Enabled = False


                ' The intro text is split the same way as in the settings form: 16 characters per
                ' box, trailing spaces trimmed.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    ' if text > 16
                    Alarm = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    .TxtIntro1.Text = Alarm.TrimEnd(" "c)
                    Alarm = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    .TxtIntro2.Text = Alarm.TrimEnd(" "c)
                Else
                    ' if text <= 16
                    If Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                        Alarm = Left(DevicePara(ParaNames.IntroText).Value, 16)
                        .TxtIntro1.Text = Alarm.TrimEnd(" "c)
                        .TxtIntro2.Text = ""
                    Else
                        ' unknown Intro 
                        .TxtIntro1.Text = ""
                        .TxtIntro2.Text = ""
                    End If
                End If

                ' The preset list is rebuilt with Intro1 to Intro18 plus the extra entry at index
                ' 18, which is selected.
                .CboIntroText.Items.Clear()
                For I = 1 To 18
                    .CboIntroText.Items.Add("Intro" & I)
                Next I
                .CboIntroText.Items.Add(PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18

                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black

                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black
            End With
        Catch ex As Exception
            ' The error is shown only when Debugvar is set; otherwise the form keeps whatever had
            ' been filled before the failure.
            If Debugvar Then ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString, "BiLevel.vb")
        End Try
    End Function
#End Region

End Class
