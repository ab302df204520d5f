' Lays out the bi-level patient dialog and fills it from the patient and device parameters. Every
' panel, label, text box and button is positioned as a proportion of the form's current size, and
' stored values are converted into display text. Work runs top to bottom: the patient panel's two
' columns of rows are stacked with a running offset, the patient panel is then resized to fit its
' buttons, and the display and character panels take the height that remains. The pressure bar
' graph, built from repeated small panels, is rebuilt only while Frm.IsInitialized is False, and
' that flag is set only after every step has succeeded. Any exception stops the layout where it
' happened and is reported only when Debugvar is set.
Partial Public Class BiLevel
    Inherits Device


    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)
        Dim myPen As Pen = New Pen(Color.DarkGoldenrod)
        Dim myFormat As StringFormat = New StringFormat
        Dim g As Graphics
        Dim i As Integer
        Dim lMaxwidth As Integer
        Dim pOneLine As Integer
        Dim Width As Long
        Dim Height As Long
        Dim PatientbarH As Long

        Dim Column As Integer
        Dim LineH As Long
        Dim Case1 As Long
        Dim PressureBarW As Long
        Dim i_PressurBar As Integer
        Dim PressurePlus As Long
        Dim StartLeft As Long
        Try
            myFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal

            ' The shared Brush field is replaced on each call, so the previous brush is disposed
            ' first to release its GDI handle rather than waiting for finalization.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' Form size is read once, and every position below is a fraction of these two numbers,
            ' so calling again after a resize rescales the whole dialog. Height is reused further
            ' down as the row height of the display section.
            Width = Frm.Width
            Height = Frm.Height

            ' ########################### Patient #################################
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' Fractional Doubles assigned to Integer control properties or Long locals round to
            ' the nearest whole pixel, with ties going to the even number; for example, 0.94 * 850
            ' gives 799.
            Frm.PnlPatient.Width = Width * 0.94
            Frm.PnlPatient.Height = Height * 0.45
            Frm.PnlPatient.Top = Height * 0.03
            Frm.PnlPatient.Left = Width * 0.04
            Frm.PnlPatient.Parent = Frm

            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height

            Dim PatBarH As Long
            ' Patient rows are PatBarH tall (10% of the panel height) and separated by LblHigh
            ' (1%), so each following row starts PatBarH + LblHigh further down. With a panel
            ' height of 450, PatBarH is 45 and LblHigh is 4.5, which rounds to 4, giving a step of
            ' 49.
            PatBarH = 0.1 * Frm.PnlPatient.Height
            ' Every row in both patient columns uses this width, and the display section reuses it
            ' as the width of its left column.
            Dim PatBarW As Long = 0.9174468085106382 * Frm.PnlPatient.Width / 2 'passend zu BiLevO2


            Dim PatientPnlW As Long
            Dim pnlLeft As Long
            Dim LblLeft, LblHigh As Long
            Dim TxtLeft, TxtWidth, TxtHigh As Long

            pnlLeft = 0.01 * Frm.PnlPatient.Width
            PatientPnlW = PatBarW
            ' PatientbarH is the running top offset inside PnlPatient. It starts below the title
            ' label at 12% of the panel height (54 for a height of 450) and is advanced before
            ' each new row.
            PatientbarH = 0.12 * Frm.PnlPatient.Height
            LblLeft = 0.02 * PatBarW
            LblHigh = 0.01 * Frm.PnlPatient.Height

            ' ID
            Frm.PnlPatID.Left = pnlLeft
            Frm.PnlPatID.Top = PatientbarH
            Frm.PnlPatID.Width = PatientPnlW
            Frm.PnlPatID.Height = PatBarH
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = LblLeft
            ' Captions and editors are centred vertically with (row height − control height) / 2.
            ' The caption is AutoSize, so its Height comes from its font.
            Frm.LblPatID.Top = (PatBarH - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            ' Editors start at 37% of the row width and take 60% of it, ending at 97%. That leaves
            ' a 3% right margin, and the caption uses the space to their left.
            TxtWidth = 0.6 * PatientPnlW
            TxtHigh = 0.9 * PatBarH
            TxtLeft = 0.37 * PatientPnlW

            ' Height is set before Top, and Top reads the control's Height back instead of using
            ' TxtHigh. The centring therefore uses whatever height the text box actually accepted
            ' for its font.
            Frm.TxtPatID.Height = TxtHigh
            Frm.TxtPatID.Width = TxtWidth
            Frm.TxtPatID.Left = TxtLeft
            Frm.TxtPatID.Top = (PatBarH - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black

            ' The stored parameter value is written into the editor as it is, with no scaling.
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value

            ' LastName
            PatientbarH += PatBarH + LblHigh

            ' Each further row of the left column moves the offset down by one step. With a panel
            ' height of 450, the nine rows start at 54, 103, 152, 201, 250, 299, 348, 397 and 446.
            Frm.PnlLName.Left = pnlLeft
            Frm.PnlLName.Top = PatientbarH
            Frm.PnlLName.Width = PatientPnlW
            Frm.PnlLName.Height = PatBarH
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = LblLeft
            Frm.LblLName.Top = (PatBarH - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            Frm.TxtLName.Height = TxtHigh
            Frm.TxtLName.Width = TxtWidth
            Frm.TxtLName.Left = TxtLeft
            Frm.TxtLName.Top = (PatBarH - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black

            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value

            ' Firstname
            PatientbarH += PatBarH + LblHigh

            Frm.PnlFName.Left = pnlLeft
            Frm.PnlFName.Top = PatientbarH
            Frm.PnlFName.Width = PatientPnlW
            Frm.PnlFName.Height = PatBarH
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = LblLeft
            Frm.LblFName.Top = (PatBarH - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            Frm.TxtFName.Height = TxtHigh
            Frm.TxtFName.Width = TxtWidth
            Frm.TxtFName.Left = TxtLeft
            Frm.TxtFName.Top = (PatBarH - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black

            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value


            ' Sex
            PatientbarH += PatBarH + LblHigh

            Frm.PnlSex.Left = pnlLeft
            Frm.PnlSex.Top = PatientbarH
            Frm.PnlSex.Width = PatientPnlW
            Frm.PnlSex.Height = PatBarH
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = LblLeft
            Frm.LblSex.Top = (PatBarH - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            Frm.RBtnMale.Height = TxtHigh
            Frm.RBtnFemale.Height = TxtHigh
            ' The two radio buttons split the 60% editor area into halves: male runs from 37% to
            ' 67% of the row and female from 67% to 97%.
            Frm.RBtnMale.Width = PatientPnlW * 0.6 / 2
            Frm.RBtnFemale.Width = PatientPnlW * 0.6 / 2
            Frm.RBtnMale.Left = TxtLeft
            Frm.RBtnMale.Top = (PatBarH - Frm.RBtnMale.Height) / 2
            Frm.RBtnFemale.Left = 0.67 * PatientPnlW
            Frm.RBtnFemale.Top = (PatBarH - Frm.RBtnFemale.Height) / 2

            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)

            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Sex is stored as a code: 1 checks male and 2 checks female. Any other value,
            ' including 0, unchecks both so that no previous selection stays checked.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            ' Birthday
            PatientbarH += PatBarH + LblHigh

            Frm.PnlBirthday.Left = pnlLeft
            Frm.PnlBirthday.Top = PatientbarH
            Frm.PnlBirthday.Width = PatientPnlW
            Frm.PnlBirthday.Height = PatBarH
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = LblLeft
            Frm.LblBirthday.Top = (PatBarH - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = TxtHigh
            ' Width and, for City, Left are computed from the panel's actual width instead of
            ' TxtWidth and TxtLeft. The panel was just given PatientPnlW, so both give the same
            ' 60% width and 37% position.
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = TxtLeft
            Frm.TxtBirthday.Top = (PatBarH - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black

            ' A stored 0 means no birthday, and the text box is then left unchanged.
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
                ' The birthday is packed into one integer: the year sits above bit 16, the month
                ' in bits 8 to 15 and the day in the low byte. Integer division by &H10000 yields
                ' the year, division by &H100 masked with &HFF yields the month, and the low byte
                ' yields the day; for month 5 and day 12 the low 16 bits are 5 * 256 + 12 = 1292.
                ' DateSerial builds the date, which becomes text in the current culture's short
                ' date form.
                Frm.TxtBirthday.Text = DateSerial(PatientPara(PatientNames.Birthday).Value \ &H10000,
                                (PatientPara(PatientNames.Birthday).Value \ &H100) And &HFF,
                                PatientPara(PatientNames.Birthday).Value And &HFF)
            End If

            ' Street
            PatientbarH += PatBarH + LblHigh

            Frm.PnlStreet.Left = pnlLeft
            Frm.PnlStreet.Top = PatientbarH
            Frm.PnlStreet.Width = PatientPnlW
            Frm.PnlStreet.Height = PatBarH
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = LblLeft
            Frm.LblStreet.Top = (PatBarH - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = TxtHigh
            Frm.TxtStreet.Width = TxtWidth
            Frm.TxtStreet.Left = TxtLeft
            Frm.TxtStreet.Top = (PatBarH - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black

            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value


            ' City
            PatientbarH += PatBarH + LblHigh

            Frm.PnlCity.Left = pnlLeft
            Frm.PnlCity.Top = PatientbarH
            Frm.PnlCity.Width = PatientPnlW
            Frm.PnlCity.Height = PatBarH
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = LblLeft
            Frm.LblCity.Top = (PatBarH - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            Frm.TxtCity.Height = TxtHigh
            Frm.TxtCity.Width = TxtWidth
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (PatBarH - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black

            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value


            ' ZipCode
            PatientbarH += PatBarH + LblHigh

            Frm.PnlZipCode.Left = pnlLeft
            Frm.PnlZipCode.Top = PatientbarH
            Frm.PnlZipCode.Width = PatientPnlW
            Frm.PnlZipCode.Height = PatBarH
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = LblLeft
            Frm.LblZipCode.Top = (PatBarH - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            Frm.TxtZipCode.Height = TxtHigh
            Frm.TxtZipCode.Width = TxtWidth
            Frm.TxtZipCode.Left = TxtLeft
            Frm.TxtZipCode.Top = (PatBarH - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black

            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value

            ' Phone
            PatientbarH += PatBarH + LblHigh

            Frm.PnlPhone.Left = pnlLeft
            Frm.PnlPhone.Top = PatientbarH
            Frm.PnlPhone.Width = PatientPnlW
            Frm.PnlPhone.Height = PatBarH
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = LblLeft
            Frm.LblPhone.Top = (PatBarH - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            Frm.TxtPhone.Height = TxtHigh
            Frm.TxtPhone.Width = TxtWidth
            Frm.TxtPhone.Left = TxtLeft
            Frm.TxtPhone.Top = (PatBarH - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black

            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value


            ' #############################################################################
            ' #################### Weight, Height, BMI, Bloodpressure #####################
            PatientbarH = Frm.PnlPatID.Top
            ' The second column keeps the same row height, step and width but moves to a new left
            ' edge and restarts at the first row's top. Weight, Height, BMI/BP, Insurance and GP
            ' therefore line up with ID, LastName, FirstName, Sex and Birthday.
            pnlLeft = 0.5312765957446809 * Frm.PnlPatient.Width

            ' Weight
            Frm.PnlWeight.Left = pnlLeft
            Frm.PnlWeight.Top = PatientbarH
            Frm.PnlWeight.Width = PatientPnlW
            Frm.PnlWeight.Height = PatBarH
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = LblLeft
            Frm.LblWeight.Top = (PatBarH - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            Frm.TxtWeight.Height = TxtHigh
            ' Numeric editors are narrower, covering 20% of the row from 37% to 57%. The unit
            ' caption follows at 58%, and the two unit radio buttons sit at 68% and 83%, each 15%
            ' wide and ending at 98%.
            Frm.TxtWeight.Width = PatientPnlW * 0.2
            Frm.TxtWeight.Left = TxtLeft
            Frm.TxtWeight.Top = (PatBarH - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * PatientPnlW
            Frm.LblWeightUnit.Top = (PatBarH - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnKg.Height = TxtHigh
            Frm.RBtnLb.Height = TxtHigh
            Frm.RBtnKg.Width = PatientPnlW * 0.15
            Frm.RBtnLb.Width = PatientPnlW * 0.15
            Frm.RBtnKg.Left = 0.68 * PatientPnlW
            Frm.RBtnKg.Top = (PatBarH - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * PatientPnlW
            Frm.RBtnLb.Top = (PatBarH - Frm.RBtnLb.Height) / 2

            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Height
            PatientbarH += PatBarH + LblHigh
            Frm.PnlHeight.Left = pnlLeft
            Frm.PnlHeight.Top = PatientbarH
            Frm.PnlHeight.Width = PatientPnlW
            Frm.PnlHeight.Height = PatBarH
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = LblLeft
            Frm.LblHeight.Top = (PatBarH - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            Frm.TxtHeight.Height = TxtHigh
            Frm.TxtHeight.Width = PatientPnlW * 0.2
            Frm.TxtHeight.Left = TxtLeft
            Frm.TxtHeight.Top = (PatBarH - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * PatientPnlW
            Frm.LblHeightUnit.Top = (PatBarH - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnCm.Height = TxtHigh
            Frm.RBtnIn.Height = TxtHigh
            Frm.RBtnCm.Width = PatientPnlW * 0.15
            Frm.RBtnIn.Width = PatientPnlW * 0.15
            Frm.RBtnCm.Left = 0.68 * PatientPnlW
            Frm.RBtnCm.Top = (PatBarH - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * PatientPnlW
            Frm.RBtnIn.Top = (PatBarH - Frm.RBtnIn.Height) / 2

            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight and UnitHeight choose the shown unit: 0 selects kg or cm, and any other
            ' value selects lb or in. The unit caption next to each editor follows the same
            ' choice.
            If UnitWeight = 0 Then
                Frm.RBtnKg.Checked = True : Frm.RBtnLb.Checked = False : Frm.LblWeightUnit.Text = "kg"
            Else : Frm.RBtnKg.Checked = False : Frm.RBtnLb.Checked = True : Frm.LblWeightUnit.Text = "lb"
            End If
            If UnitHeight = 0 Then
                Frm.RBtnCm.Checked = True : Frm.RBtnIn.Checked = False : Frm.LblHeightUnit.Text = "cm"
            Else : Frm.RBtnCm.Checked = False : Frm.RBtnIn.Checked = True : Frm.LblHeightUnit.Text = "in"
            End If

            ' A stored weight of 0 counts as not entered and leaves the editor empty. Otherwise
            ' the stored value is divided by its Convert factor to give kilograms; Value 750 with
            ' Convert 10 gives 75.0 kg.
            If PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    ' For pounds the kilogram figure is multiplied by 2.204623, so 75 kg becomes
                    ' 165.346, which is formatted to one decimal as 165.3.
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / (PatientPara(PatientNames.Weight).Convert), "0.0")
                Else
                    Frm.TxtWeight.Text = Format((PatientPara(PatientNames.Weight).Value) / (PatientPara(PatientNames.Weight).Convert), "0.0")
                End If
            End If

            ' Height is shown in centimetres straight from the stored value, with no Convert step.
            ' A stored 0 leaves the editor empty.
            If PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    ' Inches are centimetres times 0.393701, rounded to a whole number: 180 cm
                    ' gives 70.87, shown as 71. Math.Round sends exact halves to the even number.
                    Frm.TxtHeight.Text = Math.Round((PatientPara(PatientNames.Height).Value * 0.393701), 0)
                Else
                    Frm.TxtHeight.Text = (PatientPara(PatientNames.Height).Value)
                End If
            End If

            ' BMI
            PatientbarH += PatBarH + LblHigh
            Frm.PnlBMI.Left = pnlLeft
            Frm.PnlBMI.Top = PatientbarH
            ' The BMI panel takes 40% of the row. The blood-pressure panel starts at 42% and takes
            ' the remaining 58%, so both end at the same right edge as the full-width rows, with a
            ' 2% gap between them.
            Frm.PnlBMI.Width = PatientPnlW * 0.4
            Frm.PnlBMI.Height = PatBarH
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = LblLeft
            Frm.LblBMI.Top = (PatBarH - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            Frm.LblBMIValue.AutoSize = True
            ' The value label starts 2% of the row past the caption's right edge, since the
            ' caption itself starts at 2%. The caption text is assigned first, so its AutoSize
            ' width is already known here.
            Frm.LblBMIValue.Left = 0.04 * PatientPnlW + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (PatBarH - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' BloodPressure
            Frm.PnlBP.Left = pnlLeft + 0.42 * PatientPnlW
            Frm.PnlBP.Top = PatientbarH
            Frm.PnlBP.Width = PatientPnlW * 0.58
            Frm.PnlBP.Height = PatBarH
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = LblLeft
            Frm.LblBP.Top = (PatBarH - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            ' Inside the BP panel the systolic editor sits at 60%, the slash at 75% and the
            ' diastolic editor at 80%, each editor 15% wide, so the row reads systolic /
            ' diastolic. A stored 0 leaves the matching editor empty.
            Frm.TxtMin.Height = TxtHigh
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (PatBarH - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            End If


            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (PatBarH - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            Frm.TxtMax.Height = TxtHigh
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (PatBarH - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            End If

            ' BMI is shown only when both editors received text, that is, when both stored values
            ' were nonzero. It is computed from the stored metric values rather than the displayed
            ' ones, so the kg/lb and cm/in choice does not change it.
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                Dim Weight As Single
                Dim BodyHeight As Single

                If PatientPara(PatientNames.Height).Value <> 0 Then
                    Weight = (PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert)
                    ' Body height is divided by its own Convert factor to give metres; Value 180
                    ' with a Convert of 100 gives 1.80.
                    BodyHeight = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
                    ' BMI is kg / m², so 75 / 1.80² = 75 / 3.24 = 23.15, which is formatted as
                    ' 23.1.
                    Frm.LblBMIValue.Text = Format((Weight / BodyHeight ^ 2), "0.0")
                End If
            End If

            ' Insurance
            PatientbarH += PatBarH + LblHigh

            Frm.PnlInsurance.Left = pnlLeft
            Frm.PnlInsurance.Top = PatientbarH
            Frm.PnlInsurance.Width = PatientPnlW
            Frm.PnlInsurance.Height = PatBarH
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = LblLeft
            Frm.LblInsurance.Top = (PatBarH - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            Frm.TxtInsurance.Height = TxtHigh
            Frm.TxtInsurance.Width = TxtWidth
            Frm.TxtInsurance.Left = TxtLeft
            Frm.TxtInsurance.Top = (PatBarH - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black

            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value

            ' General physician
            PatientbarH += PatBarH + LblHigh

            Frm.PnlGP.Left = pnlLeft
            Frm.PnlGP.Top = PatientbarH
            Frm.PnlGP.Width = PatientPnlW
            Frm.PnlGP.Height = PatBarH
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = LblLeft
            Frm.LblGP.Top = (PatBarH - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            Frm.TxtGP.Height = TxtHigh
            Frm.TxtGP.Width = TxtWidth
            Frm.TxtGP.Left = TxtLeft
            Frm.TxtGP.Top = (PatBarH - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black

            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value

            ' Comment
            PatientbarH += PatBarH + LblHigh

            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' The comment caption takes the row after GP, indented like the panel title and
            ' lowered by 2% of the panel height. The comment box itself starts one row step
            ' further down.
            Frm.LblComment.Left = pnlLeft + Frm.LblPatient.Left
            Frm.LblComment.Top = PatientbarH + 0.02 * Frm.PnlPatient.Height

            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value
            PatientbarH += PatBarH + LblHigh
            ' The comment box is three rows tall including the two gaps between them, so it ends
            ' where a third row would. With a panel height of 450 that is 3 * 45 + 2 * 4 = 143.
            Frm.TxtComment.Height = 3 * PatBarH + 2 * LblHigh
            Frm.TxtComment.Width = PatientPnlW
            Frm.TxtComment.Left = pnlLeft
            Frm.TxtComment.Top = PatientbarH
            Frm.TxtComment.Multiline = True


            ' The buttons go one double gap below the comment box. With a panel height of 450, GP
            ' is at 250, the caption row at 299, the box at 348, and the buttons at 348 + 143 + 8
            ' = 499.
            PatientbarH += Frm.TxtComment.Height + LblHigh * 2

            ' LblTest works as a measuring label: each button caption is put into it in turn and
            ' the larger resulting width is kept. Both buttons then get the same width, 2.5 times
            ' the wider caption.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            lMaxwidth = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(37)
            If lMaxwidth < Frm.LblTest.Width Then lMaxwidth = Frm.LblTest.Width

            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)
            Frm.BtnReset.Width = lMaxwidth * 2.5
            Frm.BtnAccept.Width = lMaxwidth * 2.5
            Frm.BtnReset.Height = PatBarH
            Frm.BtnAccept.Height = PatBarH
            Frm.BtnReset.Top = PatientbarH
            Frm.BtnAccept.Top = PatientbarH
            ' Accept is right-aligned with the comment box, and Reset starts two button widths
            ' further left, leaving one button width of space between them. With a 60-pixel
            ' caption the buttons are 150 wide and the gap is 150.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width


            ' The patient panel is resized to end just below the buttons, with a bottom margin
            ' equal to the title label's top. Continuing the example, 499 + 45 + 7 = 551. The
            ' display section below depends on this final height.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top
            ' ###########################################################################################################
            ' ################### Display ######################
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = Width * 0.6
            ' The display and character panels fill what is left of 90% of the form height below
            ' the patient panel. With a form height of 1000 and a patient height of 400, they are
            ' 500 tall, start at 30 + 400 + 30 = 460 and end at 960.
            Frm.PnlDisplay.Height = Height * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * Height
            Frm.PnlDisplay.Left = Width * 0.04
            Frm.PnlDisplay.Parent = Frm

            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = Width * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' Horizontally, the display panel spans 4% to 64% of the form width and the character
            ' panel 68% to 98%, leaving a 4% gap between them.
            Frm.PnlCharacter.Left = Width * 0.08 + Width * 0.6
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

            ' ##############################################################
            ' ####### blower ###########

            pnlLeft = 0.01 * Frm.PnlPatient.Width
            PatientbarH = Frm.PnlPatID.Top

            ' From here on Height no longer holds the form height but the height of one display
            ' row. The space below the first row's top is split into six slots of 95% row and 5%
            ' gap. For a display height of 500 and a top of 54, 446 / 6 = 74.3, which gives rows
            ' of 71 and gaps of 4.
            Height = 0.95 * (Frm.PnlDisplay.Height - PatientbarH) / 6
            LblHigh = 0.05 * (Frm.PnlDisplay.Height - PatientbarH) / 6
            Frm.PnlBlower.Left = pnlLeft
            Frm.PnlBlower.Top = PatientbarH
            Frm.PnlBlower.Width = PatientPnlW
            ' The blower panel spans three rows plus the two gaps between them: 3 * 71 + 2 * 4 =
            ' 221.
            Frm.PnlBlower.Height = Height * 3 + LblHigh * 2
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Icons are square at 40% of the row height and centred vertically. The caption starts
            ' at 10% of the row width, just right of the icon, which starts at 5%.
            Frm.PicBlower.Width = Height / 2.5
            Frm.PicBlower.Height = Height / 2.5
            Frm.PicBlower.Left = 0.05 * PatientPnlW
            Frm.PicBlower.Top = (Height - Frm.PicBlower.Height) / 2

            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * PatientPnlW
            Frm.LblBlower.Top = (Height - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)


            Dim myTextbox As New Label
            myTextbox.AutoSize = True
            myTextbox.Font = FontNormal
            myTextbox.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            ' myTextbox is a label with the normal font and the button's caption, used only to
            ' measure the text's height. If 70% of the row would be lower than that text, the
            ' button gets 71% of the row and a top of 7.5%; otherwise it gets 70% and is centred.
            If 0.7 * Height < myTextbox.Height Then
                Frm.BtnOnoff.Height = 0.71 * Height
                Frm.BtnOnoff.Top = 0.15 * Height / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * Height
                Frm.BtnOnoff.Top = (Height - Frm.BtnOnoff.Height) / 2
            End If

            Frm.BtnOnoff.Width = 0.3 * PatientPnlW
            ' The on/off button is 30% of the panel width and right-aligned with a 2% margin.
            Frm.BtnOnoff.Left = 0.98 * PatientPnlW - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            ' ####### pressure ##########
            PatientbarH += LblHigh + Height

            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * PatientPnlW
            ' The pressure caption and its unit sit near the bottom of the third row, 1.1 caption
            ' heights above 3 * Height.
            Frm.LblPressure.Top = Height * 3 - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)

            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * PatientPnlW
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            ' PressureBar (Pressure Back and Pressure Bar)

            PressureBarW = CInt(0.7 * PatientPnlW) / 39


            ' PressureBarW is 70% of the panel width rounded to whole pixels, then divided by 39
            ' and rounded again. Wide gaps are a 28th of three bar widths but at least 2 pixels,
            ' and narrow gaps are half a wide gap. With a panel width of 400, 280 / 39 = 7.18
            ' gives 7, and 21 / 28 = 0.75 rounds to 1 and is raised to 2, so narrow gaps are 1.
            Case1 = 3 * PressureBarW
            PressurePlus = Case1 / 28
            If PressurePlus < 2 Then
                PressurePlus = 2
            End If
            LineH = PressurePlus / 2
            StartLeft = 0

            ' The bar graph's child panels are built only on the form's first successful layout.
            ' Later calls keep the existing panels and their sizes, because IsInitialized is set
            ' only at the end of a run without errors.
            If Not Frm.IsInitialized Then

                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * Height
                Frm.PnlBack.Height = Height
                ' The width holds all 36 bars plus the wide and narrow gaps. With the numbers
                ' above that is 7 * 36 + 2 * 19 + 1 * 18 = 308.
                Frm.PnlBack.Width = PressureBarW * 36 + PressurePlus * 19 + LineH * 18
                Frm.PnlBack.Left = 0.1 * PatientPnlW

                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * Height
                Frm.PnlColor.Width = PressureBarW * 36 + PressurePlus * 19 + LineH * 18
                Frm.PnlColor.Left = 0
                ' PnlColor is a thin strip along the top of PnlBack, 10% of a row tall. Panels
                ' added to it are clipped to that strip, so the separators show only there.
                Frm.PnlColor.Parent = Frm.PnlBack


                ' Separators from an earlier build are removed from PnlColor's controls, from the
                ' last index down, before the array is replaced.
                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For i = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next
                    End If
                End If

                ' This loop creates 35 separators, one for each gap between two neighbouring bars.
                ' Even indices get the narrow width and odd indices the wide one, so the gaps
                ' alternate narrow, wide and group the bars in pairs.
                PnlPressureBack = New PnlArray(Frm)
                For i = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))
                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = Height

                    ' StartLeft sums the widths of the separators already placed, so separator i
                    ' starts where bar i ends. With bars of 7, wide gaps of 2 and narrow gaps of
                    ' 1, separator 0 is at 2 + 7 + 0 + 0 = 9 (width 1) and separator 1 at 2 + 7 +
                    ' 7 + 1 = 17 (width 2).
                    PnlPressureBack(i).Left = PressurePlus + PressureBarW + i * PressureBarW + StartLeft
                    If i Mod 2 = 0 Then
                        PnlPressureBack(i).Width = LineH
                        StartLeft = StartLeft + LineH
                    Else
                        PnlPressureBack(i).Width = PressurePlus
                        StartLeft = StartLeft + PressurePlus
                    End If
                    PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next

                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For i = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)
                ' Bars use the same kind of running sum, but StartLeft grows before each bar is
                ' placed. Bar 0 therefore gets a wide gap as its left margin and sits at 2, bar 1
                ' at 7 + 3 = 10 and bar 2 at 14 + 5 = 19. Each bar begins exactly where the
                ' matching separator ends (9 + 1 = 10 and 17 + 2 = 19).
                StartLeft = 0
                For i = 0 To 35
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))
                    ' Bars fill 15% to 95% of the row height inside PnlBack, below the separator
                    ' strip that covers the top 10%.
                    PnlPressureBar(i).Top = 0.15 * Height
                    PnlPressureBar(i).Height = 0.8 * Height
                    PnlPressureBar(i).Width = PressureBarW
                    If i Mod 2 = 0 Then
                        StartLeft = StartLeft + PressurePlus
                    Else
                        StartLeft = StartLeft + LineH
                    End If
                    PnlPressureBar(i).Left = i * PressureBarW + StartLeft
                    PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next

                ' The scale labels read 0, 9 and 18 at the left end, the middle and the right end
                ' of PnlBack.
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"

                Frm.LblFirstPress.Top = 1.4 * Height - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = 1.4 * Height - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = 1.4 * Height - Frm.LblFirstPress.Height

                ' Each scale label is centred on its point by subtracting half its width. PnlBack
                ' starts at 10% of the panel width, so the points lie at that offset plus 0, half
                ' and all of PnlBack's width.
                Frm.LblFirstPress.Left = 0.1 * PatientPnlW - Frm.LblFirstPress.Width * 0.5
                Frm.LblMiddlePress.Left = 0.1 * PatientPnlW + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5
                Frm.LblEndPress.Left = 0.1 * PatientPnlW + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5

            End If




            ' ####### therapy ###########
            PatientbarH = Frm.PnlPatID.Top

            Frm.PnlTherapy.Left = 2 * pnlLeft + Frm.PnlBlower.Width
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            ' The right column of the display takes the display width left after the left column
            ' and three margins. With a display width of 600, a margin of 4 and a column width of
            ' 200, it starts at 208 and is 600 − 12 − 200 = 388 wide, ending 4 pixels from the
            ' edge.
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - 3 * pnlLeft - PatientPnlW
            Frm.PnlTherapy.Height = Height
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicTherapy.Width = Height / 2.5
            Frm.PicTherapy.Height = Height / 2.5
            Frm.PicTherapy.Left = 0.05 * PatientPnlW
            Frm.PicTherapy.Top = (Height - Frm.PicTherapy.Height) / 2

            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * PatientPnlW
            Frm.LblTherapy.Top = (Height - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)

            Frm.PnlTherapy.Visible = True

            ' ####### softstart ###########
            PatientbarH += LblHigh + Height
            ' Softstart, leakage and automatic fill the next three slots of the right column, each
            ' one row step below the previous one (71 + 4 in the example).
            Frm.PnlSoftstart.Left = 2 * pnlLeft + Frm.PnlBlower.Width
            Frm.PnlSoftstart.Top = PatientbarH
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - 3 * pnlLeft - PatientPnlW
            Frm.PnlSoftstart.Height = Height
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicSoftstart.Width = Height / 2.5
            Frm.PicSoftstart.Height = Height / 2.5
            Frm.PicSoftstart.Left = 0.05 * PatientPnlW
            Frm.PicSoftstart.Top = (Height - Frm.PicSoftstart.Height) / 2

            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = 0.1 * PatientPnlW
            Frm.LblSoftstart.Top = (Height - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)

            Frm.PnlSoftstart.Visible = True
            Frm.PnlMasktest.Visible = False

            ' ####### leakage ###########
            PatientbarH += LblHigh + Height
            Frm.PnlLeakage.Left = 2 * pnlLeft + Frm.PnlBlower.Width
            Frm.PnlLeakage.Top = PatientbarH
            Frm.PnlLeakage.Width = Frm.PnlDisplay.Width - 3 * pnlLeft - PatientPnlW
            Frm.PnlLeakage.Height = Height
            Frm.PnlLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicLeakage.Width = Height / 2.5
            Frm.PicLeakage.Height = Height / 2.5
            Frm.PicLeakage.Left = 0.05 * PatientPnlW
            Frm.PicLeakage.Top = (Height - Frm.PicLeakage.Height) / 2

            Frm.LblLeakage.AutoSize = True
            Frm.LblLeakage.Left = 0.1 * PatientPnlW
            Frm.LblLeakage.Top = (Height - Frm.LblLeakage.Height) / 2
            Frm.LblLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLeakage.Text = PRFrmMain.DataLng(25)

            Frm.PnlLeakage.Visible = True

            ' ####### automatic ###########
            PatientbarH += LblHigh + Height
            Frm.PnlAutomatic.Left = 2 * pnlLeft + Frm.PnlBlower.Width
            Frm.PnlAutomatic.Top = PatientbarH
            Frm.PnlAutomatic.Width = Frm.PnlDisplay.Width - 3 * pnlLeft - PatientPnlW
            Frm.PnlAutomatic.Height = Height
            Frm.PnlAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicAutomatic.Width = Height / 2.5
            Frm.PicAutomatic.Height = Height / 2.5
            Frm.PicAutomatic.Left = 0.05 * PatientPnlW
            Frm.PicAutomatic.Top = (Height - Frm.PicAutomatic.Height) / 2

            Frm.LblAutomatic.AutoSize = True
            Frm.LblAutomatic.Left = 0.1 * PatientPnlW
            Frm.LblAutomatic.Top = (Height - Frm.LblAutomatic.Height) / 2
            Frm.LblAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblAutomatic.Text = PRFrmMain.PatLng(39)

            Frm.PnlAutomatic.Visible = True

            ' ####### display value ###########
            PatientbarH = Frm.PnlPatID.Top + LblHigh + Frm.PnlBlower.Height
            ' The value panel sits in the left column directly below the three-row blower panel,
            ' at 54 + 4 + 221 = 279 in the example. PnlDisplay1 is hidden and PnlDisplay2 shown,
            ' so only the second value panel is used in this layout.
            Frm.PnlDisplay1.Visible = False
            Frm.PnlDisplay2.Left = pnlLeft
            Frm.PnlDisplay2.Top = PatientbarH
            Frm.PnlDisplay2.Width = PatientPnlW
            Frm.PnlDisplay2.Height = Height
            Frm.PnlDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblDisplay2.AutoSize = True
            Frm.LblDisplay2.Left = 0.1 * PatientPnlW
            Frm.LblDisplay2.Top = (Height - Frm.LblDisplay2.Height) / 2
            Frm.LblDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.Text = PRFrmMain.PatLng(40)

            Frm.LblDisplayValue2.AutoSize = True
            Frm.LblDisplayValue2.Left = 0.4 * PatientPnlW
            Frm.LblDisplayValue2.Top = (Height - Frm.LblDisplayValue2.Height) / 2
            Frm.LblDisplayValue2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplayValue2.Text = 0

            Frm.PnlDisplay2.Visible = True

            ' ##############################################################
            ' ####### therapy parameter ###########
            Frm.PnlDisplay3.Visible = False

            pnlLeft = 0.01 * Frm.PnlPatient.Width
            PatientbarH = Frm.PnlPatID.Top

            ' ####### mode ###########
            Frm.PnlMode.Left = pnlLeft
            Frm.PnlMode.Top = PatientbarH
            ' Parameter rows are 65% of the column width and restart at the first row's top. Their
            ' captions start at 2% and their values at 45% of the column width.
            Frm.PnlMode.Width = PatientPnlW * 0.65
            Frm.PnlMode.Height = Height
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * PatientPnlW
            Frm.LblMode.Top = (Height - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * PatientPnlW
            Frm.LblModeValue.Top = (Height - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblModeValue.Text = getModeLabel()

            ' ####### MaxPressure ###########
            Frm.PnlMaxPressure.Visible = False

            ' ####### StartPressure ###########
            PatientbarH += LblHigh + Height
            Frm.PnlStartPressure.Left = pnlLeft
            Frm.PnlStartPressure.Top = PatientbarH
            Frm.PnlStartPressure.Width = PatientPnlW * 0.65
            Frm.PnlStartPressure.Height = Height
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
            Frm.LblStartPressure.Left = 0.02 * PatientPnlW
            Frm.LblStartPressure.Top = (Height - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * PatientPnlW
            Frm.LblStartPressureValue.Top = (Height - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Device pressures are stored scaled, so the value is divided by its Convert factor
            ' and followed by its unit text; Value 120 with Convert 10 and the unit hPa reads "12
            ' hPa". The & concatenation formats the quotient with the current culture, so
            ' fractional results use the local decimal separator.
            Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).Convert & " " & DevicePara(ParaNames.PressureInsp).Unit

            ' ####### MinPressure ###########
            PatientbarH += LblHigh + Height
            Frm.PnlMinPressure.Left = pnlLeft
            Frm.PnlMinPressure.Top = PatientbarH
            Frm.PnlMinPressure.Width = PatientPnlW * 0.65
            Frm.PnlMinPressure.Height = Height
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
            Frm.LblMinPressure.Left = 0.02 * PatientPnlW
            Frm.LblMinPressure.Top = (Height - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * PatientPnlW
            Frm.LblMinPressureValue.Top = (Height - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' PressureExsp is shown in the same Value / Convert and unit format as the row above.
            Frm.LblMinPressureValue.Text = DevicePara(ParaNames.PressureExsp).Value / DevicePara(ParaNames.PressureExsp).Convert & " " & DevicePara(ParaNames.PressureExsp).Unit

            ' ####### Serial No ###########
            PatientbarH += LblHigh + Height
            Frm.PnlSN.Left = pnlLeft
            Frm.PnlSN.Top = PatientbarH
            Frm.PnlSN.Width = PatientPnlW * 0.65
            Frm.PnlSN.Height = Height
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * PatientPnlW
            Frm.LblSN.Top = (Height - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * PatientPnlW
            Frm.LblSNValue.Top = (Height - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The serial number is converted to text and cut to at most 16 characters; shorter
            ' values are shown in full.
            Frm.LblSNValue.Text = Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16)

            ' ####### Software Version ###########
            PatientbarH += LblHigh + Height
            Frm.PnlSVersion.Left = pnlLeft
            Frm.PnlSVersion.Top = PatientbarH
            Frm.PnlSVersion.Width = PatientPnlW * 0.65
            Frm.PnlSVersion.Height = Height
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * PatientPnlW
            Frm.LblSVersion.Top = (Height - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * PatientPnlW
            Frm.LblSVersionValue.Top = (Height - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The fractional part of the version number is shown as three digits, so 2.015 gives
            ' "2" & "." & "015" and 2.5 gives "2.500". Format rounds 1000 * fraction, so a
            ' floating-point result such as 14.9999 still prints as 015.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True

            ' This is set only after every step above has run without an exception, so a failed
            ' layout rebuilds the bar graph on the next call.
            Frm.IsInitialized = True
        Catch ex As Exception
            ' The error is shown only when Debugvar is set; otherwise the exception is swallowed
            ' and the form stays partly laid out.
            If Debugvar Then
                ErrorMessage("DesignView(FrmPatient), " & ex.ToString(), "AutoTREND")
            End If
        Finally
            ' The pen is disposed whether or not the layout failed.
            myPen.Dispose()
        End Try
    End Function

End Class
