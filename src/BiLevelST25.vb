' Specializes the inherited bi-level device behaviour: it lays out the patient form and the
' parameter popup, sets parameter limits, and draws the axes of the settings diagrams. The
' patient-form DesignView sizes every control from the form's current width and height and fills
' them from Device.PatientPara and Device.DevicePara. It builds the pressure bar strip only while
' Frm.IsInitialized is False. DefStructPara calls the base definition first and then narrows the
' pressure ranges, whose VStep of 10 is what DesignView and WriteValuesOfView divide by when they
' show pressures. UpdateSettingsGraphicDisplay draws into the settings form's canvas image and
' onto its graphic panel with the shared Brush field that DesignView recreates.
Option Explicit On 
Imports System.Drawing
Imports System.Windows.Forms
Imports ObdeRa.Alarming
Imports ObdeRa.Deklarationen
Imports ObdeRa.Tools
Imports ObdeRa.devicedef
Imports ObdeRa.devicemodel
Imports ObdeRa.CommandFactory
Imports ObdeRa.gui
Imports ObdeRa.devicelog

''' <summary>
''' Overrides the layout, parameter-definition and diagram methods of BiLevelST. The popup
''' DesignView, DefStructPara and WriteValuesOfView call MyBase first and then adjust the result;
''' the patient DesignView and UpdateSettingsGraphicDisplay do their work without calling the base
''' method.
''' </summary>
Public Class BiLevelST25
    Inherits BiLevelST
    ''' <summary>
    ''' Sets three inherited settings when the object is created, so they already hold when the
    ''' first layout or parameter method runs: all items shown, the Bound95 bound, and a WaitTime of
    ''' 500.
    ''' </summary>
    Public Sub New()
        Me.ShowAll = True
        Me.Bound = Deklarationen.EnumBounds.Bound95
        WaitTime = 500
    End Sub
    ''' <summary>
    ''' Lays out the whole patient form in one pass, top to bottom. First comes the patient panel
    ''' with two columns of caption/input rows, then the display and character panels below it, then
    ''' the rows inside those. Sizes are fractions of Frm.Width and Frm.Height, so a second call
    ''' after a resize recomputes the layout. The pressure bar strip is rebuilt only while
    ''' Frm.IsInitialized is False, and the flag becomes True only when the whole Try block
    ''' completes.
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmPatient)
        Dim Pen As New Pen(Color.DarkGoldenrod)
        Dim StrFormat As New StringFormat
        Dim i As Integer
        Try
            StrFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            ' Brush is a shared field. UpdateSettingsGraphicDisplay later changes its Color and
            ' draws text with it, so the old brush is disposed and a fresh black SolidBrush takes
            ' its place instead of a second one being leaked.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)
            'get screensize
            Dim width As Long = Frm.Width
            ' Width and height are read once here. The patient panel takes 94% of the width and,
            ' at first, 45% of the height, but that height only serves to derive the row size
            ' below. PnlPatient.Height is set again near the end of the method to fit the buttons.
            Dim height As Long = Frm.Height
            'define maindisplay
            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            'set width and height
            Frm.PnlPatient.Width = width * 0.94
            ' Worked example used below: on a 1000 × 800 form the panel starts 940 wide and 360
            ' tall, with Top 24 and Left 40.
            Frm.PnlPatient.Height = height * 0.45
            'set position
            Frm.PnlPatient.Top = height * 0.03 'three prozent from the top
            Frm.PnlPatient.Left = width * 0.04 'four prozent from the left
            Frm.PnlPatient.Parent = Frm
            'write heading patient
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height
            ' These row metrics are shared by every patient row. Each row is 10% of the panel's
            ' first height and rows are 1% apart; both columns use the same panelWidth, a little
            ' under half the panel. Assigning the Double results to Long rounds them, so 0.1 × 360
            ' gives 36, 0.12 × 360 = 43.2 gives a first top of 43, and 0.01 × 360 = 3.6 gives a
            ' gap of 4.
            Dim panelHeight As Long = 0.1 * Frm.PnlPatient.Height
            Dim panelWidth As Long = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            Dim panelXPos As Long = 0.01 * Frm.PnlPatient.Width
            Dim panelYPos As Long = 0.12 * Frm.PnlPatient.Height
            Dim panelYSpace As Long = 0.01 * Frm.PnlPatient.Height
            'write patient Identification
            Frm.PnlPatID.Left = panelXPos
            ' Each row follows one pattern. A colored panel sits at the current panelYPos, the
            ' caption at 2% of the column width, and the input at 37% spanning 60%. Caption and
            ' input are centered vertically by (panelHeight − control height) / 2. Caption texts
            ' come from PRFrmMain.PatLng by fixed index, and values come from Device.PatientPara.
            Frm.PnlPatID.Top = panelYPos
            Frm.PnlPatID.Width = panelWidth
            Frm.PnlPatID.Height = panelHeight
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * panelWidth
            Frm.LblPatID.Top = (panelHeight - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)
            Frm.TxtPatID.Height = panelHeight * 0.9
            Frm.TxtPatID.Width = panelWidth * 0.6
            Frm.TxtPatID.Left = 0.37 * panelWidth
            Frm.TxtPatID.Top = (panelHeight - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            ' Patient values are copied from the device record on every call, so the text boxes
            ' lose whatever they held before.
            Frm.TxtPatID.Text = Device.PatientPara(PatientNames.ID).Value

            ' Steps down one row: the next top is the previous top plus one row height plus the
            ' gap, which gives 43 + 36 + 4 = 83 with the numbers above.
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write LName
            Frm.PnlLName.Left = panelXPos
            Frm.PnlLName.Top = panelYPos
            Frm.PnlLName.Width = panelWidth
            Frm.PnlLName.Height = panelHeight
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * panelWidth
            Frm.LblLName.Top = (panelHeight - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)
            Frm.TxtLName.Height = panelHeight * 0.9
            Frm.TxtLName.Width = panelWidth * 0.6
            Frm.TxtLName.Left = 0.37 * panelWidth
            Frm.TxtLName.Top = (panelHeight - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = Device.PatientPara(PatientNames.LastName).Value

            panelYPos = panelYPos + panelHeight + panelYSpace
            'write FName
            Frm.PnlFName.Left = panelXPos
            Frm.PnlFName.Top = panelYPos
            Frm.PnlFName.Width = panelWidth
            Frm.PnlFName.Height = panelHeight
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * panelWidth
            Frm.LblFName.Top = (panelHeight - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)
            Frm.TxtFName.Height = panelHeight * 0.9
            Frm.TxtFName.Width = panelWidth * 0.6
            Frm.TxtFName.Left = 0.37 * panelWidth
            Frm.TxtFName.Top = (panelHeight - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = Device.PatientPara(PatientNames.FirstName).Value
            panelYPos = panelYPos + panelHeight + panelYSpace

            'write Sex
            Frm.PnlSex.Left = panelXPos
            Frm.PnlSex.Top = panelYPos
            Frm.PnlSex.Width = panelWidth
            Frm.PnlSex.Height = panelHeight
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * panelWidth
            Frm.LblSex.Top = (panelHeight - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)
            Frm.RBtnMale.Height = panelHeight * 0.9
            Frm.RBtnFemale.Height = panelHeight * 0.9
            Frm.RBtnMale.Width = panelWidth * 0.6 / 2
            Frm.RBtnFemale.Width = panelWidth * 0.6 / 2
            Frm.RBtnMale.Left = 0.37 * panelWidth
            Frm.RBtnMale.Top = (panelHeight - Frm.RBtnMale.Height) / 2
            Frm.RBtnFemale.Left = 0.67 * panelWidth
            Frm.RBtnFemale.Top = (panelHeight - Frm.RBtnFemale.Height) / 2
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Sex is stored as a number. 1 checks the male button, 2 checks the female button, and
            ' any other value, including 0, clears both so that neither is preselected.
            If Device.PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf Device.PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If
            panelYPos = panelYPos + panelHeight + panelYSpace

            'write Birthday
            Frm.PnlBirthday.Left = panelXPos
            Frm.PnlBirthday.Top = panelYPos
            Frm.PnlBirthday.Width = panelWidth
            Frm.PnlBirthday.Height = panelHeight
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * panelWidth
            Frm.LblBirthday.Top = (panelHeight - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)
            Frm.TxtBirthday.Height = panelHeight * 0.9
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * panelWidth
            Frm.TxtBirthday.Top = (panelHeight - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black
            ' A zero birthday means no date, and the box then keeps whatever text it had.
            ' Otherwise the value packs three fields: the year is the value integer-divided by
            ' &H10000, the month is the next byte, and the day is the low byte. A value of Y ×
            ' 65536 + M × 256 + D therefore yields year Y, month M and day D. DateSerial builds
            ' the Date, and assigning it to Text formats it as a short date.
            If Device.PatientPara(PatientNames.Birthday).Value <> 0 Then
                Frm.TxtBirthday.Text = DateSerial(Device.PatientPara(PatientNames.Birthday).Value \ &H10000, (Device.PatientPara(PatientNames.Birthday).Value \ &H100) And &HFF, Device.PatientPara(PatientNames.Birthday).Value And &HFF)
            End If
            panelYPos = panelYPos + panelHeight + panelYSpace

            'write Street
            Frm.PnlStreet.Left = panelXPos
            Frm.PnlStreet.Top = panelYPos
            Frm.PnlStreet.Width = panelWidth
            Frm.PnlStreet.Height = panelHeight
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * panelWidth
            Frm.LblStreet.Top = (panelHeight - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)
            Frm.TxtStreet.Height = panelHeight * 0.9
            Frm.TxtStreet.Width = panelWidth * 0.6
            Frm.TxtStreet.Left = 0.37 * panelWidth
            Frm.TxtStreet.Top = (panelHeight - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = Device.PatientPara(PatientNames.Street).Value
            panelYPos = panelYPos + panelHeight + panelYSpace

            'write City
            Frm.PnlCity.Left = panelXPos
            Frm.PnlCity.Top = panelYPos
            Frm.PnlCity.Width = panelWidth
            Frm.PnlCity.Height = panelHeight
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * panelWidth
            Frm.LblCity.Top = (panelHeight - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)
            Frm.TxtCity.Height = panelHeight * 0.9
            Frm.TxtCity.Width = panelWidth * 0.6
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (panelHeight - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = Device.PatientPara(PatientNames.City).Value
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write ZipCode
            Frm.PnlZipCode.Left = panelXPos
            Frm.PnlZipCode.Top = panelYPos
            Frm.PnlZipCode.Width = panelWidth
            Frm.PnlZipCode.Height = panelHeight
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * panelWidth
            Frm.LblZipCode.Top = (panelHeight - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)
            Frm.TxtZipCode.Height = panelHeight * 0.9
            Frm.TxtZipCode.Width = panelWidth * 0.6
            Frm.TxtZipCode.Left = 0.37 * panelWidth
            Frm.TxtZipCode.Top = (panelHeight - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = Device.PatientPara(PatientNames.Zip).Value
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write Phone
            Frm.PnlPhone.Left = panelXPos
            Frm.PnlPhone.Top = panelYPos
            Frm.PnlPhone.Width = panelWidth
            Frm.PnlPhone.Height = panelHeight
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * panelWidth
            Frm.LblPhone.Top = (panelHeight - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)
            Frm.TxtPhone.Height = panelHeight * 0.9
            Frm.TxtPhone.Width = panelWidth * 0.6
            Frm.TxtPhone.Left = 0.37 * panelWidth
            Frm.TxtPhone.Top = (panelHeight - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = Device.PatientPara(PatientNames.Phone).Value
            ' The second column starts level with the first row again, at a fixed fraction of the
            ' patient panel width. It reuses panelWidth, so both columns are equally wide.
            panelYPos = Frm.PnlPatID.Top

            panelXPos = 0.5312765957446809 * Frm.PnlPatient.Width
            'write Weight
            Frm.PnlWeight.Left = panelXPos
            Frm.PnlWeight.Top = panelYPos
            Frm.PnlWeight.Width = panelWidth
            Frm.PnlWeight.Height = panelHeight
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * panelWidth
            Frm.LblWeight.Top = (panelHeight - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)
            Frm.TxtWeight.Height = panelHeight * 0.9
            ' The weight and height inputs are only 20% wide. This leaves room for the unit label
            ' at 58% and two unit buttons at 68% and 83%, each 15% wide.
            Frm.TxtWeight.Width = panelWidth * 0.2
            Frm.TxtWeight.Left = 0.37 * panelWidth
            Frm.TxtWeight.Top = (panelHeight - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black
            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * panelWidth
            Frm.LblWeightUnit.Top = (panelHeight - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnKg.Height = panelHeight * 0.9
            Frm.RBtnLb.Height = panelHeight * 0.9
            Frm.RBtnKg.Width = panelWidth * 0.15
            Frm.RBtnLb.Width = panelWidth * 0.15
            Frm.RBtnKg.Left = 0.68 * panelWidth
            Frm.RBtnKg.Top = (panelHeight - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * panelWidth
            Frm.RBtnLb.Top = (panelHeight - Frm.RBtnLb.Height) / 2
            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write Height
            Frm.PnlHeight.Left = panelXPos
            Frm.PnlHeight.Top = panelYPos
            Frm.PnlHeight.Width = panelWidth
            Frm.PnlHeight.Height = panelHeight
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * panelWidth
            Frm.LblHeight.Top = (panelHeight - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)
            Frm.TxtHeight.Height = panelHeight * 0.9
            Frm.TxtHeight.Width = panelWidth * 0.2
            Frm.TxtHeight.Left = 0.37 * panelWidth
            Frm.TxtHeight.Top = (panelHeight - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black
            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * panelWidth
            Frm.LblHeightUnit.Top = (panelHeight - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnCm.Height = panelHeight * 0.9
            Frm.RBtnIn.Height = panelHeight * 0.9
            Frm.RBtnCm.Width = panelWidth * 0.15
            Frm.RBtnIn.Width = panelWidth * 0.15
            Frm.RBtnCm.Left = 0.68 * panelWidth
            Frm.RBtnCm.Top = (panelHeight - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * panelWidth
            Frm.RBtnIn.Top = (panelHeight - Frm.RBtnIn.Height) / 2
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight and UnitHeight choose the display units: 0 means metric and any other
            ' value imperial. The radio buttons and the unit label are set in the same branch so
            ' they agree, and the numbers below are converted to match.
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

            ' Weight is stored as Value scaled by Convert and is shown with one decimal. In
            ' kilograms it is Value / Convert; in pounds it is first multiplied by 2.204623. For
            ' example, Value 750 with Convert 10 shows 75.0 kg or 165.3 lb. A zero weight leaves
            ' the box as it was.
            If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format((2.204623 * Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            End If

            ' Height is shown as the raw stored value when metric. When imperial it is multiplied
            ' by 0.393701 and rounded to a whole inch, so 180 becomes 70.87, shown as 71. A zero
            ' height leaves the box untouched.
            If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    Frm.TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = Device.PatientPara(PatientNames.Height).Value
                End If
            End If
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write BMI
            Frm.PnlBMI.Left = panelXPos
            Frm.PnlBMI.Top = panelYPos
            ' BMI and blood pressure share one row. The BMI panel takes 40% of the column width, a
            ' 2% gap follows, and the blood-pressure panel, placed at 42%, fills the remaining
            ' 58%.
            Frm.PnlBMI.Width = panelWidth * 0.4
            Frm.PnlBMI.Height = panelHeight
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * panelWidth
            Frm.LblBMI.Top = (panelHeight - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)
            Frm.LblBMIValue.AutoSize = True
            ' The BMI value sits just right of its caption. Its position therefore depends on the
            ' caption's AutoSized width for the current language text, which is set just above.
            Frm.LblBMIValue.Left = 0.04 * panelWidth + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (panelHeight - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'write Blood Pressure
            Frm.PnlBP.Left = panelXPos + 0.42 * panelWidth
            Frm.PnlBP.Top = panelYPos
            Frm.PnlBP.Width = panelWidth * 0.58
            Frm.PnlBP.Height = panelHeight
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * panelWidth
            Frm.LblBP.Top = (panelHeight - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)
            Frm.TxtMin.Height = panelHeight * 0.9
            ' Positions inside the blood-pressure panel are fractions of that panel's own width.
            ' The systolic box is at 60%, the slash at 75% and the diastolic box at 80%, each box
            ' 15% wide, so the pair reads systolic / diastolic. A zero value leaves its box as it
            ' was.
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (panelHeight - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black
            If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = Device.PatientPara(PatientNames.BPdias).Value
            End If
            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (panelHeight - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.TxtMax.Height = panelHeight * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (panelHeight - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black
            If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = Device.PatientPara(PatientNames.BPsys).Value
            End If
            ' BMI is computed only when both the weight and the height box hold text and the
            ' stored height is nonzero, which keeps the division away from zero; otherwise the
            ' label keeps its old text. The calculation uses the stored values divided by their
            ' Convert factors, whatever units are displayed. With weight 750 / 10 = 75 and a
            ' height that converts to 1.8, it shows 75 / 3.24 = 23.1.
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim weight As Single = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
                    Dim patientHeight As Single = Device.PatientPara(PatientNames.Height).Value / Device.PatientPara(PatientNames.Height).Convert
                    Frm.LblBMIValue.Text = Format(weight / (patientHeight ^ 2), "0.0")
                End If
            End If
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write Insurance
            Frm.PnlInsurance.Left = panelXPos
            Frm.PnlInsurance.Top = panelYPos
            Frm.PnlInsurance.Width = panelWidth
            Frm.PnlInsurance.Height = panelHeight
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * panelWidth
            Frm.LblInsurance.Top = (panelHeight - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)
            Frm.TxtInsurance.Height = panelHeight * 0.9
            Frm.TxtInsurance.Width = panelWidth * 0.6
            Frm.TxtInsurance.Left = 0.37 * panelWidth
            Frm.TxtInsurance.Top = (panelHeight - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = Device.PatientPara(PatientNames.Insurance).Value
            panelYPos = panelYPos + panelHeight + panelYSpace
            'write GP
            Frm.PnlGP.Left = panelXPos
            Frm.PnlGP.Top = panelYPos
            Frm.PnlGP.Width = panelWidth
            Frm.PnlGP.Height = panelHeight
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * panelWidth
            Frm.LblGP.Top = (panelHeight - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)
            Frm.TxtGP.Height = panelHeight * 0.9
            Frm.TxtGP.Width = panelWidth * 0.6
            Frm.TxtGP.Left = 0.37 * panelWidth
            Frm.TxtGP.Top = (panelHeight - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = Device.PatientPara(PatientNames.Physician).Value
            panelYPos = panelYPos + panelHeight + panelYSpace

            'write heading comment
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' panelXPos still holds the second-column position, so the comment heading and box
            ' land in the right column under the GP row. The box spans three rows plus the two
            ' gaps between them.
            Frm.LblComment.Left = panelXPos + Frm.LblPatient.Left
            Frm.LblComment.Top = panelYPos + 0.02 * Frm.PnlPatient.Height
            'write comment
            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = Device.PatientPara(PatientNames.Comment).Value
            ' panelYPos is advanced before the box is placed, so the box starts one full row below
            ' the heading instead of overlapping it.
            panelYPos = panelYPos + panelHeight + panelYSpace
            Frm.TxtComment.Height = 3 * panelHeight + 2 * panelYSpace
            Frm.TxtComment.Width = panelWidth
            Frm.TxtComment.Left = panelXPos
            Frm.TxtComment.Top = panelYPos
            Frm.TxtComment.Multiline = True
            'write buttons
            panelYPos = panelYPos + Frm.TxtComment.Height + panelYSpace * 2
            ' LblTest serves only as a measuring label. It receives each button caption in turn,
            ' and the wider of the two widths is kept. Both buttons then get 2.5 times that width,
            ' so both captions fit and the buttons stay the same size.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            Dim bottonWidth As Integer = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(37)
            If bottonWidth < Frm.LblTest.Width Then bottonWidth = Frm.LblTest.Width
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)
            Frm.BtnReset.Width = bottonWidth * 2.5
            Frm.BtnAccept.Width = bottonWidth * 2.5
            Frm.BtnReset.Height = panelHeight
            Frm.BtnAccept.Height = panelHeight
            Frm.BtnReset.Top = panelYPos
            Frm.BtnAccept.Top = panelYPos
            ' Accept is right-aligned with the comment box. Reset starts two button widths further
            ' left, which leaves a gap of one button width between the two buttons.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width
            ' The patient panel's height is now fitted to its content: the bottom of the buttons
            ' plus a margin equal to the heading's top offset. The display panel's height and top
            ' are derived from this value, so it must be set before them.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            'define displaygraphic
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            'set width and height
            Frm.PnlDisplay.Width = width * 0.6
            ' The display panel fills what is left of 90% of the form height after the patient
            ' panel, and starts 3% of the height below it. On an 800-high form with a 500-high
            ' patient panel, that leaves 720 − 500 = 220.
            Frm.PnlDisplay.Height = height * 0.9 - Frm.PnlPatient.Height
            'set position
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * height 'three prozent from the top
            Frm.PnlDisplay.Left = width * 0.04 'four prozent from the left
            Frm.PnlDisplay.Parent = Frm

            'define displaygraphic
            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            'set width and height
            Frm.PnlCharacter.Width = width * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            'set position
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' PnlCharacter is 30% wide and sits right of the display panel. Its left edge is 8% +
            ' 60% of the width, four percent past the display panel's right edge at 4% + 60%. It
            ' shares the display panel's top and height.
            Frm.PnlCharacter.Left = width * 0.08 + width * 0.6
            Frm.PnlCharacter.Parent = Frm

            'write heading display
            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            'write shape
            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top

            ' panelXPos still held the second-column position from the patient panel. It is reset
            ' to the left margin, and panelYPos to the first row's top, before the display rows
            ' are placed.
            panelXPos = 0.01 * Frm.PnlPatient.Width
            panelYPos = Frm.PnlPatID.Top
            ' Rows in the lower panels are recomputed from the display panel. The height below the
            ' first row's top is split into six slots, 95% row and 5% gap. A display 220 high with
            ' a top of 43 leaves 177, or 29.5 per slot, so rows become 28 high with gaps of 1.
            panelHeight = 0.95 * (Frm.PnlDisplay.Height - panelYPos) / 6
            panelYSpace = 0.05 * (Frm.PnlDisplay.Height - panelYPos) / 6
            'write Blower
            Frm.PnlBlower.Left = panelXPos
            Frm.PnlBlower.Top = panelYPos
            Frm.PnlBlower.Width = panelWidth
            ' The blower panel spans three rows plus two gaps, so it matches the height of three
            ' stacked rows on its right. Its icon, caption and switch are centered in its first
            ' row only.
            Frm.PnlBlower.Height = 3 * panelHeight + 2 * panelYSpace
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Icons are square, 40% of a row high, and placed at 5% of the column width. Captions
            ' start at 10%, so they sit just right of the icon; the rows further down repeat this.
            Frm.PicBlower.Width = panelHeight / 2.5
            Frm.PicBlower.Height = panelHeight / 2.5
            Frm.PicBlower.Left = 0.05 * panelWidth
            Frm.PicBlower.Top = (panelHeight - Frm.PicBlower.Height) / 2
            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * panelWidth
            Frm.LblBlower.Top = (panelHeight - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)

            'make on/off button
            Dim uLbl As New System.Windows.Forms.Label
            uLbl.AutoSize = True
            uLbl.Font = FontNormal
            uLbl.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            ' A throwaway label in FontNormal measures the height of the on/off caption. If 70% of
            ' a row is shorter than that text, the button grows slightly to 71% and is placed 7.5%
            ' of a row from the top. Otherwise it is 70% tall and centered vertically.
            If (0.7 * panelHeight) < uLbl.Height Then
                Frm.BtnOnoff.Height = 0.71 * panelHeight
                Frm.BtnOnoff.Top = 0.15 * panelHeight / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * panelHeight
                Frm.BtnOnoff.Top = (panelHeight - Frm.BtnOnoff.Height) / 2
            End If
            Frm.BtnOnoff.Width = 0.3 * panelWidth
            ' The switch is 30% of the column wide and right-aligned at 98% of it.
            Frm.BtnOnoff.Left = 0.98 * panelWidth - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            panelYPos = panelYPos + panelYSpace + panelHeight
            'write Pressure
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * panelWidth
            ' The pressure caption and its unit are placed near the bottom of the three-row blower
            ' panel, 1.1 caption heights above three row heights.
            Frm.LblPressure.Top = panelHeight * 3 - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)
            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * panelWidth
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            Dim PWidth As Long 'Parameter for the width of one PnlPressure Graphic
            Dim PHeight As Long 'Parameter for the height of one PnlPressure Graphic
            Dim Dis As Long 'Parameter for the distance of the PnlPressure Graphics
            Dim SPressure As Integer 'Parameter for the start of the first pressure Pnl
            ' Bar width is one fiftieth of 70% of the column width. Separators and inter-pair gaps
            ' are 2 wide. With panelWidth 400, 0.7 × 400 = 280 and 280 / 50 = 5.6, which rounds to
            ' 6 on assignment to Long.
            PWidth = CInt(0.7 * panelWidth) / 50
            PHeight = 2
            Dis = 1

            'Definition Display Pressure
            If Not Frm.IsInitialized Then
                'Definition first Pressure line
                'set background color
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                'set top and bottom
                Frm.PnlBack.Top = 1.3 * panelHeight
                ' This block runs only while Frm.IsInitialized is False, because it creates
                ' controls that would pile up on each layout. PnlBack, the strip's background, is
                ' one row high and starts 1.3 rows down. It is as wide as 50 bars plus 26
                ' separator widths, which with PWidth 6 is 300 + 52 = 352.
                Frm.PnlBack.Height = panelHeight
                'set width and height
                Frm.PnlBack.Width = PWidth * 50 + PHeight * 26
                Frm.PnlBack.Left = 0.1 * panelWidth
                'set background color
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                'set width and height
                Frm.PnlColor.Top = 0
                ' PnlColor is a thin strip across the top of PnlBack, 10% of a row tall. The
                ' separators added to it are a full row tall, so only their part inside this strip
                ' is visible.
                Frm.PnlColor.Height = 0.1 * panelHeight
                Frm.PnlColor.Width = PWidth * 50 + PHeight * 26
                Frm.PnlColor.Left = 0
                'set Parent
                Frm.PnlColor.Parent = Frm.PnlBack
                'if old array exsines then remove it from the screen
                If Not PnlPressureBack Is Nothing Then
                    ' Panels from an earlier array are detached from PnlColor, last index first,
                    ' before a new array replaces the reference. Without this, the old separators
                    ' would remain as children of the strip.
                    If PnlPressureBack.Count > 0 Then
                        For i = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next
                    End If
                End If
                PnlPressureBack = New PnlArray(Frm)
                Dim DisVert As Integer
                ' The 24 separators are spaced DisVert = 2 + 2 × PWidth apart, the width of one
                ' bar pair plus one gap. With PWidth 6 they start at 14, 28 and so on up to 336,
                ' and each one fills the gap between two bar pairs.
                DisVert = PHeight + 2 * PWidth
                For i = 0 To 23
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))
                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = panelHeight
                    PnlPressureBack(i).Left = DisVert + i * DisVert
                    PnlPressureBack(i).Width = PHeight
                    PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next

                'if old array exsines then remove it from the screen
                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For i = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)
                SPressure = 0
                ' Bars are added to PnlBack, each starting 15% down and 80% of a row tall.
                ' SPressure grows by 2 before every even index, so bars come in adjacent pairs
                ' with a 2-pixel gap between pairs. With PWidth 6 the lefts are 2, 8, 16, 22, 30,
                ' 36 and so on.
                For i = 0 To 50
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))
                    PnlPressureBar(i).Top = 0.15 * panelHeight
                    PnlPressureBar(i).Height = 0.8 * panelHeight
                    PnlPressureBar(i).Width = PWidth
                    If i Mod 2 = 0 Then SPressure = SPressure + PHeight
                    PnlPressureBar(i).Left = i * PWidth + SPressure
                    PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next
                'Definition of the description on the sides
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "12"
                Frm.LblEndPress.Text = "25"

                Frm.LblFirstPress.Top = 1.4 * panelHeight - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = 1.4 * panelHeight - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = 1.4 * panelHeight - Frm.LblFirstPress.Height
                Frm.LblFirstPress.Left = 0.1 * panelWidth - Frm.LblFirstPress.Width * 0.5
                Frm.LblMiddlePress.Left = 0.1 * panelWidth + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5 - 0.5 * PWidth
                Frm.LblEndPress.Left = 0.1 * panelWidth + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5
            End If

            panelYPos = Frm.PnlPatID.Top
            ' The right-hand stack of therapy, soft start, leakage and automatic rows starts one
            ' margin right of the blower panel. Its width is the display width minus three margins
            ' and one column width. Its rows advance by panelHeight + panelYSpace, as on the left.
            Frm.PnlTherapy.Left = 2 * panelXPos + Frm.PnlBlower.Width
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - 3 * panelXPos - panelWidth
            Frm.PnlTherapy.Height = panelHeight
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicTherapy.Width = panelHeight / 2.5
            Frm.PicTherapy.Height = panelHeight / 2.5
            Frm.PicTherapy.Left = 0.05 * panelWidth
            Frm.PicTherapy.Top = (panelHeight - Frm.PicTherapy.Height) / 2
            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * panelWidth
            Frm.LblTherapy.Top = (panelHeight - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30) '"Betriebsart"
            Frm.PnlTherapy.Visible = True

            'write Soft Start
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlSoftstart.Left = 2 * panelXPos + Frm.PnlBlower.Width
            Frm.PnlSoftstart.Top = panelYPos
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - 3 * panelXPos - panelWidth
            Frm.PnlSoftstart.Height = panelHeight
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicSoftstart.Width = panelHeight / 2.5
            Frm.PicSoftstart.Height = panelHeight / 2.5
            Frm.PicSoftstart.Left = 0.05 * panelWidth
            Frm.PicSoftstart.Top = (panelHeight - Frm.PicSoftstart.Height) / 2
            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = 0.1 * panelWidth
            Frm.LblSoftstart.Top = (panelHeight - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31) '"Soft Start"
            Frm.PnlSoftstart.Visible = True
            ' The mask-test panel is hidden; the soft-start row occupies the slot below therapy.
            Frm.PnlMasktest.Visible = False

            'write Air Leakage
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlLeakage.Left = 2 * panelXPos + Frm.PnlBlower.Width
            Frm.PnlLeakage.Top = panelYPos
            Frm.PnlLeakage.Width = Frm.PnlDisplay.Width - 3 * panelXPos - panelWidth
            Frm.PnlLeakage.Height = panelHeight
            Frm.PnlLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicLeakage.Width = panelHeight / 2.5
            Frm.PicLeakage.Height = panelHeight / 2.5
            Frm.PicLeakage.Left = 0.05 * panelWidth
            Frm.PicLeakage.Top = (panelHeight - Frm.PicLeakage.Height) / 2
            Frm.LblLeakage.AutoSize = True
            Frm.LblLeakage.Left = 0.1 * panelWidth
            Frm.LblLeakage.Top = (panelHeight - Frm.LblLeakage.Height) / 2
            Frm.LblLeakage.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLeakage.Text = PRFrmMain.DataLng(25) '"Air Leakage"
            Frm.PnlLeakage.Visible = True

            'write Automatic
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlAutomatic.Left = 2 * panelXPos + Frm.PnlBlower.Width
            Frm.PnlAutomatic.Top = panelYPos
            Frm.PnlAutomatic.Width = Frm.PnlDisplay.Width - 3 * panelXPos - panelWidth
            Frm.PnlAutomatic.Height = panelHeight
            Frm.PnlAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicAutomatic.Width = panelHeight / 2.5
            Frm.PicAutomatic.Height = panelHeight / 2.5
            Frm.PicAutomatic.Left = 0.05 * panelWidth
            Frm.PicAutomatic.Top = (panelHeight - Frm.PicAutomatic.Height) / 2
            Frm.LblAutomatic.AutoSize = True
            Frm.LblAutomatic.Left = 0.1 * panelWidth
            Frm.LblAutomatic.Top = (panelHeight - Frm.LblAutomatic.Height) / 2
            Frm.LblAutomatic.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblAutomatic.Text = PRFrmMain.PatLng(39)
            Frm.PnlAutomatic.Visible = True

            'write Mode
            panelYPos = Frm.PnlPatID.Top + panelYSpace + Frm.PnlBlower.Height
            ' The mode-value row goes directly under the blower panel: the first row's top plus
            ' the blower height plus one gap. PnlDisplay1 is hidden, and the value label is
            ' emptied here rather than filled.
            Frm.PnlDisplay1.Visible = False
            Frm.PnlDisplay2.Left = panelXPos
            Frm.PnlDisplay2.Top = panelYPos
            Frm.PnlDisplay2.Width = panelWidth
            Frm.PnlDisplay2.Height = panelHeight
            Frm.PnlDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.AutoSize = True
            Frm.LblDisplay2.Left = 0.1 * panelWidth
            Frm.LblDisplay2.Top = (panelHeight - Frm.LblDisplay2.Height) / 2
            Frm.LblDisplay2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplay2.Text = PRFrmMain.PatLng(40)
            Frm.LblDisplayValue2.AutoSize = True
            Frm.LblDisplayValue2.Left = 0.4 * panelWidth
            Frm.LblDisplayValue2.Top = (panelHeight - Frm.LblDisplayValue2.Height) / 2
            Frm.LblDisplayValue2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblDisplayValue2.Text = ""
            Frm.PnlDisplay2.Visible = True

            panelXPos = 0.01 * Frm.PnlPatient.Width
            panelYPos = Frm.PnlPatID.Top
            ' A second stack of five rows (mode, start pressure, minimum pressure, serial number,
            ' software version) starts again at the first row's top. Each row is 65% of the column
            ' width, with values at 45%. The maximum-pressure row is hidden.
            Frm.PnlMode.Left = panelXPos
            Frm.PnlMode.Top = panelYPos
            Frm.PnlMode.Width = panelWidth * 0.65
            Frm.PnlMode.Height = panelHeight
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * panelWidth
            Frm.LblMode.Top = (panelHeight - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)
            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * panelWidth
            Frm.LblModeValue.Top = (panelHeight - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The mode text comes from the DeviceMode entry for the device's current Mode value,
            ' not from a language table.
            Frm.LblModeValue.Text = DeviceMode.getMode(Device.DevicePara(ParaNames.Mode).Value).DisplayValue
            Frm.PnlMaxPressure.Visible = False

            'write StartPressure
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlStartPressure.Left = panelXPos
            Frm.PnlStartPressure.Top = panelYPos
            Frm.PnlStartPressure.Width = panelWidth * 0.65
            Frm.PnlStartPressure.Height = panelHeight
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
            Frm.LblStartPressure.Left = 0.02 * panelWidth
            Frm.LblStartPressure.Top = (panelHeight - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * panelWidth
            Frm.LblStartPressureValue.Top = (panelHeight - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Pressures are shown as Value / VStep + ConvertAdd, followed by a space and the unit.
            ' Because & binds more loosely than +, the sum is formed first. With the VStep of 10
            ' set in DefStructPara, a stored 160 shows as 16 plus ConvertAdd. WriteValuesOfView
            ' repeats this formula, so a change here must be made there too.
            Frm.LblStartPressureValue.Text = ((Device.DevicePara(ParaNames.PressureInsp).Value / Device.DevicePara(ParaNames.PressureInsp).VStep) + _
                Device.DevicePara(ParaNames.PressureInsp).ConvertAdd & " " & Device.DevicePara(ParaNames.PressureInsp).Unit)

            'write MinPressure
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlMinPressure.Left = panelXPos
            Frm.PnlMinPressure.Top = panelYPos
            Frm.PnlMinPressure.Width = panelWidth * 0.65
            Frm.PnlMinPressure.Height = panelHeight
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
            Frm.LblMinPressure.Left = 0.02 * panelWidth
            Frm.LblMinPressure.Top = (panelHeight - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * panelWidth
            Frm.LblMinPressureValue.Top = (panelHeight - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMinPressureValue.Text = ((Device.DevicePara(ParaNames.PressureExsp).Value / Device.DevicePara(ParaNames.PressureExsp).VStep) + _
                Device.DevicePara(ParaNames.PressureExsp).ConvertAdd & " " & Device.DevicePara(ParaNames.PressureExsp).Unit)

            'write SerioalNumber
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlSN.Left = panelXPos
            Frm.PnlSN.Top = panelYPos
            Frm.PnlSN.Width = panelWidth * 0.65
            Frm.PnlSN.Height = panelHeight
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * panelWidth
            Frm.LblSN.Top = (panelHeight - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)
            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * panelWidth
            Frm.LblSNValue.Top = (panelHeight - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Only the first 16 characters of the serial number are shown; shorter values are
            ' shown whole.
            Frm.LblSNValue.Text = Strings.Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16)
            'write Software Version
            panelYPos = panelYPos + panelYSpace + panelHeight
            Frm.PnlSVersion.Left = panelXPos
            Frm.PnlSVersion.Top = panelYPos
            Frm.PnlSVersion.Width = panelWidth * 0.65
            Frm.PnlSVersion.Height = panelHeight
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * panelWidth
            Frm.LblSVersion.Top = (panelHeight - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * panelWidth
            Frm.LblSVersionValue.Top = (panelHeight - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version Single is split into its integer part and three digits taken from the
            ' fraction. For example, 7.25 gives 7 and 250 and is shown as 7.250.
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True

            ' Reached only after every step above has succeeded. If an exception skips this line,
            ' the flag stays False and the next call rebuilds the pressure strip.
            Frm.IsInitialized = True
        Catch ex As Exception
            ' Errors are reported only when Debugvar is set. Otherwise they are swallowed, and the
            ' form keeps whatever layout was applied before the failure.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function

    ''' <summary>
    ''' Takes the base popup layout and then decides whether the trigger row is visible. It
    ''' initializes and colors that row's combo box only when the row is shown.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' The flag is held False for the whole call and set True after the Try. It therefore ends
        ' True even when the layout threw.
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)

            ' Control listeners are removed before any control is changed and registered again in
            ' Finally, so they return even if an exception is thrown. The combo-box setup below
            ' therefore runs with no listener attached.
            Frm.unregisterCtrlListener()
            'Display Trigger
            If 7.1F <= PrSWVersion And PrSWVersion <= 7.9F Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                ' Set Labeltext
                Frm.LblPress5.Text = PRFrmMain.DeviceLng(49)

                'Init Trigger Combobox
                ObdeRa.gui.ViewUtils.initParameterControl(Frm.CboPress5, Device.DevicePara(ParaNames.Trigger), False)

                'Color the combo Box
                ObdeRa.gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.Trigger)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
            End If

            ' Runs after the trigger row's visibility has been settled, in either branch.
            Frm.alignControls()

        Catch ex As Exception
            If Debugvar Then ErrorMessage("error while design view of FrmParameter " & ex.StackTrace, "BiLevelST25")
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Starts from the base parameter table and then overrides selected entries. These assignments
    ''' come after MyBase.DefStructPara so that they take precedence over it.
    ''' </summary>
    Public Overrides Function DefStructPara()
        MyBase.DefStructPara()
        Device.DevicePara(ParaNames.MaskAlarmPress).Convert = 5
        ' The Language parameter is marked Factory only for software older than 7.1, read from the
        ' current device in DeviceModel. The popup compares PrSWVersion instead.
        If DeviceModel.getInstance().CurrentDevice.SoftwareVersion < 7.1F Then
            Device.DevicePara(ParaNames.Language).Factory = True
        Else
            Device.DevicePara(ParaNames.Language).Factory = False
        End If
        ' Inspiratory pressure ranges from 50 to 250 in steps of 10, with default, saved and
        ' current value all 160. Through the Value / VStep display these read as 5 to 25 and 16,
        ' plus ConvertAdd.
        Device.DevicePara(ParaNames.PressureInsp).Min = 50
        Device.DevicePara(ParaNames.PressureInsp).Max = 250
        Device.DevicePara(ParaNames.PressureInsp).VStep = 10
        Device.DevicePara(ParaNames.PressureInsp).Def = 160
        Device.DevicePara(ParaNames.PressureInsp).Saved = 160
        Device.DevicePara(ParaNames.PressureInsp).Value = 160
        ' Expiratory pressure gets the same range and step; its default, saved and current values
        ' are not changed here.
        Device.DevicePara(ParaNames.PressureExsp).Min = 50
        Device.DevicePara(ParaNames.PressureExsp).Max = 250
        Device.DevicePara(ParaNames.PressureExsp).VStep = 10
        ' InspirationPerCent defaults to 40, and BlockTMode is set to 0 in its default, saved and
        ' current value alike.
        Device.DevicePara(ParaNames.InspirationPerCent).Def = 40
        Device.DevicePara(ParaNames.BlockTMode).Def = 0
        Device.DevicePara(ParaNames.BlockTMode).Saved = 0
        Device.DevicePara(ParaNames.BlockTMode).Value = 0
    End Function

    ''' <summary>
    ''' Redraws the axes, numbers and grid for the curve selected on the settings form. Grid lines
    ''' go into the canvas image through g, whose origin is the image's top-left corner. Numbers and
    ''' units go onto PnlGraphic, where the image sits at PicLeft, PicTop. That is why grid code
    ''' subtracts PicTop or PicLeft and label code adds them.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()
        Dim Graph As Integer 'identify the graphic of the window
        Dim g As Graphics 'Variable for graphic creation
        Dim Font As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim LineColor As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Try
            Font.Dispose()
            Font = FontNormal
            ' SelectedCurveIndex 1 to 4 selects pressure, respiration, soft start or mask alarm.
            ' Any other index leaves the title unchanged and draws no axes, although the canvas
            ' and panel are still cleared.
            Dim settingsFrm As FrmSettings = prFrmSettings
            'define current graphic window
            Graph = settingsFrm.SelectedCurveIndex
            'first of all make a title
            Select Case Graph
                Case 1
                    settingsFrm.LblGraphic.Text = settingsFrm.LblPressure.Text
                Case 2
                    settingsFrm.LblGraphic.Text = settingsFrm.LblRespiration.Text
                Case 3
                    settingsFrm.LblGraphic.Text = settingsFrm.LblSoftstart.Text
                Case 4
                    settingsFrm.LblGraphic.Text = settingsFrm.LblMaskAlarm.Text
            End Select
            'initialise graphic variable
            'Graphic initialisieren
            If settingsFrm.PicDrawCanvas.Image Is Nothing Then Exit Sub
            ' The method has returned before this point if the canvas has no Image, so no Graphics
            ' is created then; Finally still disposes LineColor.
            g = Graphics.FromImage(settingsFrm.PicDrawCanvas.Image)
            'make graphic panel
            If Not settingsFrm.GraPnlGraphic Is Nothing Then settingsFrm.GraPnlGraphic.Dispose()
            ' The previous panel Graphics is disposed before a new one is made and kept on the
            ' form. Text drawn through CreateGraphics is not retained by the control and
            ' disappears when the panel repaints.
            settingsFrm.GraPnlGraphic = settingsFrm.PnlGraphic.CreateGraphics
            'clear grahic panel
            settingsFrm.GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
            'clear diagramm
            g.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

            Dim MaxP As Integer 'Parameter for maximal pressure
            Dim LineCol As Integer 'Parameter for the change from a black to a grey line in the +p part


            ' MaxP is the top of the pressure scale in display units: Max / Convert + ConvertAdd,
            ' rounded to Integer. For example, Max 250, Convert 10 and ConvertAdd 0 give 25.
            MaxP = Device.DevicePara(ParaNames.PressureInsp).Max / Device.DevicePara(ParaNames.PressureInsp).Convert + Device.DevicePara(ParaNames.PressureInsp).ConvertAdd

            ' LineCol sets the spacing of labels on the pressure axis: every 5th unit when MaxP is
            ' a multiple of 5, every 3rd when it is a multiple of 3, and every 5th otherwise. MaxP
            ' 25 labels 25, 20, …, 0; MaxP 24 labels 24, 21, …, 0; MaxP 26 labels 26, 21, …, 1.
            If MaxP Mod 5 = 0 Then
                LineCol = 5
            ElseIf MaxP Mod 3 = 0 Then
                LineCol = 3
            Else
                LineCol = 5
            End If

            Select Case Graph
                Case 1 'Pressure
                    'calculate parameter
                    settingsFrm.StepY = settingsFrm.PicHeight / MaxP
                    settingsFrm.StepX = settingsFrm.PicWidth / 20

                    'write text on top and on the left before the pic
                    'draw vertical numbers with description the top
                    'set position
                    Dim xPos As Single = 0
                    Dim yPos As Single = settingsFrm.LblGraphic.Top + settingsFrm.LblGraphic.Height
                    settingsFrm.LblTest.Text = "hPa"
                    Brush.Color = Color.Black
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos, yPos)
                    'draw vertical lines and numbers right of pic
                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop
                    'write vertical names left of pic and draw pic-lines
                    LineColor.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    ' Labels run from MaxP at the top (i = 0) down to 0 at the bottom. Each is
                    ' shifted left by LblTest's width for that text, so it ends at the image's
                    ' left edge, and up by half its height, so it centers on its line. Grid lines
                    ' skip i = 0 and i = MaxP, the image's top and bottom edges.
                    For i As Integer = 0 To MaxP
                        settingsFrm.LblTest.Text = (MaxP - i)
                        yPos = settingsFrm.PicTop + i * settingsFrm.StepY
                        If i Mod LineCol = 0 Then settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width, yPos - settingsFrm.LblTest.Height / 2)
                        If Not i = 0 And Not i = MaxP Then g.DrawLine(LineColor, 0, yPos - settingsFrm.PicTop, settingsFrm.PicWidth, yPos - settingsFrm.PicTop)
                    Next
                    'draw horicontal numbers with description under the pic
                    'set position for numbers behind the pic
                    settingsFrm.LblTest.Text = "s"
                    xPos = settingsFrm.PicLeft + settingsFrm.PicWidth
                    yPos = settingsFrm.PicTop + settingsFrm.PicHeight
                    Brush.Color = Color.Black
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos, yPos)
                    'draw horicontal lines and numbers under pic
                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop
                    'write numbers and draw pic-lines
                    LineColor.Color = ColorTranslator.FromOle(COLOR_FONT)
                    ' Dark lines at steps 3, 9, 13 and 19 bound two separate time windows. The
                    ' loops below add lines at 5 and 7 and at 15 and 17, and label the windows.
                    ' From step 3 rightward the labels read 0.0, 0.5, 1.0, 1.5; from step 13
                    ' rightward they read 1.5, 1.0, 0.5, 0.0, so the second window counts down.
                    xPos = 3 * settingsFrm.StepX
                    g.DrawLine(LineColor, xPos, 0, xPos, settingsFrm.PicHeight)
                    xPos = 9 * settingsFrm.StepX
                    g.DrawLine(LineColor, xPos, 0, xPos, settingsFrm.PicHeight)
                    xPos = 13 * settingsFrm.StepX
                    g.DrawLine(LineColor, xPos, 0, xPos, settingsFrm.PicHeight)
                    xPos = 19 * settingsFrm.StepX
                    g.DrawLine(LineColor, xPos, 0, xPos, settingsFrm.PicHeight)
                    xPos = 13 * settingsFrm.StepX
                    For i As Integer = 0 To 3
                        If Not i = 0 And Not i = 3 Then g.DrawLine(LineColor, xPos + 2 * i * settingsFrm.StepX, 0, xPos + 2 * i * settingsFrm.StepX, settingsFrm.PicHeight)
                        settingsFrm.LblTest.Text = Format(((3 - i) * 0.5), "0.0")
                        settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos + settingsFrm.PicLeft + (2 * i) * settingsFrm.StepX - settingsFrm.LblTest.Width / 2, yPos + settingsFrm.PicHeight)
                    Next
                    xPos = 3 * settingsFrm.StepX
                    For i As Integer = 0 To 3
                        If Not i = 0 And Not i = 3 Then g.DrawLine(LineColor, xPos + 2 * i * settingsFrm.StepX, 0, xPos + 2 * i * settingsFrm.StepX, settingsFrm.PicHeight)
                        settingsFrm.LblTest.Text = Format(((i) * 0.5), "0.0")
                        settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos + settingsFrm.PicLeft + (2 * i) * settingsFrm.StepX - settingsFrm.LblTest.Width / 2, yPos + settingsFrm.PicHeight)
                    Next

                    ' CType hands the auxiliary pictures' images to the form's bitmap slots. It
                    ' throws if an image is not a Bitmap, and the Catch below absorbs that.
                    settingsFrm.VerBitmap1 = CType(settingsFrm.PicAux1.Image, Bitmap)
                    settingsFrm.VerBitmap2 = CType(settingsFrm.PicAux1.Image, Bitmap)
                    settingsFrm.HorBitmap1 = CType(settingsFrm.PicAux4.Image, Bitmap)
                    settingsFrm.HorBitmap2 = CType(settingsFrm.PicAux4.Image, Bitmap)
                Case 2 'Respiration Rate
                    'calculate parameter
                    settingsFrm.StepY = settingsFrm.PicHeight / MaxP
                    ' The respiration curve uses the same pressure axis as the pressure curve, but
                    ' across seven horizontal steps with a % unit.
                    settingsFrm.StepX = settingsFrm.PicWidth / 7

                    'write text on top and on the left before the pic
                    'draw vertical numbers with description the top
                    'set position
                    Dim xPos As Single = 0
                    Dim yPos As Single = settingsFrm.LblGraphic.Top + settingsFrm.LblGraphic.Height
                    settingsFrm.LblTest.Text = "hPa"
                    Brush.Color = Color.Black
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos, yPos)
                    'draw vertical lines and numbers right of pic
                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop
                    'write vertical names left of pic and draw pic-lines
                    LineColor.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    ' Same pressure labels and interior grid lines as the pressure curve, with the
                    ' same LineCol spacing.
                    For i As Integer = 0 To MaxP
                        settingsFrm.LblTest.Text = (MaxP - i)
                        yPos = settingsFrm.PicTop + i * settingsFrm.StepY
                        If i Mod LineCol = 0 Then settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width, yPos - settingsFrm.LblTest.Height / 2)
                        If Not i = 0 And Not i = MaxP Then g.DrawLine(LineColor, 0, yPos - settingsFrm.PicTop, settingsFrm.PicWidth, yPos - settingsFrm.PicTop)
                    Next
                    'draw horicontal numbers with description under the pic
                    'set position for numbers behind the pic
                    settingsFrm.LblTest.Text = "%"
                    xPos = settingsFrm.PicLeft + settingsFrm.PicWidth
                    yPos = settingsFrm.PicTop + settingsFrm.PicHeight
                    Brush.Color = Color.Black
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos, yPos)
                    'draw horicontal lines and numbers under pic
                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop
                    'write numbers and draw pic-lines
                    LineColor.Color = ColorTranslator.FromOle(COLOR_FONT)
                    For i As Integer = 1 To 6
                        xPos = i * settingsFrm.StepX
                        g.DrawLine(LineColor, xPos, 0, xPos, settingsFrm.PicHeight)
                        ' The label at step i is 20 × (i − 1), so step 1 shows 0 and step 6 shows
                        ' 100.
                        settingsFrm.LblTest.Text = (20 * (i - 1))
                        settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos + settingsFrm.PicLeft - settingsFrm.LblTest.Width / 2, yPos + settingsFrm.PicHeight)
                    Next
                    settingsFrm.HorBitmap1 = CType(settingsFrm.PicAux4.Image, Bitmap)
                Case 3 'Softstart
                    'calculate parameter
                    settingsFrm.StepY = settingsFrm.PicHeight / MaxP
                    ' The soft-start curve keeps the pressure axis over twenty horizontal steps.
                    ' Its time axis is split at step 10 into seconds on the left, in red, and
                    ' minutes on the right, in black.
                    settingsFrm.StepX = settingsFrm.PicWidth / 20

                    'write text on top and on the left before the pic
                    'draw vertical numbers with description the top
                    'set position
                    Dim xPos As Single = 0
                    Dim yPos As Single = settingsFrm.LblGraphic.Top + settingsFrm.LblGraphic.Height
                    settingsFrm.LblTest.Text = "hPa"
                    Brush.Color = Color.Black
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos, yPos)
                    'draw vertical lines and numbers right of pic
                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop
                    'write vertical names left of pic and draw pic-lines
                    LineColor.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                    For i As Integer = 0 To MaxP
                        settingsFrm.LblTest.Text = (MaxP - i)
                        yPos = settingsFrm.PicTop + i * settingsFrm.StepY
                        If i Mod LineCol = 0 Then settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width, yPos - settingsFrm.LblTest.Height / 2)
                        If Not i = 0 And Not i = MaxP Then g.DrawLine(LineColor, 0, yPos - settingsFrm.PicTop, settingsFrm.PicWidth, yPos - settingsFrm.PicTop)
                    Next
                    'draw the zero line
                    Dim ZeroLine As Integer
                    ' The black reference line is drawn at the row for the minimum inspiratory
                    ' pressure: its distance from the top is MaxP minus that minimum in display
                    ' units. With Min 50, Convert 10, ConvertAdd 0 and MaxP 25, it lies 25 − 5 =
                    ' 20 steps down, on the row labeled 5.
                    ZeroLine = MaxP - (Device.DevicePara(ParaNames.PressureInsp).Min / Device.DevicePara(ParaNames.PressureInsp).Convert + Device.DevicePara(ParaNames.PressureInsp).ConvertAdd)
                    LineColor.Color = Color.Black
                    g.DrawLine(LineColor, 0, settingsFrm.StepY * ZeroLine, settingsFrm.PicWidth, settingsFrm.StepY * ZeroLine)

                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop + settingsFrm.PicHeight
                    Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                    'write sec.
                    settingsFrm.LblTest.Text = "sec."
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos, yPos)
                    Brush.Color = Color.Black
                    settingsFrm.LblTest.Text = "min."
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos + settingsFrm.PicWidth - settingsFrm.LblTest.Width, yPos)
                    For i As Integer = 1 To 19
                        xPos = settingsFrm.PicLeft + i * settingsFrm.StepX
                        ' The even steps 4, 6 and 8 show −60, −40 and −20 in red; step 10 shows 0;
                        ' the even steps 12, 14 and 16 show 20, 40 and 60 in black. Every other
                        ' step gets a line but no number.
                        If i < 10 And i >= 4 And i Mod 2 = 0 Then
                            settingsFrm.LblTest.Text = ((0 - (10 - i)) * 10)
                            Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                            settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width / 2, yPos)
                        ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                            settingsFrm.LblTest.Text = ((i - 10) * 10)
                            Brush.Color = Color.Black
                            settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width / 2, yPos)
                        ElseIf i = 10 Then
                            settingsFrm.LblTest.Text = 0
                            Brush.Color = Color.Black
                            settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width / 2, yPos)
                        End If
                        ' Step 10 separates the two time scales and gets a black line; every other
                        ' step gets a line in COLOR_FONT.
                        If i = 10 Then
                            LineColor.Color = Color.Black
                        Else
                            LineColor.Color = ColorTranslator.FromOle(COLOR_FONT)
                        End If

                        g.DrawLine(LineColor, xPos - settingsFrm.PicLeft, 0, xPos - settingsFrm.PicLeft, settingsFrm.PicHeight)

                    Next
                    settingsFrm.HorBitmap1 = CType(settingsFrm.PicAux4.Image, Bitmap)
                    settingsFrm.HorBitmap2 = CType(settingsFrm.PicAux4.Image, Bitmap)
                Case 4 'mask Alarm
                    'calculate parameter
                    settingsFrm.StepX = settingsFrm.PicWidth / 14
                    settingsFrm.StepY = settingsFrm.PicHeight / 12

                    'write vertical numbers left of the pic
                    Dim xPos As Single = settingsFrm.PicLeft
                    Dim yPos As Single = settingsFrm.PicTop

                    ' Rows are counted upward from the bottom edge. Odd rows are labeled i × 2 −
                    ' 12, giving −10, −6, −2, 2, 6 and 10 for i = 1, 3, …, 11. The middle row, i =
                    ' 6, gets a red line and every other row a background-colored one.
                    For i As Integer = 1 To 11
                        yPos = settingsFrm.PicTop + settingsFrm.PicHeight - i * settingsFrm.StepY
                        If i Mod 2 = 1 Then
                            settingsFrm.LblTest.Text = (i * 2 - 12)
                            settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width, yPos - settingsFrm.LblTest.Height / 2)
                        End If
                        If i = 6 Then
                            LineColor.Color = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            LineColor.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        End If
                        g.DrawLine(LineColor, 0, yPos - settingsFrm.PicTop, settingsFrm.PicWidth, yPos - settingsFrm.PicTop)
                    Next

                    xPos = settingsFrm.PicLeft
                    yPos = settingsFrm.PicTop + settingsFrm.PicHeight
                    Brush.Color = Color.Black
                    settingsFrm.LblTest.Text = "sec."
                    settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos + settingsFrm.PicWidth - settingsFrm.LblTest.Width, yPos)

                    LineColor.Color = ColorTranslator.FromOle(COLOR_FONT)
                    ' Even steps below 14 are labeled i × 5, giving 0, 10, …, 60. Lines are drawn
                    ' only for steps 1 to 12.
                    For i As Integer = 0 To 14
                        xPos = settingsFrm.PicLeft + i * settingsFrm.StepX
                        If i < 14 And i Mod 2 = 0 Then
                            settingsFrm.LblTest.Text = i * 5
                            settingsFrm.GraPnlGraphic.DrawString(settingsFrm.LblTest.Text, Font, Brush, xPos - settingsFrm.LblTest.Width / 2, yPos)

                        End If
                        If Not i = 0 And i < 13 Then
                            g.DrawLine(LineColor, xPos - settingsFrm.PicLeft, 0, xPos - settingsFrm.PicLeft, settingsFrm.PicHeight)
                        End If
                    Next
                    settingsFrm.HorBitmap1 = CType(settingsFrm.PicAux4.Image, Bitmap)
                    settingsFrm.VerBitmap1 = CType(settingsFrm.PicAux1.Image, Bitmap)
            End Select
            ' Whichever case ran, the bitmap selection is reset to the first slot, and the
            ' auxiliary pictures and panel are hidden so that only the redrawn canvas shows.
            ' Invalidate then queues the canvas for repainting.
            settingsFrm.SelectedBitmapIndex = 0

            'clear all pictures that show the diagramm
            settingsFrm.PicAux1.Visible = False
            settingsFrm.PicAux2.Visible = False
            settingsFrm.PicAux3.Visible = False
            settingsFrm.PicAux4.Visible = False
            settingsFrm.PicAux5.Visible = False
            settingsFrm.PnlAux2.Visible = False
            'paint all available alarmlines
            settingsFrm.PicDrawCanvas.Invalidate()
            ' Clears only the local reference; the form itself is not affected.
            settingsFrm = Nothing
        Catch ex As Exception
            If Debugvar Then ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "BiLevelST25.vb")
        Finally
            ' g is disposed only if it was created, and LineColor is disposed on every path,
            ' including the early Exit Sub.
            If Not g Is Nothing Then g.Dispose()
            LineColor.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the patient form's values after the base class has written them. It then replaces
    ''' the start and minimum pressure texts using this class's Value / VStep + ConvertAdd formula,
    ''' the same one DesignView uses. The base call sits outside the Try, so an exception from it is
    ''' not caught here.
    ''' </summary>
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmPatient)
        MyBase.WriteValuesOfView(Frm)
        Try
            Frm.LblStartPressureValue.Text = ((Device.DevicePara(ParaNames.PressureInsp).Value / Device.DevicePara(ParaNames.PressureInsp).VStep) + _
                Device.DevicePara(ParaNames.PressureInsp).ConvertAdd & " " & Device.DevicePara(ParaNames.PressureInsp).Unit)

            Frm.LblMinPressureValue.Text = ((Device.DevicePara(ParaNames.PressureExsp).Value / Device.DevicePara(ParaNames.PressureExsp).VStep) + _
                Device.DevicePara(ParaNames.PressureExsp).ConvertAdd & " " & Device.DevicePara(ParaNames.PressureExsp).Unit)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function

End Class
