' Lays out and fills the patient form: it sizes and places each panel, label, text box and option
' button as fractions of the form size, loads patient fields from PatientPara and device fields
' from DevicePara, and picks the option and unit selections. All of this runs top to bottom in one
' method. A running top value grows by one row height plus a gap for each field, so the statement
' order sets the row order. Two columns in the patient panel share one row width, and the display
' and character panels below reuse that width with a new row height. A pressure bar scale is built
' only while Frm.IsInitialized is False, and the method sets that flag to True at the end, so
' later calls only move controls and refresh text.
Option Strict Off
Option Explicit On

Imports ObdeRa.Deklarationen
Imports log4net
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports ObdeRa.DeviceversionManagement

Partial Public Class Viva2
    Inherits MonoLevel

    ''' <summary>
    ''' Every size below comes from Frm.Width and Frm.Height as read at the start, so the layout
    ''' matches the form size at the moment of the call. The function assigns no return value, so
    ''' callers receive Nothing.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)
        ' Any exception stops the layout at the step that failed, leaving earlier controls
        ' arranged and later ones untouched.
        Try
            Dim Pen As New Pen(Color.DarkGoldenrod)
            Dim TextStringFormat As New System.Drawing.StringFormat
            Dim fPress As Single, i As Integer
            Dim LngNullsize As Long, LngHalfnullsize As Long, LngQuarternullsize As Long
            Dim TempLng As Long, iwid As Integer, rechts As Long, links As Long
            Dim width As Long, height As Long, Breite As Long
            Dim BorderWidth As Long, BoxHeight As Long, OnOffHeight As Integer
            Dim frmWidth As Long, frmHeight As Long
            Dim left As Long, top As Long

            TextStringFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            ' Fonts and Brush are shared members of the class; the old brush is disposed before a
            ' new black one replaces it.
            Fonts = FontNormal
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)
            'Allgemeine Groessenbestimmen des Fensters

            frmWidth = Frm.Width
            ' Width and Height are read once; assigning the fractional results below to Long or
            ' Integer members rounds them to whole pixels.
            frmHeight = Frm.Height


            'Anzeige der Patientendaten
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' The patient panel takes 94% of the form width starting at 4%, and 45% of the height
            ' starting at 3%. Its height is recalculated later to end just below the buttons, so
            ' the 45% only seeds the row metrics derived from it; an 800-pixel-high form gives
            ' 360.
            Frm.PnlPatient.Width = frmWidth * 0.94
            Frm.PnlPatient.Height = frmHeight * 0.45
            Frm.PnlPatient.Top = frmHeight * 0.03
            Frm.PnlPatient.Left = frmWidth * 0.04
            Frm.PnlPatient.Parent = Frm


            ' The heading uses the main form's background colour instead of the row panel colour,
            ' and its offsets of 3% across and 1.5% down are copied later by the other panel
            ' headings.
            Frm.LblPatient.Font = FontHead
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height

            ' Row metrics for both patient columns: each row is 10% of the patient panel height,
            ' rows are separated by a further 1%, and the first row begins at 12%, below the
            ' heading. Each column is about 45.9% of the panel wide. Example: a 940 by 360 panel
            ' gives width 431, row height 36, first top 43 and a gap of 4, because the Long
            ' variables round.
            height = 0.1 * Frm.PnlPatient.Height
            width = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            left = 0.01 * Frm.PnlPatient.Width
            top = 0.12 * Frm.PnlPatient.Height
            BorderWidth = 0.01 * Frm.PnlPatient.Height

            'PatientID
            Frm.PnlPatID.Left = left
            Frm.PnlPatID.Top = top
            Frm.PnlPatID.Width = width
            Frm.PnlPatID.Height = height
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Each field row follows the same pattern. The caption sits at 2% of the row width and
            ' is centred vertically by (row height minus control height) / 2. The input box starts
            ' at 37% and spans 60%, so it ends at 97% of the row.
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * width
            Frm.LblPatID.Top = (height - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            Frm.TxtPatID.Height = height * 0.9
            Frm.TxtPatID.Width = width * 0.6
            Frm.TxtPatID.Left = 0.37 * width
            Frm.TxtPatID.Top = (height - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            ' The value is assigned straight from the parameter; with Option Strict Off it is
            ' converted to text implicitly.
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value

            'Lastname
            top = top + height + BorderWidth
            ' Moving down one row adds the row height plus the gap, e.g. from 43 to 83 with the
            ' example numbers.
            Frm.PnlLName.Left = left
            Frm.PnlLName.Top = top
            Frm.PnlLName.Width = width
            Frm.PnlLName.Height = height
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * width
            Frm.LblLName.Top = (height - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            Frm.TxtLName.Height = height * 0.9
            Frm.TxtLName.Width = width * 0.6
            Frm.TxtLName.Left = 0.37 * width
            Frm.TxtLName.Top = (height - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value

            'Firstname
            top = top + height + BorderWidth
            Frm.PnlFName.Left = left
            Frm.PnlFName.Top = top
            Frm.PnlFName.Width = width
            Frm.PnlFName.Height = height
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * width
            Frm.LblFName.Top = (height - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            Frm.TxtFName.Height = height * 0.9
            Frm.TxtFName.Width = width * 0.6
            Frm.TxtFName.Left = 0.37 * width
            Frm.TxtFName.Top = (height - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value

            'Sex
            top = top + height + BorderWidth
            Frm.PnlSex.Left = left
            Frm.PnlSex.Top = top
            Frm.PnlSex.Width = width
            Frm.PnlSex.Height = height
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * width
            Frm.LblSex.Top = (height - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            ' The sex row holds two option buttons instead of a text box. Each is half of the
            ' usual 60% input width, placed at 37% and 67% of the row so they sit side by side.
            Frm.RBtnMale.Height = height * 0.9
            Frm.RBtnFemale.Height = height * 0.9

            Frm.RBtnMale.Width = width * 0.6 / 2
            Frm.RBtnFemale.Width = width * 0.6 / 2

            Frm.RBtnMale.Left = 0.37 * width
            Frm.RBtnMale.Top = (height - Frm.RBtnMale.Height) / 2
            Frm.RBtnFemale.Left = 0.67 * width
            Frm.RBtnFemale.Top = (height - Frm.RBtnFemale.Height) / 2

            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Sex code 1 selects male and 2 selects female; any other value, including 0, clears
            ' both buttons so neither appears chosen.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                'male
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                'female
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If
            'Birthday
            top = top + height + BorderWidth
            Frm.PnlBirthday.Left = left
            Frm.PnlBirthday.Top = top
            Frm.PnlBirthday.Width = width
            Frm.PnlBirthday.Height = height
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * width
            Frm.LblBirthday.Top = (height - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = height * 0.9
            ' PnlBirthday.Width was just set to width, so this box is as wide as the other input
            ' boxes.
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * width
            Frm.TxtBirthday.Top = (height - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black

            ' The flag is inverted here and inverted again after the birthday text is set, so it
            ' ends with its earlier value. Any code that reads IsInitialized while TxtBirthday's
            ' text changes sees the opposite value.
            Frm.IsInitialized = Not Frm.IsInitialized

            ' The birthday is packed into one integer: year times 65536, plus month times 256,
            ' plus day, and zero means no birthday. Example: 129106702 \ 65536 = 1970, (129106702
            ' \ 256) And 255 = 3, and 129106702 And 255 = 14, giving 14 March 1970 in the current
            ' culture's short date format.
            If PatientPara(PatientNames.Birthday).Value <> 0 Then

                Frm.TxtBirthday.Text = DateSerial(PatientPara(PatientNames.Birthday).Value \ 65536, PatientPara(PatientNames.Birthday).Value \ 256 And 255, PatientPara(PatientNames.Birthday).Value And 255).ToShortDateString

            Else
                Frm.TxtBirthday.Text = ""
            End If

            Frm.IsInitialized = Not Frm.IsInitialized

            'street
            top = top + height + BorderWidth
            Frm.PnlStreet.Left = left
            Frm.PnlStreet.Top = top
            Frm.PnlStreet.Width = width
            Frm.PnlStreet.Height = height
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * width
            Frm.LblStreet.Top = (height - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = height * 0.9
            Frm.TxtStreet.Width = width * 0.6
            Frm.TxtStreet.Left = 0.37 * width
            Frm.TxtStreet.Top = (height - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value

            'city
            top = top + height + BorderWidth
            Frm.PnlCity.Left = left
            Frm.PnlCity.Top = top
            Frm.PnlCity.Width = width
            Frm.PnlCity.Height = height
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * width
            Frm.LblCity.Top = (height - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            Frm.TxtCity.Height = height * 0.9
            Frm.TxtCity.Width = width * 0.6
            ' PnlCity.Width was set to width just above, so this is 0.37 * width like the other
            ' rows.
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (height - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value

            'zipcode
            top = top + height + BorderWidth
            Frm.PnlZipCode.Left = left
            Frm.PnlZipCode.Top = top
            Frm.PnlZipCode.Width = width
            Frm.PnlZipCode.Height = height
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * width
            Frm.LblZipCode.Top = (height - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            Frm.TxtZipCode.Height = height * 0.9
            Frm.TxtZipCode.Width = width * 0.6
            Frm.TxtZipCode.Left = 0.37 * width
            Frm.TxtZipCode.Top = (height - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value

            'phone
            top = top + height + BorderWidth
            Frm.PnlPhone.Left = left
            Frm.PnlPhone.Top = top
            Frm.PnlPhone.Width = width
            Frm.PnlPhone.Height = height
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * width
            Frm.LblPhone.Top = (height - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            Frm.TxtPhone.Height = height * 0.9
            Frm.TxtPhone.Width = width * 0.6
            Frm.TxtPhone.Left = 0.37 * width
            Frm.TxtPhone.Top = (height - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value

            'weight:
            'Patientbezogene Daten RECHTE Seite

            top = Frm.PnlPatID.Top
            ' The right column restarts at the first row's top and begins at about 53.1% of the
            ' patient panel width. In the 940-pixel example it spans 499 to 930, while the left
            ' column spans 9 to 440.
            left = 0.5312765957446809 * Frm.PnlPatient.Width

            'weight
            Frm.PnlWeight.Left = left
            Frm.PnlWeight.Top = top
            Frm.PnlWeight.Width = width
            Frm.PnlWeight.Height = height
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * width
            Frm.LblWeight.Top = (height - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            Frm.TxtWeight.Height = height * 0.9
            ' The weight and height rows split the input area: a narrow 20% box at 37%, the unit
            ' label at 58%, and two unit option buttons of 15% each at 68% and 83%, ending at 98%
            ' of the row.
            Frm.TxtWeight.Width = width * 0.2
            Frm.TxtWeight.Left = 0.37 * width
            Frm.TxtWeight.Top = (height - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * width
            Frm.LblWeightUnit.Top = (height - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnKg.Height = height * 0.9
            Frm.RBtnLb.Height = height * 0.9

            Frm.RBtnKg.Width = width * 0.15
            Frm.RBtnLb.Width = width * 0.15

            Frm.RBtnKg.Left = 0.68 * width
            Frm.RBtnKg.Top = (height - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * width
            Frm.RBtnLb.Top = (height - Frm.RBtnLb.Height) / 2

            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'height
            top = top + height + BorderWidth
            Frm.PnlHeight.Left = left
            Frm.PnlHeight.Top = top
            Frm.PnlHeight.Width = width
            Frm.PnlHeight.Height = height
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * width
            Frm.LblHeight.Top = (height - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            Frm.TxtHeight.Height = height * 0.9
            Frm.TxtHeight.Width = width * 0.2
            Frm.TxtHeight.Left = 0.37 * width
            Frm.TxtHeight.Top = (height - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * width
            Frm.LblHeightUnit.Top = (height - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnCm.Height = height * 0.9
            Frm.RBtnIn.Height = height * 0.9

            Frm.RBtnCm.Width = width * 0.15
            Frm.RBtnIn.Width = width * 0.15

            Frm.RBtnCm.Left = 0.68 * width
            Frm.RBtnCm.Top = (height - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * width
            Frm.RBtnIn.Top = (height - Frm.RBtnIn.Height) / 2

            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight 0 selects kilograms and any other value selects pounds, with the unit
            ' label following the choice; UnitHeight works the same way below for centimetres and
            ' inches.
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
            ' Stored weight divided by its Convert factor gives the value shown for kilograms, and
            ' UnitWeight 1 multiplies it by 2.204623 first for pounds. Example with Value 750 and
            ' Convert 10: 75.0 in kilograms, or 165.3 in pounds (165.3467 rounded to one decimal).
            ' A zero weight leaves the box empty.
            If PatientPara(PatientNames.Weight).Value <> 0 Then

                If UnitWeight = 1 Then 'lb
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else 'kg
                    Frm.TxtWeight.Text = Format((PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")

                End If
            Else
                Frm.TxtWeight.Text = ""
            End If


            ' Height is shown as the stored value without its Convert factor. For inches
            ' (UnitHeight 1) it is multiplied by 0.393701 and rounded to a whole number, so a
            ' stored 175 shows as 69 (from 68.897). A zero height leaves the box empty.
            If PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then 'inch
                    Frm.TxtHeight.Text = System.Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If

            'bmi
            top = top + height + BorderWidth
            ' BMI and blood pressure share one row: the BMI panel takes 40% of the row width, and
            ' the blood pressure panel starts 2% later and takes the remaining 58%.
            Frm.PnlBMI.Left = left
            Frm.PnlBMI.Top = top
            Frm.PnlBMI.Width = width * 0.4
            Frm.PnlBMI.Height = height
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * width
            Frm.LblBMI.Top = (height - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            Frm.LblBMIValue.AutoSize = True
            ' The value label is placed after the caption's auto-sized width plus 4% of the row
            ' width, so it follows the caption whatever the caption's length in the current
            ' language.
            Frm.LblBMIValue.Left = 0.04 * width + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (height - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'blood pressure
            Frm.PnlBP.Left = left + 0.42 * width
            Frm.PnlBP.Top = top
            Frm.PnlBP.Width = width * 0.58
            Frm.PnlBP.Height = height
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * width
            Frm.LblBP.Top = (height - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)
            ' Inside the pressure panel, positions are fractions of that panel's own width: the
            ' systolic box at 60%, the slash at 75% and the diastolic box at 80%, each box 15%
            ' wide, so a reading appears as systolic/diastolic. A zero reading leaves its box
            ' empty.
            Frm.TxtMin.Height = height * 0.9
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (height - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If
            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (height - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.TxtMax.Height = height * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (height - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If

            'calculate BMI
            If Not Frm.TxtWeight.Text = "" And Not Frm.TxtHeight.Text = "" Then
                If PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim WeightD As Single, HeightD As Single
                    WeightD = (PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert)
                    HeightD = PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert
                    Frm.LblBMIValue.Text = Format(WeightD / (HeightD ^ 2), "0.0")
                End If
            End If


            'insurance
            top = top + height + BorderWidth
            Frm.PnlInsurance.Left = left
            Frm.PnlInsurance.Top = top
            Frm.PnlInsurance.Width = width
            Frm.PnlInsurance.Height = height
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * width
            Frm.LblInsurance.Top = (height - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            Frm.TxtInsurance.Height = height * 0.9
            Frm.TxtInsurance.Width = width * 0.6
            Frm.TxtInsurance.Left = 0.37 * width
            Frm.TxtInsurance.Top = (height - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value

            'GeneralPhysician
            top = top + height + BorderWidth
            Frm.PnlGP.Left = left
            Frm.PnlGP.Top = top
            Frm.PnlGP.Width = width
            Frm.PnlGP.Height = height
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * width
            Frm.LblGP.Top = (height - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            Frm.TxtGP.Height = height * 0.9
            Frm.TxtGP.Width = width * 0.6
            Frm.TxtGP.Left = 0.37 * width
            Frm.TxtGP.Top = (height - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value

            'comment
            top = top + height + BorderWidth
            ' The comment caption sits in the right column below the physician row. It is indented
            ' like the main heading, placed 2% of the patient panel height lower, and uses the
            ' heading colours rather than the row panel colour.
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            Frm.LblComment.Left = left + Frm.LblPatient.Left
            Frm.LblComment.Top = top + 0.02 * Frm.PnlPatient.Height

            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value

            'insert the buttons
            top = top + height + BorderWidth

            ' The comment box starts one row further down and is as tall as three rows plus the
            ' two gaps between them, spanning the full column width.
            Frm.TxtComment.Height = 3 * height + 2 * BorderWidth
            Frm.TxtComment.Width = width
            Frm.TxtComment.Left = left
            Frm.TxtComment.Top = top
            Frm.TxtComment.Multiline = True

            ' The button row starts two gaps below the comment box.
            top = top + Frm.TxtComment.Height + BorderWidth * 2

            ' LblTest serves only to measure text: it receives each button caption in turn, and
            ' the larger of its two widths is kept. Both buttons then get the same width, 2.5
            ' times the longer caption.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            iwid = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(19)

            If iwid < Frm.LblTest.Width Then iwid = Frm.LblTest.Width
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(19)
            Frm.BtnReset.Width = iwid * 2.5
            Frm.BtnAccept.Width = iwid * 2.5
            Frm.BtnReset.Height = height
            Frm.BtnAccept.Height = height
            Frm.BtnReset.Top = top
            Frm.BtnAccept.Top = top
            ' Accept is right-aligned with the comment box, and Reset sits to its left with one
            ' button width of space between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width

            'set the rest of the Background and the panels
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            'Anzeige der Displaywerte
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            ' Before this, the patient panel was shrunk to end below the buttons, with a bottom
            ' margin equal to the heading's top offset. The display panel takes what remains of
            ' 90% of the form height and starts 3% of the form height below the patient panel.
            ' Example: an 800-pixel form with a 330-pixel patient panel at top 24 gives a display
            ' height of 390 at top 378.
            Frm.PnlDisplay.Width = frmWidth * 0.6
            Frm.PnlDisplay.Height = frmHeight * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * frmHeight
            Frm.PnlDisplay.Left = frmWidth * 0.04
            Frm.PnlDisplay.Parent = Frm

            ' The character panel starts at 68% of the form width, leaving a 4% gap after the
            ' display panel's 60%, and matches the display panel's height and top.
            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = frmWidth * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            Frm.PnlCharacter.Left = frmWidth * 0.08 + frmWidth * 0.6
            Frm.PnlCharacter.Parent = Frm

            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            ' Both headings copy the patient heading's offsets, so all three panels show their
            ' titles in the same position.
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top


            ' Row metrics are recomputed for the display area: six rows and six gaps fill the
            ' display panel height below the first-row top, with rows taking 95% and gaps 5% of
            ' each sixth. Example: display height 390 and top 43 give 347 / 6 = 57.8, so rows of
            ' 55 and gaps of 3. The column width stays the one from the patient rows.
            left = 0.01 * Frm.PnlPatient.Width
            top = Frm.PnlPatID.Top
            height = 0.95 * (Frm.PnlDisplay.Height - top) / 6
            BorderWidth = 0.05 * (Frm.PnlDisplay.Height - top) / 6


            'Anzeige für Blower
            Frm.PnlBlower.Left = left
            Frm.PnlBlower.Top = top
            Frm.PnlBlower.Width = width
            ' The blower panel is three rows tall including the two gaps between them, matching
            ' the three therapy rows placed beside it.
            Frm.PnlBlower.Height = height * 3 + 2 * BorderWidth
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The icon is a square 40% of the row height, centred in the first row at 5% of the
            ' width; the caption starts at 10%.
            Frm.PicBlower.Width = height / 2.5
            Frm.PicBlower.Height = height / 2.5
            Frm.PicBlower.Left = 0.05 * width
            Frm.PicBlower.Top = (height - Frm.PicBlower.Height) / 2
            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * width
            Frm.LblBlower.Top = (height - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)

            'Check the height of the Button
            Dim labeldummy As New Label
            labeldummy.Font = FontNormal
            labeldummy.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            If height * 0.7 < labeldummy.Height Then
                Frm.BtnOnoff.Height = height * 0.71
                Frm.BtnOnoff.Top = (height * 0.15) / 2
            Else
                Frm.BtnOnoff.Height = height * 0.7
                Frm.BtnOnoff.Top = (height - Frm.BtnOnoff.Height) / 2
            End If
            ' The on/off button is 30% of the column width and is right-aligned at 98% of it.
            Frm.BtnOnoff.Width = width * 0.3
            Frm.BtnOnoff.Left = width * 0.98 - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            'Anzeige für Pressure schwellenwerte
            top = top + BorderWidth + height
            ' The pressure caption and its unit are placed by the three-row block rather than by
            ' top: their top is three row heights minus 1.1 caption heights, near the bottom of
            ' that block.
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * width
            Frm.LblPressure.Top = height * 3 - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)

            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * width
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            ' Scale geometry. LngNullsize is the bar width: 70% of the row width divided into 39
            ' parts. LngHalfnullsize is 3/28 of a bar width but at least 2, and LngQuarternullsize
            ' is half of that. Example: width 431 gives 302 / 39 = 7.7, rounded to 8; 24 / 28
            ' rounds to 1 and is raised to 2, so the quarter is 1.
            LngNullsize = CInt(CInt(0.7 * width) / (39))
            TempLng = CInt(3 * LngNullsize)
            LngHalfnullsize = TempLng / 28
            If LngHalfnullsize < 2 Then LngHalfnullsize = 2
            LngQuarternullsize = LngHalfnullsize / 2
            TempLng = 0
            ' The scale is built only while IsInitialized is False; since the method ends by
            ' setting it to True, later calls keep the existing bars. The background strip is one
            ' row high, 1.3 rows down, and as wide as 36 bars plus 19 half gaps plus 18 quarter
            ' gaps, 344 pixels in the example.
            If Not Frm.IsInitialized Then
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = (1.3) * height
                Frm.PnlBack.Height = height
                Frm.PnlBack.Width = LngNullsize * 36 + LngHalfnullsize * 19 + LngQuarternullsize * 18
                Frm.PnlBack.Left = 0.1 * width

                ' PnlColor is a thin strip, 10% of a row high, across the top of the background
                ' panel, and it holds the separator panels.
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * height
                Frm.PnlColor.Width = LngNullsize * 36 + LngHalfnullsize * 19 + LngQuarternullsize * 18
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack
                ' Panels from an earlier build are removed from PnlColor, last index first, before
                ' the array is replaced, so old separators do not remain beside the new ones.
                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For i = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next i

                    End If
                End If
                ' Thirty-five separators are created, one for each gap between the 36 bars.
                ' Separator i starts at one half gap plus one bar width, plus i bar widths, plus
                ' the widths of the separators before it, and the widths alternate quarter and
                ' half. Example with bar 8, half 2, quarter 1: separator 0 at 10 with width 1 and
                ' separator 1 at 19 with width 2, exactly filling the gaps after bars 0 and 1. The
                ' panel just added is assumed to sit at index i.
                PnlPressureBack = New PnlArray(Frm)
                For i = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))
                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = height
                    PnlPressureBack(i).Left = LngHalfnullsize + LngNullsize + i * LngNullsize + TempLng
                    If i Mod 2 = 0 Then
                        PnlPressureBack(i).Width = LngQuarternullsize
                        TempLng = TempLng + LngQuarternullsize
                    Else
                        PnlPressureBack(i).Width = LngHalfnullsize
                        TempLng = TempLng + LngHalfnullsize
                    End If
                    PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next i

                ' Old bars are removed from PnlBack in the same way before a new array replaces
                ' them.
                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For i = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)


                TempLng = 0
                ' Bar i is one bar width wide, 80% of a row high and 15% of a row below the top.
                ' Before it is placed, the offset gains a half gap for even i and a quarter gap
                ' for odd i. In the example, bar 0 starts at 2, bar 1 at 11 and bar 2 at 21, and
                ' bar 35 ends at 342, 2 pixels short of the 344-pixel background.
                For i = 0 To 35
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))
                    PnlPressureBar(i).Top = 0.15 * height
                    PnlPressureBar(i).Height = 0.8 * height
                    PnlPressureBar(i).Width = LngNullsize

                    If i Mod 2 = 0 Then
                        TempLng = TempLng + LngHalfnullsize
                    Else
                        TempLng = TempLng + LngQuarternullsize
                    End If
                    PnlPressureBar(i).Left = i * LngNullsize + TempLng
                    PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next

                ' Three fixed captions mark the start, middle and end of the scale. Each is
                ' centred on its point by subtracting half its own width. All three take their top
                ' from the first caption's height, so their bottoms align at 1.4 row heights.
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"
                Frm.LblFirstPress.Top = (1.4) * height - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = (1.4) * height - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = (1.4) * height - Frm.LblFirstPress.Height

                Frm.LblFirstPress.Left = 0.1 * width - (Frm.LblFirstPress.Width * 0.5)
                Frm.LblMiddlePress.Left = 0.1 * width + 0.5 * Frm.PnlBack.Width - (Frm.LblMiddlePress.Width * 0.5)
                Frm.LblEndPress.Left = 0.1 * width + Frm.PnlBack.Width - (Frm.LblEndPress.Width * 0.5)
            End If
            top = Frm.PnlPatID.Top

            'Add the new Therapy Panels
            Frm.PnlTherapy.Left = 2 * left + Frm.PnlBlower.Width
            ' The therapy, softstart and mask test rows stack to the right of the blower panel.
            ' Each starts one margin after it, and its width (display width minus three margins
            ' minus the column width) leaves one margin at the display panel's right edge.
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - 3 * left - width
            Frm.PnlTherapy.Height = height
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicTherapy.Width = height / 2.5
            Frm.PicTherapy.Height = height / 2.5
            Frm.PicTherapy.Left = 0.05 * width
            Frm.PicTherapy.Top = (height - Frm.PicTherapy.Height) / 2
            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * width
            Frm.LblTherapy.Top = (height - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True

            ' Each following therapy row moves down by one row plus one gap.
            top = top + BorderWidth + height
            'Add the new Therapy Panels
            Frm.PnlSoftstart.Left = 2 * left + Frm.PnlBlower.Width
            Frm.PnlSoftstart.Top = top
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - 3 * left - width
            Frm.PnlSoftstart.Height = height
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicSoftstart.Width = height / 2.5
            Frm.PicSoftstart.Height = height / 2.5
            Frm.PicSoftstart.Left = 0.05 * width
            Frm.PicSoftstart.Top = (height - Frm.PicSoftstart.Height) / 2
            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = 0.1 * width
            Frm.LblSoftstart.Top = (height - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True

            top = top + BorderWidth + height
            'Add the new Therapy Panels
            Frm.PnlMasktest.Left = 2 * left + Frm.PnlBlower.Width
            Frm.PnlMasktest.Top = top
            Frm.PnlMasktest.Width = Frm.PnlDisplay.Width - 3 * left - width
            Frm.PnlMasktest.Height = height
            Frm.PnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicMasktest.Width = height / 2.5
            Frm.PicMasktest.Height = height / 2.5
            Frm.PicMasktest.Left = 0.05 * width
            Frm.PicMasktest.Top = (height - Frm.PicMasktest.Height) / 2
            Frm.LblMasktest.AutoSize = True
            Frm.LblMasktest.Left = 0.1 * width
            Frm.LblMasktest.Top = (height - Frm.LblMasktest.Height) / 2
            Frm.LblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMasktest.Text = PRFrmMain.PatLng(32)
            Frm.PnlMasktest.Visible = True

            'Mode-Anzeige
            left = 0.01 * Frm.PnlPatient.Width
            ' The mode column restarts at the first-row top and the left margin; its panels are
            ' 65% of the column width, with values at 45%.
            top = Frm.PnlPatID.Top
            Frm.PnlMode.Left = left
            Frm.PnlMode.Top = top
            Frm.PnlMode.Width = width * 0.65
            Frm.PnlMode.Height = height
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * width
            Frm.LblMode.Top = (height - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * width
            Frm.LblModeValue.Top = (height - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'minPressure
            Frm.PnlMinPressure.Left = left
            Frm.PnlMinPressure.Width = width * 0.65
            Frm.PnlMinPressure.Height = height
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Left = 0.02 * width
            Frm.LblMinPressure.Top = (height - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * width
            Frm.LblMinPressureValue.Top = (height - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Mode 0 is shown as CPAP with both the min and max pressure panels hidden. Mode 2 is
            ' shown as VARIO with the min pressure panel visible for its level. Any other mode
            ' leaves the mode text and the panel visibility as they were.
            If DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblModeValue.Text = "CPAP"
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblModeValue.Text = "VARIO"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)

            End If
            top = top + BorderWidth + height

            'startpressure
            Frm.PnlStartPressure.Left = left
            Frm.PnlStartPressure.Top = top
            Frm.PnlStartPressure.Width = width * 0.65
            Frm.PnlStartPressure.Height = height
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Left = 0.02 * width
            Frm.LblStartPressure.Top = (height - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * width
            Frm.LblStartPressureValue.Top = (height - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Start pressure shows the stored value divided by its Convert factor, followed by its
            ' unit; a Value of 80 with Convert 10 shows 8 and the unit text.
            Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressCPAP).Value / DevicePara(ParaNames.PressCPAP).Convert & " " & DevicePara(ParaNames.PressCPAP).Unit

            'mode
            If DevicePara(ParaNames.Mode).Value = 2 Then
                ' In VARIO mode the min pressure panel is reused for the level. It takes the row
                ' below start pressure, which pushes the serial number and version rows down by
                ' one.
                Frm.LblMinPressure.Text = "VARIO-Level"
                top = top + BorderWidth + height
                Frm.PnlMinPressure.Top = top
                Frm.LblMinPressureValue.Text = DevicePara(ParaNames.FlexLevel).Value / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit
            End If

            ' Advance past start pressure, or past the level row in VARIO mode, to the serial
            ' number row.
            top = top + BorderWidth + height

            'SerialNumber
            Frm.PnlSN.Left = left
            Frm.PnlSN.Top = top
            Frm.PnlSN.Width = width * 0.65
            Frm.PnlSN.Height = height
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * width
            Frm.LblSN.Top = (height - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * width
            Frm.LblSNValue.Top = (height - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Strings.Left is qualified because the local variable named left hides the Left
            ' function; the serial number is cut to its first 16 characters.
            Frm.LblSNValue.Text = Strings.Left(DevicePara(ParaNames.SerialNumber).Value, 16)


            top = top + BorderWidth + height

            Frm.PnlSVersion.Left = left
            Frm.PnlSVersion.Top = top
            Frm.PnlSVersion.Width = width * 0.65
            Frm.PnlSVersion.Height = height
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * width
            Frm.LblSVersion.Top = (height - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * width
            Frm.LblSVersionValue.Top = (height - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version is split into a whole part and thousandths, with the fraction times 1000
            ' formatted to three digits: 2.015 shows as 2.015 and 3.1 as 3.100.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format((PrSWVersion - Int(PrSWVersion)) * 1000, "000")
            ' The panels become visible only after the whole layout is done, and IsInitialized is
            ' set to True so the next call skips rebuilding the scale.
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            Frm.IsInitialized = True
        Catch ex As Exception
            ' Errors are reported only when Debugvar is set; otherwise they are swallowed and the
            ' form keeps whatever layout was reached.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function

End Class
