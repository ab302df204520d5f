' Lays out and fills a patient form: one DesignView method sizes every panel, label, text box and
' radio button as a fraction of the form's current size. It also copies stored patient and device
' values into those controls. Data flows one way, from PatientPara and DevicePara and the language
' tables on PRFrmMain into control text; device values are divided by their Convert factor before
' display. Layout runs top to bottom on a running BoxTop, first in two columns of the patient
' panel, then in the display and character panels below it. The form's IsInitialized flag gates a
' one-time build of the pressure bar graph and is set True at the end, so later calls only
' reposition and refresh.
Imports System.Math

Partial Public Class AutoCPAP
    Inherits Device

    '*** Designs der Kontrolle erzeugen *************************************************************
    Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)

        '--- Vorbereiten ---------------------------------------------------------------------------
        Dim BoxWidth As Long
        ' All geometry is held in Long, so each fractional product is rounded to a whole pixel
        ' when stored. VB rounds exact halves to the even neighbour, so 42.5 becomes 42 and 43.5
        ' becomes 44.
        Dim BoxHeight As Long
        Dim BoxLeft As Long
        Dim BoxTop As Long
        ' Counter is reused: first it holds the wider of two measured button captions, then it
        ' serves as the loop index while the pressure bars are built.
        Dim Counter As Integer
        Dim Border As Long
        Dim GraphWidth As Long
        Dim GraphHeight As Long
        ' The pen is released in the Finally block, so it is disposed whether the layout completes
        ' or throws.
        Dim HandlePen As New Pen(Color.DarkGoldenrod)
        Dim sf As New StringFormat()
        Dim aLabel As Label
        Dim MaxWidth As Integer
        ' RunningSpace accumulates the gap widths already placed while walking along the bar row,
        ' so each new panel's Left includes every gap before it.
        Dim RunningSpace As Long
        ' PnlWidth is the width of one pressure bar; the 36 bars plus their gaps make up the whole
        ' graph width.
        Dim PnlWidth As Long
        ' BorderSpace is the wider gap before each even-indexed bar, and FillSpace is the narrower
        ' gap before each odd-indexed one, so the bars appear in pairs.
        Dim BorderSpace As Long
        Dim FillSpace As Long

        ' Any exception stops the remaining layout at that point; controls already positioned keep
        ' their new values, and the error is only shown when Debugvar is set.
        Try
            'Initializing-----------------------------------------------------------------------
            sf.FormatFlags = StringFormatFlags.DisplayFormatControl
            ' The previous brush is disposed before a new one replaces it, so repeated calls do
            ' not leak a GDI brush.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' Every size below derives from the form's outer width and height, so calling this
            ' again after a resize rescales the whole layout.
            GraphWidth = Frm.Width
            GraphHeight = Frm.Height

            Fonts = FontNormal

            'Patient Panel
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' With a 1000 by 800 form, the panel is 940 wide and 360 high, at top 24 and left 40.
            ' This height is provisional: it is recomputed once the buttons at the bottom are
            ' placed.
            Frm.PnlPatient.Width = GraphWidth * 0.94
            Frm.PnlPatient.Height = GraphHeight * 0.45
            Frm.PnlPatient.Top = GraphHeight * 0.03
            Frm.PnlPatient.Left = GraphWidth * 0.04
            Frm.PnlPatient.Parent = Frm
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height
            BoxHeight = 0.1 * Frm.PnlPatient.Height
            ' Two columns share the panel. The left column starts at 1% and this width is 45.87%
            ' of the panel, while the right column starts at 53.13%, so the right column ends at
            ' exactly 99% and mirrors the 1% left margin. With a 940 panel width: BoxWidth 431,
            ' BoxLeft 9, BoxHeight 36, BoxTop 43, Border 4.
            BoxWidth = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            BoxLeft = 0.01 * Frm.PnlPatient.Width
            BoxTop = 0.12 * Frm.PnlPatient.Height
            Border = 0.01 * Frm.PnlPatient.Height

            'PatID
            Frm.PnlPatID.Left = BoxLeft
            Frm.PnlPatID.Top = BoxTop
            Frm.PnlPatID.Width = BoxWidth
            Frm.PnlPatID.Height = BoxHeight
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * BoxWidth
            ' AutoSize has already given the label its font height, so this centres it vertically
            ' in the row box.
            Frm.LblPatID.Top = (BoxHeight - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)
            ' Each entry box is 90% of the row height and 60% of the row width starting at 37%, so
            ' it ends at 97% and leaves a 3% right margin.
            Frm.TxtPatID.Height = BoxHeight * 0.9
            Frm.TxtPatID.Width = BoxWidth * 0.6
            Frm.TxtPatID.Left = 0.37 * BoxWidth
            Frm.TxtPatID.Top = (BoxHeight - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            Frm.TxtPatID.Text = CStr(PatientPara(PatientNames.ID).Value)

            'LName
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlLName.Left = BoxLeft
            Frm.PnlLName.Top = BoxTop
            Frm.PnlLName.Width = BoxWidth
            Frm.PnlLName.Height = BoxHeight
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * BoxWidth
            Frm.LblLName.Top = (BoxHeight - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)
            Frm.TxtLName.Height = BoxHeight * 0.9
            Frm.TxtLName.Width = BoxWidth * 0.6
            Frm.TxtLName.Left = 0.37 * BoxWidth
            Frm.TxtLName.Top = (BoxHeight - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = CStr(PatientPara(PatientNames.LastName).Value)

            'FName
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlFName.Left = BoxLeft
            Frm.PnlFName.Top = BoxTop
            Frm.PnlFName.Width = BoxWidth
            Frm.PnlFName.Height = BoxHeight
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * BoxWidth
            Frm.LblFName.Top = (BoxHeight - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)
            Frm.TxtFName.Height = BoxHeight * 0.9
            Frm.TxtFName.Width = BoxWidth * 0.6
            Frm.TxtFName.Left = 0.37 * BoxWidth
            Frm.TxtFName.Top = (BoxHeight - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = CStr(PatientPara(PatientNames.FirstName).Value)

            'Sex
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlSex.Left = BoxLeft
            Frm.PnlSex.Top = BoxTop
            Frm.PnlSex.Width = BoxWidth
            Frm.PnlSex.Height = BoxHeight
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * BoxWidth
            Frm.LblSex.Top = (BoxHeight - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)
            Frm.RBtnMale.Height = BoxHeight * 0.9
            Frm.RBtnFemale.Height = BoxHeight * 0.9
            ' The two sex options each take 30% of the row: male spans 37% to 67% and female spans
            ' 67% to 97%, the same span as a single text box.
            Frm.RBtnMale.Width = BoxWidth * 0.6 / 2
            Frm.RBtnFemale.Width = BoxWidth * 0.6 / 2
            Frm.RBtnMale.Left = 0.37 * BoxWidth
            Frm.RBtnMale.Top = (BoxHeight - Frm.RBtnMale.Height) / 2
            Frm.RBtnFemale.Left = 0.67 * BoxWidth
            Frm.RBtnFemale.Top = (BoxHeight - Frm.RBtnFemale.Height) / 2
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' A stored 1 selects male and 2 selects female; any other value clears both options,
            ' so nothing is preselected.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            'BirthDay
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlBirthday.Left = BoxLeft
            Frm.PnlBirthday.Top = BoxTop
            Frm.PnlBirthday.Width = BoxWidth
            Frm.PnlBirthday.Height = BoxHeight
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * BoxWidth
            Frm.LblBirthday.Top = (BoxHeight - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)
            Frm.TxtBirthday.Height = BoxHeight * 0.9
            ' PnlBirthday.Width was just set to BoxWidth, so this matches the 60% width used by
            ' the other rows.
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * BoxWidth
            Frm.TxtBirthday.Top = (BoxHeight - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black
            ' The flag is inverted around the text assignment and restored right after, so its
            ' value is unchanged overall. Any code that reads it while the text changes sees the
            ' opposite state.
            Frm.IsInitialized = Not Frm.IsInitialized   'Change the display format if neccessary
            ' A stored 0 means no birthday and leaves the box empty.
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
                ' The date is packed as year times 65536, plus month times 256, plus day. For
                ' example, 129107217 gives 129107217 \ 65536 = 1970, then (… \ 256) And 255 = 5
                ' and … And 255 = 17, so the date is 17 May 1970. It is shown in the current
                ' culture's short date format.
                Frm.TxtBirthday.Text = DateSerial(CInt(PatientPara(PatientNames.Birthday).Value \ 65536), CInt((PatientPara(PatientNames.Birthday).Value \ 256) And 255), CInt(PatientPara(PatientNames.Birthday).Value And 255)).ToShortDateString
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.IsInitialized = Not Frm.IsInitialized   'Change the display format back

            'Street
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlStreet.Left = BoxLeft
            Frm.PnlStreet.Top = BoxTop
            Frm.PnlStreet.Width = BoxWidth
            Frm.PnlStreet.Height = BoxHeight
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * BoxWidth
            Frm.LblStreet.Top = (BoxHeight - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)
            Frm.TxtStreet.Height = BoxHeight * 0.9
            Frm.TxtStreet.Width = BoxWidth * 0.6
            Frm.TxtStreet.Left = 0.37 * BoxWidth
            Frm.TxtStreet.Top = (BoxHeight - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = CStr(PatientPara(PatientNames.Street).Value)

            'City
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlCity.Left = BoxLeft
            Frm.PnlCity.Top = BoxTop
            Frm.PnlCity.Width = BoxWidth
            Frm.PnlCity.Height = BoxHeight
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * BoxWidth
            Frm.LblCity.Top = (BoxHeight - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)
            Frm.TxtCity.Height = BoxHeight * 0.9
            Frm.TxtCity.Width = BoxWidth * 0.6
            ' PnlCity.Width equals BoxWidth at this point, so the box lines up with the other rows
            ' at 37%.
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (BoxHeight - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = CStr(PatientPara(PatientNames.City).Value)

            'Zipcode
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlZipCode.Left = BoxLeft
            Frm.PnlZipCode.Top = BoxTop
            Frm.PnlZipCode.Width = BoxWidth
            Frm.PnlZipCode.Height = BoxHeight
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * BoxWidth
            Frm.LblZipCode.Top = (BoxHeight - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)
            Frm.TxtZipCode.Height = BoxHeight * 0.9
            Frm.TxtZipCode.Width = BoxWidth * 0.6
            Frm.TxtZipCode.Left = 0.37 * BoxWidth
            Frm.TxtZipCode.Top = (BoxHeight - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = CStr(PatientPara(PatientNames.Zip).Value)

            'Phone
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlPhone.Left = BoxLeft
            Frm.PnlPhone.Top = BoxTop
            Frm.PnlPhone.Width = BoxWidth
            Frm.PnlPhone.Height = BoxHeight
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * BoxWidth
            Frm.LblPhone.Top = (BoxHeight - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)
            Frm.TxtPhone.Height = BoxHeight * 0.9
            Frm.TxtPhone.Width = BoxWidth * 0.6
            Frm.TxtPhone.Left = 0.37 * BoxWidth
            Frm.TxtPhone.Top = (BoxHeight - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = CStr(PatientPara(PatientNames.Phone).Value)

            'Weight
            BoxTop = Frm.PnlPatID.Top            'Position measured from the Top
            ' As computed above, 53.13% plus the 45.87% box width ends the right column at 99% of
            ' the panel.
            BoxLeft = 0.5312765957446809 * Frm.PnlPatient.Width
            Frm.PnlWeight.Left = BoxLeft
            Frm.PnlWeight.Top = BoxTop
            Frm.PnlWeight.Width = BoxWidth
            Frm.PnlWeight.Height = BoxHeight
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * BoxWidth
            Frm.LblWeight.Top = (BoxHeight - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)
            Frm.TxtWeight.Height = BoxHeight * 0.9
            ' The value box is narrow, from 37% to 57%. The unit label sits at 58%, and the two
            ' unit options span 68% to 83% and 83% to 98%.
            Frm.TxtWeight.Width = BoxWidth * 0.2
            Frm.TxtWeight.Left = 0.37 * BoxWidth
            Frm.TxtWeight.Top = (BoxHeight - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black
            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * BoxWidth
            Frm.LblWeightUnit.Top = (BoxHeight - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnKg.Height = BoxHeight * 0.9
            Frm.RBtnLb.Height = BoxHeight * 0.9
            Frm.RBtnKg.Width = BoxWidth * 0.15
            Frm.RBtnLb.Width = BoxWidth * 0.15
            Frm.RBtnKg.Left = 0.68 * BoxWidth
            Frm.RBtnKg.Top = (BoxHeight - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * BoxWidth
            Frm.RBtnLb.Top = (BoxHeight - Frm.RBtnLb.Height) / 2
            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Height
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlHeight.Left = BoxLeft
            Frm.PnlHeight.Top = BoxTop
            Frm.PnlHeight.Width = BoxWidth
            Frm.PnlHeight.Height = BoxHeight
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * BoxWidth
            Frm.LblHeight.Top = (BoxHeight - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)
            Frm.TxtHeight.Height = BoxHeight * 0.9
            Frm.TxtHeight.Width = BoxWidth * 0.2
            Frm.TxtHeight.Left = 0.37 * BoxWidth
            Frm.TxtHeight.Top = (BoxHeight - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black
            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * BoxWidth
            Frm.LblHeightUnit.Top = (BoxHeight - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnCm.Height = BoxHeight * 0.9
            Frm.RBtnIn.Height = BoxHeight * 0.9
            Frm.RBtnCm.Width = BoxWidth * 0.15
            Frm.RBtnIn.Width = BoxWidth * 0.15
            Frm.RBtnCm.Left = 0.68 * BoxWidth
            Frm.RBtnCm.Top = (BoxHeight - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * BoxWidth
            Frm.RBtnIn.Top = (BoxHeight - Frm.RBtnIn.Height) / 2
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' A UnitWeight of 0 means kilograms; any other value is treated as pounds. UnitHeight
            ' below follows the same rule for centimetres and inches.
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

            ' A stored 0 leaves the box empty. Otherwise the raw value is divided by its Convert
            ' factor. For example, Value 800 with Convert 10 shows "80.0" in kg, or 2.204623 × 80
            ' = 176.37, shown as "176.4" in lb.
            If PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If

            If PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    ' The inch view multiplies the stored value by 0.393701 and rounds to a whole
                    ' number with banker's rounding, so 180 gives 70.87 and shows 71. The
                    ' centimetre view shows the stored value as it is, without its Convert factor.
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = CStr(PatientPara(PatientNames.Height).Value)
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If

            'BMI
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlBMI.Left = BoxLeft
            Frm.PnlBMI.Top = BoxTop
            ' The BMI box takes 40% of the row and the blood-pressure box starts at 42% with 58%
            ' width, so together they end at the row's right edge with a 2% gap between them.
            Frm.PnlBMI.Width = BoxWidth * 0.4
            Frm.PnlBMI.Height = BoxHeight
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * BoxWidth
            Frm.LblBMI.Top = (BoxHeight - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)
            Frm.LblBMIValue.AutoSize = True
            ' The value label starts right after the BMI caption's own width plus 4% of the row,
            ' so long captions push it to the right.
            Frm.LblBMIValue.Left = 0.04 * BoxWidth + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (BoxHeight - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Blood pressure
            Frm.PnlBP.Left = BoxLeft + 0.42 * BoxWidth
            Frm.PnlBP.Top = BoxTop
            Frm.PnlBP.Width = BoxWidth * 0.58
            Frm.PnlBP.Height = BoxHeight
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * BoxWidth
            Frm.LblBP.Top = (BoxHeight - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)
            Frm.TxtMin.Height = BoxHeight * 0.9
            ' Within the blood-pressure box, the systolic box spans 60% to 75%, the slash sits at
            ' 75%, and the diastolic box spans 80% to 95%. The pair reads as systolic/diastolic
            ' even though TxtMin is set up first.
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (BoxHeight - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black
            ' As with the other numeric fields, 0 means no reading and leaves the box empty.
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = CStr(PatientPara(PatientNames.BPdias).Value)
            Else
                Frm.TxtMin.Text = ""
            End If
            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (BoxHeight - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.TxtMax.Height = BoxHeight * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (BoxHeight - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = CStr(PatientPara(PatientNames.BPsys).Value)
            Else
                Frm.TxtMax.Text = ""
            End If

            'BMI
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim Weight As Single
                    Dim Height As Single
                    Weight = CSng(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert)
                    Height = CSng(PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert)
                    Frm.LblBMIValue.Text = Format(Weight / Math.Pow(Height, 2), "0.0")
                End If
            End If

            'Insurance
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlInsurance.Left = BoxLeft
            Frm.PnlInsurance.Top = BoxTop
            Frm.PnlInsurance.Width = BoxWidth
            Frm.PnlInsurance.Height = BoxHeight
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * BoxWidth
            Frm.LblInsurance.Top = (BoxHeight - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)
            Frm.TxtInsurance.Height = BoxHeight * 0.9
            Frm.TxtInsurance.Width = BoxWidth * 0.6
            Frm.TxtInsurance.Left = 0.37 * BoxWidth
            Frm.TxtInsurance.Top = (BoxHeight - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = CStr(PatientPara(PatientNames.Insurance).Value)

            'GP
            BoxTop = BoxTop + BoxHeight + Border
            Frm.PnlGP.Left = BoxLeft
            Frm.PnlGP.Top = BoxTop
            Frm.PnlGP.Width = BoxWidth
            Frm.PnlGP.Height = BoxHeight
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * BoxWidth
            Frm.LblGP.Top = (BoxHeight - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)
            Frm.TxtGP.Height = BoxHeight * 0.9
            Frm.TxtGP.Width = BoxWidth * 0.6
            Frm.TxtGP.Left = 0.37 * BoxWidth
            Frm.TxtGP.Top = (BoxHeight - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = CStr(PatientPara(PatientNames.Physician).Value)

            'Comment
            BoxTop = BoxTop + BoxHeight + Border
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' The caption is indented by the same offset as the panel title, measured from the
            ' right column's left edge.
            Frm.LblComment.Left = BoxLeft + Frm.LblPatient.Left
            Frm.LblComment.Top = BoxTop + (0.02 * Frm.PnlPatient.Height)
            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = CStr(PatientPara(PatientNames.Comment).Value)

            BoxTop = BoxTop + BoxHeight + Border
            ' Three row heights plus two Borders make the comment box exactly as tall as three
            ' stacked rows.
            Frm.TxtComment.Height = 3 * BoxHeight + (2 * Border)
            Frm.TxtComment.Width = BoxWidth
            Frm.TxtComment.Left = BoxLeft
            Frm.TxtComment.Top = BoxTop
            Frm.TxtComment.Multiline = True
            ' BoxTop now points two Borders below the comment box, where the buttons go.
            BoxTop = BoxTop + Frm.TxtComment.Height + (Border * 2)

            ' The hidden test label is given each caption in turn so that its width measures that
            ' text; Counter keeps the wider of the two widths.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            Counter = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(37)
            If Counter < Frm.LblTest.Width Then Counter = Frm.LblTest.Width
            'The Left/Right-Button
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)
            ' Both buttons get 2.5 times the wider caption width, so both captions fit and the
            ' buttons match in size.
            Frm.BtnReset.Width = Counter * 2.5
            Frm.BtnAccept.Width = Counter * 2.5
            Frm.BtnReset.Height = BoxHeight
            Frm.BtnAccept.Height = BoxHeight
            Frm.BtnReset.Top = BoxTop
            Frm.BtnAccept.Top = BoxTop
            ' Accept is right-aligned with the comment box. Reset sits two button widths further
            ' left, which leaves a gap one button wide between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width
            ' The panel height is reset to fit the buttons, plus a bottom margin equal to the
            ' title's top offset, replacing the provisional 45%.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            'Display
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = GraphWidth * 0.6
            ' The display panel fills the rest of 90% of the form height. With a 3% gap above it,
            ' it sits below the patient panel, and its height changes whenever the patient panel's
            ' height changes.
            Frm.PnlDisplay.Height = GraphHeight * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * GraphHeight
            Frm.PnlDisplay.Left = GraphWidth * 0.04
            Frm.PnlDisplay.Parent = Frm
            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = GraphWidth * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The character panel starts at 68% of the form width and is 30% wide, so it ends at
            ' 98%, next to the 60%-wide display panel.
            Frm.PnlCharacter.Left = GraphWidth * 0.08 + GraphWidth * 0.6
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

            'Blower
            BoxLeft = 0.01 * Frm.PnlPatient.Width
            BoxTop = Frm.PnlPatID.Top
            ' The rows are resized so that six rows plus six Borders fill the display panel below
            ' the first row's top. For example, with a height of 400 and a top of 43, 357 / 6 =
            ' 59.5, giving BoxHeight 57 and Border 3. BoxWidth keeps its patient-panel value.
            BoxHeight = 0.95 * (Frm.PnlDisplay.Height - BoxTop) / 6
            Border = 0.05 * (Frm.PnlDisplay.Height - BoxTop) / 6
            Frm.PnlBlower.Left = BoxLeft
            Frm.PnlBlower.Top = BoxTop
            Frm.PnlBlower.Width = BoxWidth
            ' The blower box is three rows tall; the row-height offsets inside it place the
            ' pressure graph in its lower part.
            Frm.PnlBlower.Height = 3 * BoxHeight + 2 * Border
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The icon is a square 40% of a row high, centred vertically in the first row.
            Frm.PicBlower.Width = BoxHeight / 2.5
            Frm.PicBlower.Height = BoxHeight / 2.5
            Frm.PicBlower.Left = 0.05 * BoxWidth
            Frm.PicBlower.Top = (BoxHeight - Frm.PicBlower.Height) / 2
            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * BoxWidth
            Frm.LblBlower.Top = (BoxHeight - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)
            ' A temporary label in the normal font holds the on/off caption so that its height can
            ' be compared with 70% of a row. When the row is too short, the button is 71% high
            ' with its top at 7.5% of the row. Otherwise it is 70% high and centred, with its top
            ' at 15%.
            aLabel = New Label
            aLabel.Font = FontNormal
            aLabel.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            If 0.7 * BoxHeight < aLabel.Height Then
                Frm.BtnOnoff.Height = 0.71 * BoxHeight
                Frm.BtnOnoff.Top = 0.15 * BoxHeight / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * BoxHeight
                Frm.BtnOnoff.Top = (BoxHeight - Frm.BtnOnoff.Height) / 2
            End If
            Frm.BtnOnoff.Width = 0.3 * BoxWidth
            ' The button is right-aligned at 98% of the box width and takes 30% of it.
            Frm.BtnOnoff.Left = 0.98 * BoxWidth - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            'Pressure
            BoxTop = BoxTop + Border + BoxHeight
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * BoxWidth
            ' The caption's bottom sits one tenth of its own height above the end of the third row
            ' height, measured inside the blower box.
            Frm.LblPressure.Top = BoxHeight * 3 - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)
            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * BoxWidth
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"
            ' The bar width is 70% of the box width split into 39 parts, rounded to whole pixels.
            ' For example, with BoxWidth 431: 302 / 39 = 7.74, so PnlWidth 8, MaxWidth 24.
            ' BorderSpace is 24 / 28 = 0.86, which rounds to 1 and is raised to the minimum of 2,
            ' and FillSpace is 1.
            PnlWidth = CInt(CInt(BoxWidth * 0.7) / (40 - 1))
            MaxWidth = 3 * PnlWidth
            BorderSpace = CLng(MaxWidth / 28)
            If BorderSpace < 2 Then BorderSpace = 2
            FillSpace = CLng(BorderSpace / 2)
            RunningSpace = 0
            ' The bar graph is built only while the form is not yet initialized. After the flag is
            ' set at the end, later calls leave the existing bars at their first-built sizes.
            If Not Frm.IsInitialized Then
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * BoxHeight
                Frm.PnlBack.Height = BoxHeight
                ' The graph width is 36 bars plus 18 wide gaps, 18 narrow gaps and one trailing
                ' wide gap. With the example values that is 288 + 38 + 18 = 344, and the last bar
                ' ends at 342.
                Frm.PnlBack.Width = PnlWidth * 36 + BorderSpace * 19 + FillSpace * 18
                Frm.PnlBack.Left = 0.1 * BoxWidth

                'Display activated Pressure Panels
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * BoxHeight
                ' The colour strip is one tenth of a row high across the top of the graph, in the
                ' panel colour.
                Frm.PnlColor.Width = PnlWidth * 36 + BorderSpace * 19 + FillSpace * 18
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack
                ' Panels from an earlier build are removed from the strip before a new array
                ' replaces them, so rebuilding does not stack duplicate panels.
                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For Counter = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(Counter))
                        Next
                    End If
                End If
                PnlPressureBack = New PnlArray(Frm)
                For Counter = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(Counter))
                    PnlPressureBack(Counter).Top = 0
                    PnlPressureBack(Counter).Height = BoxHeight
                    ' Each strip panel starts at the right edge of bar Counter and spans the gap
                    ' to the next bar, so the strip shows background colour over the gaps and
                    ' panel colour only above the bars. For example, panel 0 starts at 2 + 8 + 0 =
                    ' 10 with the narrow width 1, covering up to bar 1 at 11. Panel 1 starts at 2
                    ' + 8 + 8 + 1 = 19 with width 2, covering up to bar 2 at 21.
                    PnlPressureBack(Counter).Left = BorderSpace + PnlWidth + Counter * PnlWidth + RunningSpace
                    If Counter Mod 2 = 0 Then
                        PnlPressureBack(Counter).Width = FillSpace
                        RunningSpace += FillSpace
                    Else
                        PnlPressureBack(Counter).Width = BorderSpace
                        RunningSpace += BorderSpace
                    End If
                    PnlPressureBack(Counter).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next
                ' Earlier bars are removed the same way before the bar array is rebuilt.
                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For Counter = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(Counter))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)
                RunningSpace = 0
                For Counter = 0 To 35
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(Counter))
                    ' The bars span 15% to 95% of the graph height, leaving the top 15% for the
                    ' strip above them.
                    PnlPressureBar(Counter).Top = 0.15 * BoxHeight
                    PnlPressureBar(Counter).Height = 0.8 * BoxHeight
                    PnlPressureBar(Counter).Width = PnlWidth
                    If Counter Mod 2 = 0 Then
                        RunningSpace += BorderSpace
                    Else
                        RunningSpace += FillSpace
                    End If
                    ' The gap is added before the bar is placed, so bar 0 sits one wide gap in
                    ' from the left. Bar 1 then sits at 8 + 2 + 1 = 11 and bar 2 at 16 + 2 + 1 + 2
                    ' = 21 with the example values.
                    PnlPressureBar(Counter).Left = Counter * PnlWidth + RunningSpace
                    PnlPressureBar(Counter).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"
                Frm.LblFirstPress.Top = BoxHeight * 1.4 - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = BoxHeight * 1.4 - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = BoxHeight * 1.4 - Frm.LblFirstPress.Height
                ' The three scale labels are centred horizontally on the graph's left edge,
                ' midpoint and right edge, adding the graph's 10% left offset. All three use the
                ' first label's height for their top.
                Frm.LblFirstPress.Left = 0.1 * BoxWidth - Frm.LblFirstPress.Width * 0.5
                Frm.LblMiddlePress.Left = 0.1 * BoxWidth + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5
                Frm.LblEndPress.Left = 0.1 * BoxWidth + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5
            End If

            'Type of Therapy
            BoxTop = Frm.PnlPatID.Top            'Position measured from the Top
            ' The therapy, softstart and mask-test boxes sit right of the blower box with a
            ' BoxLeft gap. Their width ends one BoxLeft before the display panel's right edge,
            ' since left + width = PnlDisplay.Width − BoxLeft.
            Frm.PnlTherapy.Left = 2 * BoxLeft + Frm.PnlBlower.Width
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - (3 * BoxLeft) - BoxWidth
            Frm.PnlTherapy.Height = BoxHeight
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicTherapy.Width = BoxHeight / 2.5
            Frm.PicTherapy.Height = BoxHeight / 2.5
            Frm.PicTherapy.Left = 0.05 * BoxWidth
            Frm.PicTherapy.Top = (BoxHeight - Frm.PicTherapy.Height) / 2
            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * BoxWidth
            Frm.LblTherapy.Top = (BoxHeight - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True

            'Softstart
            BoxTop = BoxTop + Border + BoxHeight
            Frm.PnlSoftstart.Left = 2 * BoxLeft + Frm.PnlBlower.Width
            Frm.PnlSoftstart.Top = BoxTop
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - (3 * BoxLeft) - BoxWidth
            Frm.PnlSoftstart.Height = BoxHeight
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicSoftstart.Width = BoxHeight / 2.5
            Frm.PicSoftstart.Height = BoxHeight / 2.5
            Frm.PicSoftstart.Left = 0.05 * BoxWidth
            Frm.PicSoftstart.Top = (BoxHeight - Frm.PicSoftstart.Height) / 2
            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = 0.1 * BoxWidth
            Frm.LblSoftstart.Top = (BoxHeight - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True

            'Mask test
            BoxTop = BoxTop + Border + BoxHeight
            Frm.PnlMasktest.Left = 2 * BoxLeft + Frm.PnlBlower.Width
            Frm.PnlMasktest.Top = BoxTop
            Frm.PnlMasktest.Width = Frm.PnlDisplay.Width - (3 * BoxLeft) - BoxWidth
            Frm.PnlMasktest.Height = BoxHeight
            Frm.PnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicMasktest.Width = BoxHeight / 2.5
            Frm.PicMasktest.Height = BoxHeight / 2.5
            Frm.PicMasktest.Left = 0.05 * BoxWidth
            Frm.PicMasktest.Top = (BoxHeight - Frm.PicMasktest.Height) / 2
            Frm.LblMasktest.AutoSize = True
            Frm.LblMasktest.Left = 0.1 * BoxWidth
            Frm.LblMasktest.Top = (BoxHeight - Frm.LblMasktest.Height) / 2
            Frm.LblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMasktest.Text = PRFrmMain.PatLng(32)
            Frm.PnlMasktest.Visible = True

            'Mode-----------------------------------------------------------------------------------
            BoxLeft = 0.01 * Frm.PnlPatient.Width
            BoxTop = Frm.PnlPatID.Top            'Position measured from the Top
            Frm.PnlMode.Left = BoxLeft
            Frm.PnlMode.Top = BoxTop
            Frm.PnlMode.Width = BoxWidth * 0.65
            Frm.PnlMode.Height = BoxHeight
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * BoxWidth
            Frm.LblMode.Top = (BoxHeight - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)
            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * BoxWidth
            Frm.LblModeValue.Top = (BoxHeight - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Mode 0 hides both limit rows, mode 1 shows both, and mode 2 shows only the first,
            ' which it reuses for another setting. For any other mode value, the caption, value
            ' text and visibility keep whatever an earlier call set.
            If DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblModeValue.Text = "CPAP"
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
                Frm.LblModeValue.Text = "APAP"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = True
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(23)
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblModeValue.Text = "FLEX"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            End If

            'Start pressure-------------------------------------------------------------------------
            BoxTop = BoxTop + Border + BoxHeight
            Frm.PnlStartPressure.Left = BoxLeft
            Frm.PnlStartPressure.Top = BoxTop
            Frm.PnlStartPressure.Width = BoxWidth * 0.65
            Frm.PnlStartPressure.Height = BoxHeight
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Left = 0.02 * BoxWidth
            Frm.LblStartPressure.Top = (BoxHeight - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * BoxWidth
            Frm.LblStartPressureValue.Top = (BoxHeight - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            If DevicePara(ParaNames.Mode).Value = 0 Then
                ' The displayed value is the raw value divided by its Convert factor and joined to
                ' its unit text, so the number is formatted in the current culture with no fixed
                ' decimals.
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressCPAP).Value / DevicePara(ParaNames.PressCPAP).Convert & " " & DevicePara(ParaNames.PressCPAP).Unit
            ElseIf DevicePara(ParaNames.Mode).Value = 1 Then
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.StartPress).Value / DevicePara(ParaNames.StartPress).Convert & " " & DevicePara(ParaNames.StartPress).Unit
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressFlex).Value / DevicePara(ParaNames.PressFlex).Convert & " " & DevicePara(ParaNames.PressFlex).Unit
            End If

            ' Minimal pressure
            Frm.PnlMinPressure.Left = BoxLeft
            Frm.PnlMinPressure.Width = BoxWidth * 0.65
            Frm.PnlMinPressure.Height = BoxHeight
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Left = 0.02 * BoxWidth
            Frm.LblMinPressure.Top = (BoxHeight - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * BoxWidth
            Frm.LblMinPressureValue.Top = (BoxHeight - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Maximal pressure
            Frm.PnlMaxPressure.Left = BoxLeft
            Frm.PnlMaxPressure.Width = BoxWidth * 0.65
            Frm.PnlMaxPressure.Height = BoxHeight
            Frm.PnlMaxPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMaxPressure.AutoSize = True
            Frm.LblMaxPressure.Text = PRFrmMain.PatLng(25)
            Frm.LblMaxPressure.Left = 0.02 * BoxWidth
            Frm.LblMaxPressure.Top = (BoxHeight - Frm.LblMaxPressure.Height) / 2
            Frm.LblMaxPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMaxPressureValue.AutoSize = True
            Frm.LblMaxPressureValue.Left = 0.45 * BoxWidth
            Frm.LblMaxPressureValue.Top = (BoxHeight - Frm.LblMaxPressureValue.Height) / 2
            Frm.LblMaxPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Only modes 1 and 2 move rows below the start-pressure row. BoxTop therefore ends on
            ' the last visible row, and the serial number lands on row 3 in mode 0, row 4 in mode
            ' 2 and row 5 in mode 1.
            If DevicePara(ParaNames.Mode).Value = 1 Then
                'Minimal Pressure - Maximal Pressure
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(24)
                BoxTop = BoxTop + Border + BoxHeight
                Frm.PnlMinPressure.Top = BoxTop
                BoxTop = BoxTop + Border + BoxHeight
                Frm.PnlMaxPressure.Top = BoxTop
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.MinPress).Value / DevicePara(ParaNames.MinPress).Convert & " " & DevicePara(ParaNames.MinPress).Unit
                Frm.LblMaxPressureValue.Text = DevicePara(ParaNames.MaxPress).Value / DevicePara(ParaNames.MaxPress).Convert & " " & DevicePara(ParaNames.MaxPress).Unit
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                'Flex level
                Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
                BoxTop = BoxTop + Border + BoxHeight
                Frm.PnlMinPressure.Top = BoxTop
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.FlexLevel).Value / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit
            End If

            'Serial number and Software version
            BoxTop = BoxTop + Border + BoxHeight

            'Serial number-------------------------------------------------------------------------
            Frm.PnlSN.Left = BoxLeft
            Frm.PnlSN.Top = BoxTop
            Frm.PnlSN.Width = BoxWidth * 0.65
            Frm.PnlSN.Height = BoxHeight
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * BoxWidth
            Frm.LblSN.Top = (BoxHeight - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)
            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * BoxWidth
            Frm.LblSNValue.Top = (BoxHeight - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' At most the first 16 characters of the stored serial number are shown, with
            ' surrounding spaces trimmed.
            Frm.LblSNValue.Text = Trim$(Left$(DevicePara(ParaNames.SerialNumber).Value, 16))

            ' Software version
            BoxTop = BoxTop + Border + BoxHeight
            Frm.PnlSVersion.Left = BoxLeft
            Frm.PnlSVersion.Top = BoxTop
            Frm.PnlSVersion.Width = BoxWidth * 0.65
            Frm.PnlSVersion.Height = BoxHeight
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * BoxWidth
            Frm.LblSVersion.Top = (BoxHeight - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * BoxWidth
            Frm.LblSVersionValue.Top = (BoxHeight - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version shows the whole part, then the fraction times 1000 as three digits. For
            ' example, 2.015 gives "2.015", since the 14.999… from floating point rounds to "015",
            ' and 3.5 gives "3.500".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            'Diplay------------------------------------------------------------------
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            'Patient groupbox----------------------------------------------------------------------
            Frm.PnlPatient.Visible = True
            ' Setting the flag makes later calls skip rebuilding the pressure bars.
            Frm.IsInitialized = True

        Catch ex As Exception
            ' The exception text is prefixed with the method and form name so the report shows
            ' where the layout stopped.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
        Finally
            HandlePen.Dispose()
        End Try

    End Function

End Class
