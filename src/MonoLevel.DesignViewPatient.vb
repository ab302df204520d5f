' The code lays out a patient screen on a FrmPatient in proportion to the form's current size, and
' fills its fields from the device's stored patient and device parameters. DesignView runs in one
' pass through four areas. The first is the patient panel, with two columns of label and input
' rows plus the comment box and the Reset and Accept buttons. Next come the display panel, with a
' blower area, a pressure slider built from small panels, and a stack of status rows. Last is the
' character panel, holding mode, start pressure, serial number and software version. Each area's
' geometry is computed from the one placed before it, so the order of the steps matters. The
' slider panels are created only while Frm.IsInitialized is false, and the flag is set only after
' everything else succeeds.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Timers.Timer
Imports Tools.Converter
Imports ObdeRa.devicedef

Partial Public Class MonoLevel
	Inherits Device

    ''' <summary>
    ''' Takes every size from Frm.Width and Frm.Height, so calling it again on a resized form
    ''' re-lays out the whole screen. The Long and Integer targets round each fractional result when
    ''' it is assigned.
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)
        Dim counter As Integer
        Dim PressureStep As Long
        Dim ByteSize As Long
        Dim Bmp As Bitmap
        Dim StrFormat As StringFormat
        Dim PicControl As Graphics
        Dim ControlHeight As Integer
        Dim i As Integer
        Dim PnlTop As Long
        Dim PnlHeight As Long
        Dim PnlLeft As Long
        Dim PnlWidth As Long
        Dim LblWidth As Integer
        Dim Label As Windows.Forms.Label
        Dim PnlSpace As Long
        Dim Pen As New Pen(Color.DarkGoldenrod)
        Dim LastWidth As Integer
        Dim TxtTop As Integer
        Dim TxtHeight As Integer
        Dim TxtLeft As Integer
        Dim TxtWidth As Integer
        Dim ByteSizeBack As Long
        Dim ByteSizeBar As Long
        Dim TargetX As Long
        Dim TargetY As Long
        Dim PnlMaxWidth As Long
        Dim BPWidth As Int32
        Dim PnlBPWidth As Int32
        Dim PnlMaxTop As Long
        Dim Space As Long

        ' The StringFormat is created before the Try block, so a failure while building it is not
        ' caught by the handler below.
        StrFormat = New StringFormat
        Try
            StrFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            ' Brush is class-level state. The old brush is disposed before a new one replaces it,
            ' so repeated calls keep only one live brush.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            '***************************** Patient - Panel ****************************************************************************************
            TargetX = Frm.Width
            ' Every outer panel is a fraction of these two values. For a 1000 × 800 form,
            ' PnlPatient gets width 940, top 24 and left 40.
            TargetY = Frm.Height

            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlPatient.Width = TargetX * 0.94
            ' This height is provisional. It is overwritten after the buttons are placed, so that
            ' the panel ends just below them.
            Frm.PnlPatient.Height = TargetY * 0.45
            Frm.PnlPatient.Top = TargetY * 0.03
            Frm.PnlPatient.Left = TargetX * 0.04
            Frm.PnlPatient.Parent = Frm

            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height

            '***************************** 1. Column **************************************************************************************************
            'Values for setting the Height/Width of the PAnel
            PnlHeight = 0.1 * Frm.PnlPatient.Height
            ' Rows are half of about 92% of the patient panel width. For a width of 940 this is
            ' 862.4 / 2 = 431.2, stored as 431. With PnlLeft = 9, column one spans 9 to 440.
            PnlWidth = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            PnlLeft = 0.01 * Frm.PnlPatient.Width
            ' Rows start at 12% of the panel height, below LblPatient. For a height of 360,
            ' PnlHeight = 36, PnlTop = 43 and PnlSpace = 3.6, stored as 4, so the second row
            ' starts at 43 + 36 + 4 = 83.
            PnlTop = 0.12 * Frm.PnlPatient.Height
            PnlSpace = 0.01 * Frm.PnlPatient.Height

            Frm.PnlPatID.Left = PnlLeft
            Frm.PnlPatID.Top = PnlTop
            Frm.PnlPatID.Width = PnlWidth
            Frm.PnlPatID.Height = PnlHeight
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * PnlWidth
            ' Vertically centres the caption in its row, using the label's Height at this moment.
            Frm.LblPatID.Top = (PnlHeight - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            ' Each input box is 90% of the row height, 60% of the row width, and starts at 37% of
            ' the row width. With PnlWidth 431, that is width 259 at left 159, which leaves the
            ' first 37% for the caption.
            Frm.TxtPatID.Height = PnlHeight * 0.9
            Frm.TxtPatID.Width = PnlWidth * 0.6
            Frm.TxtPatID.Left = 0.37 * PnlWidth
            Frm.TxtPatID.Top = (PnlHeight - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            ' The parameter's Value is assigned directly, so the box shows whatever that value
            ' converts to as text.
            Frm.TxtPatID.Text = Device.PatientPara(PatientNames.ID).Value

            'LName
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlLName.Left = PnlLeft
            Frm.PnlLName.Top = PnlTop
            Frm.PnlLName.Width = PnlWidth
            Frm.PnlLName.Height = PnlHeight
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * PnlWidth
            Frm.LblLName.Top = (PnlHeight - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            Frm.TxtLName.Height = PnlHeight * 0.9
            Frm.TxtLName.Width = PnlWidth * 0.6
            Frm.TxtLName.Left = 0.37 * PnlWidth
            Frm.TxtLName.Top = (PnlHeight - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = Device.PatientPara(PatientNames.LastName).Value

            'FName
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlFName.Left = PnlLeft
            Frm.PnlFName.Top = PnlTop
            Frm.PnlFName.Width = PnlWidth
            Frm.PnlFName.Height = PnlHeight
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * PnlWidth
            Frm.LblFName.Top = (PnlHeight - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            Frm.TxtFName.Height = PnlHeight * 0.9
            Frm.TxtFName.Width = PnlWidth * 0.6
            Frm.TxtFName.Left = 0.37 * PnlWidth
            Frm.TxtFName.Top = (PnlHeight - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = Device.PatientPara(PatientNames.FirstName).Value

            'Sex
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlSex.Left = PnlLeft
            Frm.PnlSex.Top = PnlTop
            Frm.PnlSex.Width = PnlWidth
            Frm.PnlSex.Height = PnlHeight
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * PnlWidth
            Frm.LblSex.Top = (PnlHeight - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            Frm.RBtnMale.Height = PnlHeight * 0.9
            Frm.RBtnFemale.Height = PnlHeight * 0.9
            ' The two radio buttons split the 60% input area. Male starts at 37% and female at 67%
            ' of the row width, each 30% wide.
            Frm.RBtnMale.Width = PnlWidth * 0.6 / 2
            Frm.RBtnFemale.Width = PnlWidth * 0.6 / 2
            Frm.RBtnMale.Left = 0.37 * PnlWidth
            Frm.RBtnMale.Top = (PnlHeight - Frm.RBtnMale.Height) / 2
            Frm.RBtnFemale.Left = 0.67 * PnlWidth
            Frm.RBtnFemale.Top = (PnlHeight - Frm.RBtnFemale.Height) / 2
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)

            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            ' PatientPara(PatientNames.Sex) holds the sex: 1 checks male, 2 checks female, and anything else
            ' leaves both unchecked.
            Select Case Device.PatientPara(PatientNames.Sex).Value
                Case 1
                    Frm.RBtnMale.Checked = True
                Case 2
                    Frm.RBtnFemale.Checked = True
                Case Else
                    Frm.RBtnMale.Checked = False
                    Frm.RBtnFemale.Checked = False
            End Select

            'Birthday
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlBirthday.Left = PnlLeft
            Frm.PnlBirthday.Top = PnlTop
            Frm.PnlBirthday.Width = PnlWidth
            Frm.PnlBirthday.Height = PnlHeight
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * PnlWidth
            Frm.LblBirthday.Top = (PnlHeight - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = PnlHeight * 0.9
            ' This width comes from PnlBirthday.Width, which was just set to PnlWidth, so it
            ' matches the other input boxes.
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * PnlWidth
            Frm.TxtBirthday.Top = (PnlHeight - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black
            ' Birthday is packed into one number: the year above bit 16, the month in bits 8 to 15
            ' and the day in the low byte. For example, 2000 × 65536 + 5 × 256 + 17 decodes to 17
            ' May 2000. A value of 0 leaves the box's existing text untouched.
            If Device.PatientPara(PatientNames.Birthday).Value <> 0 Then
                Frm.TxtBirthday.Text = DateSerial(Year:=Device.PatientPara(PatientNames.Birthday).Value \ 65536, _
                                                                     Month:=(Device.PatientPara(PatientNames.Birthday).Value \ 256) And 255, _
                                                                     Day:=Device.PatientPara(PatientNames.Birthday).Value And 255)
            End If

            'Street
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlStreet.Left = PnlLeft
            Frm.PnlStreet.Top = PnlTop
            Frm.PnlStreet.Width = PnlWidth
            Frm.PnlStreet.Height = PnlHeight
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * PnlWidth
            Frm.LblStreet.Top = (PnlHeight - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = PnlHeight * 0.9
            Frm.TxtStreet.Width = PnlWidth * 0.6
            Frm.TxtStreet.Left = 0.37 * PnlWidth
            Frm.TxtStreet.Top = (PnlHeight - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = Device.PatientPara(PatientNames.Street).Value

            'City
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlCity.Left = PnlLeft
            Frm.PnlCity.Top = PnlTop
            Frm.PnlCity.Width = PnlWidth
            Frm.PnlCity.Height = PnlHeight
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * PnlWidth
            Frm.LblCity.Top = ((PnlHeight - Frm.LblCity.Height)) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            Frm.TxtCity.Height = PnlHeight * 0.9
            Frm.TxtCity.Width = PnlWidth * 0.6
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (PnlHeight - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = Device.PatientPara(PatientNames.City).Value

            'ZipCode
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlZipCode.Left = PnlLeft
            Frm.PnlZipCode.Top = PnlTop
            Frm.PnlZipCode.Width = PnlWidth
            Frm.PnlZipCode.Height = PnlHeight
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * PnlWidth
            Frm.LblZipCode.Top = (PnlHeight - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            Frm.TxtZipCode.Height = PnlHeight * 0.9
            Frm.TxtZipCode.Width = PnlWidth * 0.6
            Frm.TxtZipCode.Left = 0.37 * PnlWidth
            Frm.TxtZipCode.Top = (PnlHeight - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = Device.PatientPara(PatientNames.Zip).Value

            'Telephone
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlPhone.Left = PnlLeft
            Frm.PnlPhone.Top = PnlTop
            Frm.PnlPhone.Width = PnlWidth
            Frm.PnlPhone.Height = PnlHeight
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * PnlWidth
            Frm.LblPhone.Top = (PnlHeight - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            Frm.TxtPhone.Height = PnlHeight * 0.9
            Frm.TxtPhone.Width = PnlWidth * 0.6
            Frm.TxtPhone.Left = 0.37 * PnlWidth
            Frm.TxtPhone.Top = (PnlHeight - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = Device.PatientPara(PatientNames.Phone).Value

            '******************************************  2. Column **************************************************************************************************
            PnlTop = Frm.PnlPatID.Top

            ' With a panel width of 940 this gives 499.4, stored as 499. Column two then spans 499
            ' to 930, with the same 9-pixel margin on the right that column one has on the left.
            PnlLeft = 0.5312765957446809 * Frm.PnlPatient.Width

            'Weight
            Frm.PnlWeight.Left = PnlLeft
            Frm.PnlWeight.Top = PnlTop
            Frm.PnlWeight.Width = PnlWidth
            Frm.PnlWeight.Height = PnlHeight
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * PnlWidth
            Frm.LblWeight.Top = (PnlHeight - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)
            Frm.TxtWeight.Height = PnlHeight * 0.9
            ' The weight box is only 20% wide. The unit caption sits at 58% and the kg and lb
            ' buttons at 68% and 83%, all within the row width.
            Frm.TxtWeight.Width = PnlWidth * 0.2
            Frm.TxtWeight.Left = 0.37 * PnlWidth
            Frm.TxtWeight.Top = (PnlHeight - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * PnlWidth
            Frm.LblWeightUnit.Top = (PnlHeight - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.RBtnKg.Height = PnlHeight * 0.9
            Frm.RBtnLb.Height = PnlHeight * 0.9
            Frm.RBtnKg.Width = PnlWidth * 0.15
            Frm.RBtnLb.Width = PnlWidth * 0.15
            Frm.RBtnKg.Left = 0.68 * PnlWidth
            Frm.RBtnKg.Top = (PnlHeight - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * PnlWidth
            Frm.RBtnLb.Top = (PnlHeight - Frm.RBtnLb.Height) / 2

            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            'Height
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlHeight.Left = PnlLeft
            Frm.PnlHeight.Top = PnlTop
            Frm.PnlHeight.Width = PnlWidth
            Frm.PnlHeight.Height = PnlHeight
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * PnlWidth
            Frm.LblHeight.Top = (PnlHeight - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)
            Frm.TxtHeight.Height = PnlHeight * 0.9
            ' This row mirrors the weight row: a 20% input box, a unit caption at 58%, and the cm
            ' and in buttons at 68% and 83%.
            Frm.TxtHeight.Width = PnlWidth * 0.2
            Frm.TxtHeight.Left = 0.37 * PnlWidth
            Frm.TxtHeight.Top = (PnlHeight - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * PnlWidth
            Frm.LblHeightUnit.Top = (PnlHeight - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.RBtnCm.Height = PnlHeight * 0.9
            Frm.RBtnIn.Height = PnlHeight * 0.9
            Frm.RBtnCm.Width = PnlWidth * 0.15
            Frm.RBtnIn.Width = PnlWidth * 0.15
            Frm.RBtnCm.Left = 0.68 * PnlWidth
            Frm.RBtnCm.Top = (PnlHeight - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * PnlWidth
            Frm.RBtnIn.Top = (PnlHeight - Frm.RBtnIn.Height) / 2

            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            ' UnitWeight 0 selects kilograms, and any other value selects pounds. UnitHeight below
            ' works the same way for centimetres and inches. Both radio buttons and the unit
            ' caption are set together so they stay consistent.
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

            ' Weight is stored scaled and divided by its Convert factor. In pounds it is first
            ' multiplied by 2.204623. For example, Value 750 with Convert 10 shows "75.0" in kg or
            ' "165.3" in lb. A value of 0 leaves the box as it was.
            If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format((2.204623 * Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format((Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            End If
            If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    ' In inches, the stored height is multiplied by 0.393701 and rounded to a
                    ' whole number: 180 becomes 70.87, shown as 71. In centimetres, the box shows
                    ' Value itself, without dividing by Convert.
                    Frm.TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = Device.PatientPara(PatientNames.Height).Value
                End If
            End If

            'BMI
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlBMI.Left = PnlLeft
            Frm.PnlBMI.Top = PnlTop
            ' BMI and blood pressure share one row. The BMI panel takes 40% of the row width, the
            ' BP panel starts at 42% and takes 58%, so the pair spans exactly PnlWidth with a 2%
            ' gap.
            Frm.PnlBMI.Width = PnlWidth * 0.4
            Frm.PnlBMI.Height = PnlHeight
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * PnlWidth
            Frm.LblBMI.Top = (PnlHeight - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            Frm.LblBMIValue.AutoSize = True
            ' The value sits 2% of the row width past the end of the BMI caption, so it follows
            ' the caption's measured width.
            Frm.LblBMIValue.Left = 0.04 * PnlWidth + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (PnlHeight - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            'Blutdruck RR
            Frm.PnlBP.Left = PnlLeft + 0.42 * PnlWidth
            Frm.PnlBP.Top = PnlTop
            Frm.PnlBP.Width = PnlWidth * 0.58
            Frm.PnlBP.Height = PnlHeight
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * PnlWidth
            Frm.LblBP.Top = (PnlHeight - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            Frm.TxtMin.Height = PnlHeight * 0.9
            ' Both pressure boxes are sized from the BP panel width, not the row width. TxtMax
            ' sits at 60%, the slash at 75% and TxtMin at 80%.
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (PnlHeight - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black

            If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = Device.PatientPara(PatientNames.BPdias).Value
            End If

            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (PnlHeight - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.TxtMax.Height = PnlHeight * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            ' The left box is TxtMax from PatientPara(PatientNames.BPsys), then "/", then TxtMin from
            ' PatientPara(PatientNames.BPdias). A value of 0 leaves its box empty.
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (PnlHeight - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black

            If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = Device.PatientPara(PatientNames.BPsys).Value
            End If

            ' BMI is shown only when both boxes have text and the stored height is nonzero, which
            ' keeps the division below from dividing by zero.
            If (Frm.TxtWeight.Text <> "") And (Frm.TxtHeight.Text <> "") Then
                If Device.PatientPara(PatientNames.Height).Value <> 0 Then
                    Dim weight, height As Single

                    ' BMI is computed from the stored parameters divided by their Convert factors,
                    ' not from the text boxes, so the kg/lb and cm/in choice does not change it.
                    ' If the factors give 75 and 1.8, then 75 / 3.24 = 23.15, shown as "23.1".
                    weight = CType(Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, Single)
                    height = CType(Device.PatientPara(PatientNames.Height).Value / Device.PatientPara(PatientNames.Height).Convert, Single)

                    Frm.LblBMIValue.Text = Format((weight / height ^ 2), "0.0")
                End If
            End If

            'Insurance
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlInsurance.Left = PnlLeft
            Frm.PnlInsurance.Top = PnlTop
            Frm.PnlInsurance.Width = PnlWidth
            Frm.PnlInsurance.Height = PnlHeight
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * PnlWidth
            Frm.LblInsurance.Top = (PnlHeight - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            Frm.TxtInsurance.Height = PnlHeight * 0.9
            Frm.TxtInsurance.Width = PnlWidth * 0.6
            Frm.TxtInsurance.Left = 0.37 * PnlWidth
            Frm.TxtInsurance.Top = (PnlHeight - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = Device.PatientPara(PatientNames.Insurance).Value

            'General Physician
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.PnlGP.Left = PnlLeft
            Frm.PnlGP.Top = PnlTop
            Frm.PnlGP.Width = PnlWidth
            Frm.PnlGP.Height = PnlHeight
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * PnlWidth
            Frm.LblGP.Top = (PnlHeight - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            Frm.TxtGP.Height = PnlHeight * 0.9
            Frm.TxtGP.Width = PnlWidth * 0.6
            Frm.TxtGP.Left = 0.37 * PnlWidth
            Frm.TxtGP.Top = (PnlHeight - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = Device.PatientPara(PatientNames.Physician).Value

            'Comment
            PnlTop = PnlTop + PnlHeight + PnlSpace
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            Frm.LblComment.Left = PnlLeft + Frm.LblPatient.Left
            Frm.LblComment.Top = PnlTop + 0.02 * Frm.PnlPatient.Height

            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = Device.PatientPara(PatientNames.Comment).Value

            ' Reset + Accept-Button
            PnlTop = PnlTop + PnlHeight + PnlSpace
            ' The comment box is exactly as tall as three rows with their two gaps, so it lines up
            ' with the row grid.
            Frm.TxtComment.Height = 3 * PnlHeight + 2 * PnlSpace
            Frm.TxtComment.Width = PnlWidth
            Frm.TxtComment.Left = PnlLeft
            Frm.TxtComment.Top = PnlTop
            Frm.TxtComment.Multiline = True

            ' Two gaps are left below the comment box before the buttons.
            PnlTop = PnlTop + Frm.TxtComment.Height + PnlSpace * 2

            ' LblTest is used only for measuring. Each button caption is put into it in turn and
            ' the wider width is kept, which relies on the label resizing to fit its text.
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            LblWidth = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(37)
            If LblWidth < Frm.LblTest.Width Then LblWidth = Frm.LblTest.Width

            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(37)

            ' Both buttons get 2.5 times the wider caption width, so they are the same size and
            ' each caption fits.
            Frm.BtnReset.Width = LblWidth * 2.5
            Frm.BtnAccept.Width = LblWidth * 2.5
            Frm.BtnReset.Height = PnlHeight
            Frm.BtnAccept.Height = PnlHeight
            Frm.BtnReset.Top = PnlTop
            Frm.BtnAccept.Top = PnlTop
            ' Accept is right-aligned with the comment box. Reset starts two button widths further
            ' left, leaving a one-button-wide gap between the two.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width

            ' This final height ends the panel just below the buttons. The bottom margin equals
            ' LblPatient.Top, which matches the space above the caption.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top
            '*************************************************************************************************************************************************************************
            '												    Display with Character - Panel & Therapie with Status Icons
            '*************************************************************************************************************************************************************************
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = TargetX * 0.6
            ' The display panel fills what is left of 90% of the form height, and starts 3% of the
            ' form height below the patient panel. For an 800-high form with a 400-high patient
            ' panel, it is 320 high.
            Frm.PnlDisplay.Height = TargetY * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * TargetY
            Frm.PnlDisplay.Left = TargetX * 0.04
            Frm.PnlDisplay.Parent = Frm

            '****************************************** Character - Panel *************************************************************************************************************
            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = TargetX * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The character panel starts at 68% of the form width and is 30% wide, so its right
            ' edge is at 98%. The display panel runs from 4% to 64%, leaving a 4% gap.
            Frm.PnlCharacter.Left = TargetX * 0.08 + TargetX * 0.6
            Frm.PnlCharacter.Parent = Frm

            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            ' The display and character captions copy LblPatient's position, so all three section
            ' titles sit at the same offsets.
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top
            '*************************************************************************************************************************************************************************
            '*************************************************************** Left Column in Display **********************************************************************************
            '*************************************************************************************************************************************************************************
            PnlLeft = 0.01 * Frm.PnlPatient.Width
            PnlTop = Frm.PnlPatID.Top

            ' The height below the first row is split into six equal slots, 95% row and 5% gap.
            ' With a display height of 400 and a top of 43, each slot is 59.5, so PnlHeight is 57
            ' and PnlSpace is 3.
            PnlHeight = 0.95 * (Frm.PnlDisplay.Height - PnlTop) / 6
            PnlSpace = 0.05 * (Frm.PnlDisplay.Height - PnlTop) / 6

            '********************************************************* Blower - Panel *********************************************************************************************

            Frm.PnlBlower.Left = PnlLeft
            Frm.PnlBlower.Top = PnlTop
            Frm.PnlBlower.Width = PnlWidth
            ' The blower panel is as tall as three rows and their two gaps. Its icon, caption and
            ' switch sit in the first of those rows, and the pressure controls sit below.
            Frm.PnlBlower.Height = PnlHeight * 3 + 2 * PnlSpace
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            ' The status icons are square at 40% of the row height and centred vertically in their
            ' row. The same rule is used in every status panel below.
            Frm.PicBlower.Width = PnlHeight / 2.5
            Frm.PicBlower.Height = PnlHeight / 2.5
            Frm.PicBlower.Left = 0.05 * PnlWidth
            Frm.PicBlower.Top = (PnlHeight - Frm.PicBlower.Height) / 2

            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * PnlWidth
            Frm.LblBlower.Top = (PnlHeight - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)

            ' A new Label with FontNormal and the switch caption is compared against the space
            ' available in the row.
            Label = New System.Windows.Forms.Label
            Label.Font = FontNormal

            Label.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            ' If that label is taller than 70% of the row, the button gets 71% of the row and a
            ' fixed top of 7.5%. Otherwise it gets 70% and is centred.
            If 0.7 * PnlHeight < Label.Height Then
                Frm.BtnOnoff.Height = 0.71 * PnlHeight
                Frm.BtnOnoff.Top = 0.15 * PnlHeight / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * PnlHeight
                Frm.BtnOnoff.Top = (PnlHeight - Frm.BtnOnoff.Height) / 2
            End If
            Frm.BtnOnoff.Width = 0.3 * PnlWidth
            ' The switch is 30% of the row width, and its right edge sits at 98% of PnlWidth.
            Frm.BtnOnoff.Left = 0.98 * PnlWidth - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            '********************************************************* Pressure - Fields *********************************************************************************************
            PnlTop = PnlTop + PnlSpace + PnlHeight

            'Blower Pressure
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * PnlWidth
            ' The pressure caption's bottom edge lands about 0.1 label heights above three row
            ' heights. Its unit caption shares the same top.
            Frm.LblPressure.Top = (PnlHeight * 3 - 1.1 * Frm.LblPressure.Height)
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)

            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * PnlWidth
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            'Pressure Slider
            '**************************************************************************************************************************************************************************

            ByteSize = CInt(CInt((0.7) * PnlWidth) / 39)
            ControlHeight = 3 * ByteSize
            PressureStep = ControlHeight / 28
            ' PressureStep is ControlHeight / 28, at least 2. With ControlHeight 24 the quotient
            ' is 0.86, so the minimum of 2 applies. ByteSizeBack is half of that, which is 1.
            If PressureStep < 2 Then PressureStep = 2
            ByteSizeBack = PressureStep / 2
            ByteSizeBar = 0
            ' The slider is built only on the first successful call. Later calls keep the existing
            ' panels and geometry, even if the form has been resized since.
            If Not Frm.IsInitialized Then
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * PnlHeight
                Frm.PnlBack.Height = PnlHeight
                ' The width fits 36 bars of ByteSize, 18 wide gaps of PressureStep and 18 narrow
                ' gaps of ByteSizeBack. The extra PressureStep in the formula leaves a trailing
                ' margin. With the numbers above this is 288 + 38 + 18 = 344.
                Frm.PnlBack.Width = ByteSize * 36 + PressureStep * 19 + ByteSizeBack * 18
                Frm.PnlBack.Left = 0.1 * PnlWidth

                Frm.PnlColor.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * PnlHeight
                Frm.PnlColor.Width = ByteSize * 36 + PressureStep * 19 + ByteSizeBack * 18
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack

                ' Panels left from an earlier PnlArray are detached from PnlColor, last to first,
                ' before a new array replaces them. This way PnlColor holds only the new set.
                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For i = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next
                    End If
                End If
                PnlPressureBack = New PnlArray(Frm)
                ' Creates 35 separator panels, one per gap between bars. Even-numbered ones are
                ' ByteSizeBack wide and odd-numbered ones PressureStep wide. ByteSizeBar adds up
                ' the separator widths placed so far.
                For counter = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(counter))
                    PnlPressureBack(counter).Top = 0
                    PnlPressureBack(counter).Height = PnlHeight
                    ' Each separator starts at the right edge of the bar it follows. With ByteSize
                    ' 8, step 2 and back 1, separator 0 starts at 10, separator 1 at 19 and
                    ' separator 2 at 29, matching the bar ends below.
                    PnlPressureBack(counter).Left = PressureStep + ByteSize + counter * (ByteSize) + ByteSizeBar
                    If counter Mod 2 = 0 Then
                        PnlPressureBack(counter).Width = ByteSizeBack
                        ByteSizeBar = ByteSizeBar + ByteSizeBack
                    Else
                        PnlPressureBack(counter).Width = PressureStep
                        ByteSizeBar = ByteSizeBar + PressureStep
                    End If
                    PnlPressureBack(counter).BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                Next

                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For counter = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(counter))
                        Next counter
                    End If
                End If

                PnlPressureBar = New PnlArray(Frm)

                ByteSizeBar = 0
                ' Creates 36 bars of width ByteSize. Here ByteSizeBar grows before each Left is
                ' computed: by PressureStep on even indices and by ByteSizeBack on odd ones.
                For counter = 0 To 35
                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(counter))
                    PnlPressureBar(counter).Top = 0.15 * PnlHeight
                    PnlPressureBar(counter).Height = 0.8 * PnlHeight
                    PnlPressureBar(counter).Width = ByteSize
                    If counter Mod 2 = 0 Then
                        ByteSizeBar = ByteSizeBar + PressureStep
                    Else
                        ByteSizeBar = ByteSizeBar + ByteSizeBack
                    End If
                    ' With the numbers above, bar 0 spans 2 to 10, bar 1 spans 11 to 19 and bar 2
                    ' spans 21 to 29. Bar 35 starts at 280 + 54 = 334 and ends at 342, inside the
                    ' 344-wide back panel.
                    PnlPressureBar(counter).Left = counter * (ByteSize) + ByteSizeBar
                    PnlPressureBar(counter).BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                Next

                ' The three scale labels are centred on the start, middle and end of PnlBack. All
                ' three use LblFirstPress's height for their top, so they share one baseline.
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"
                Frm.LblFirstPress.Top = 1.4 * PnlHeight - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = 1.4 * PnlHeight - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = 1.4 * PnlHeight - Frm.LblFirstPress.Height
                Frm.LblFirstPress.Left = 0.1 * PnlWidth - Frm.LblFirstPress.Width * 0.5
                Frm.LblMiddlePress.Left = 0.1 * PnlWidth + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5
                Frm.LblEndPress.Left = 0.1 * PnlWidth + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5
            End If
            '********************************************************* RR - Rate - Panel *******************************************************************************************
            PnlTop = Frm.PnlPatID.Top


            '********************************************************* RR - Rate - Panel *******************************************************************************************
            Frm.PnlTherapy.Left = 2 * PnlLeft + Frm.PnlBlower.Width
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - 3 * PnlLeft - PnlWidth
            Frm.PnlTherapy.Height = PnlHeight
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            ' The icon and caption offsets inside the status panels are fractions of PnlWidth, not
            ' of the narrower status panel.
            Frm.PicTherapy.Width = PnlHeight / 2.5
            Frm.PicTherapy.Height = PnlHeight / 2.5
            Frm.PicTherapy.Left = 0.05 * PnlWidth
            Frm.PicTherapy.Top = (PnlHeight - Frm.PicTherapy.Height) / 2

            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * PnlWidth
            Frm.LblTherapy.Top = (PnlHeight - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True

            ' Softstart, leakage and automatic follow as one row each below therapy, in that
            ' order. Each panel is made visible as it is placed.
            PnlTop = PnlTop + PnlSpace + PnlHeight

            '********************************************************* Softstart - Panel *******************************************************************************************
            Frm.PnlSoftstart.Left = 2 * PnlLeft + Frm.PnlBlower.Width
            Frm.PnlSoftstart.Top = PnlTop
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - 3 * PnlLeft - PnlWidth
            Frm.PnlSoftstart.Height = PnlHeight
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.PicSoftstart.Width = PnlHeight / 2.5
            Frm.PicSoftstart.Height = PnlHeight / 2.5
            Frm.PicSoftstart.Left = 0.05 * PnlWidth
            Frm.PicSoftstart.Top = (PnlHeight - Frm.PicSoftstart.Height) / 2

            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = 0.1 * PnlWidth
            Frm.LblSoftstart.Top = (PnlHeight - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True

            PnlTop = PnlTop + PnlSpace + PnlHeight

            '********************************************************* Leakage - Panel *********************************************************************************************
            Frm.PnlLeakage.Left = 2 * PnlLeft + Frm.PnlBlower.Width
            Frm.PnlLeakage.Top = PnlTop
            Frm.PnlLeakage.Width = Frm.PnlDisplay.Width - 3 * PnlLeft - PnlWidth
            Frm.PnlLeakage.Height = PnlHeight
            Frm.PnlLeakage.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.PicLeakage.Width = PnlHeight / 2.5
            Frm.PicLeakage.Height = PnlHeight / 2.5
            Frm.PicLeakage.Left = 0.05 * PnlWidth
            Frm.PicLeakage.Top = (PnlHeight - Frm.PicLeakage.Height) / 2

            Frm.LblLeakage.AutoSize = True
            Frm.LblLeakage.Left = 0.1 * PnlWidth
            Frm.LblLeakage.Top = (PnlHeight - Frm.LblLeakage.Height) / 2
            Frm.LblLeakage.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblLeakage.Text = PRFrmMain.DataLng(25)
            Frm.PnlLeakage.Visible = True

            PnlTop = PnlTop + PnlSpace + PnlHeight

            '*********************************************************Automatic - Panel *********************************************************************************************
            Frm.PnlAutomatic.Left = 2 * PnlLeft + Frm.PnlBlower.Width
            Frm.PnlAutomatic.Top = PnlTop
            Frm.PnlAutomatic.Width = Frm.PnlDisplay.Width - 3 * PnlLeft - PnlWidth
            Frm.PnlAutomatic.Height = PnlHeight
            Frm.PnlAutomatic.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.PicAutomatic.Width = PnlHeight / 2.5
            Frm.PicAutomatic.Height = PnlHeight / 2.5
            Frm.PicAutomatic.Left = 0.05 * PnlWidth
            Frm.PicAutomatic.Top = (PnlHeight - Frm.PicAutomatic.Height) / 2

            Frm.LblAutomatic.AutoSize = True
            Frm.LblAutomatic.Left = 0.1 * PnlWidth
            Frm.LblAutomatic.Top = (PnlHeight - Frm.LblAutomatic.Height) / 2
            Frm.LblAutomatic.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblAutomatic.Text = PRFrmMain.PatLng(39)

            Frm.PnlAutomatic.Visible = True

            '*************************************************************************************************************************************************************************
            '								                                        Right Column
            '*************************************************************************************************************************************************************************

            PnlLeft = 0.01 * Frm.PnlPatient.Width
            PnlTop = Frm.PnlPatID.Top
            'Mode
            Frm.PnlMode.Left = PnlLeft
            Frm.PnlMode.Top = PnlTop
            Frm.PnlMode.Width = PnlWidth * 0.65
            Frm.PnlMode.Height = PnlHeight
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * PnlWidth
            Frm.LblMode.Top = (PnlHeight - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * PnlWidth
            Frm.LblModeValue.Top = (PnlHeight - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            ' The mode's stored value is turned into display text through DeviceMode.getMode.
            Frm.LblModeValue.Text = DeviceMode.getMode(Device.DevicePara(Deklarationen.ParaNames.Mode).Value).DisplayValue

            ' The maximum and minimum pressure panels are hidden here, so this layout shows only
            ' the start pressure row.
            Frm.PnlMaxPressure.Visible = False

            PnlTop = PnlTop + PnlSpace + PnlHeight

            'Start Pressure
            Frm.PnlStartPressure.Left = PnlLeft
            Frm.PnlStartPressure.Top = PnlTop
            Frm.PnlStartPressure.Width = PnlWidth * 0.65
            Frm.PnlStartPressure.Height = PnlHeight
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            Frm.LblStartPressure.Left = 0.02 * PnlWidth
            Frm.LblStartPressure.Top = (PnlHeight - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * PnlWidth
            Frm.LblStartPressureValue.Top = (PnlHeight - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            ' Shows the stored value divided by its Convert factor, followed by the parameter's
            ' unit text. For example, Value 80 with Convert 10 shows "8" and then the unit.
            Frm.LblStartPressureValue.Text = (Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert) _
            & " " _
            & Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Unit

            Frm.PnlMinPressure.Visible = False

            PnlTop = PnlTop + PnlSpace + PnlHeight

            'Serialnumber
            Frm.PnlSN.Left = PnlLeft
            Frm.PnlSN.Top = PnlTop
            Frm.PnlSN.Width = PnlWidth * 0.65
            Frm.PnlSN.Height = PnlHeight
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * PnlWidth
            Frm.LblSN.Top = (PnlHeight - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * PnlWidth
            Frm.LblSNValue.Top = (PnlHeight - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            ' Left takes at most the first 16 characters. Shorter serial numbers appear in full.
            Frm.LblSNValue.Text = Left(Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value, 16)

            PnlTop = PnlTop + PnlSpace + PnlHeight

            'SoftwareVersion
            Frm.PnlSVersion.Left = PnlLeft
            Frm.PnlSVersion.Top = PnlTop
            Frm.PnlSVersion.Width = PnlWidth * 0.65
            Frm.PnlSVersion.Height = PnlHeight
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * PnlWidth
            Frm.LblSVersion.Top = (PnlHeight - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * PnlWidth
            Frm.LblSVersionValue.Top = (PnlHeight - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            ' Splits the version into its whole part and a three-digit fraction. For 2.015 this
            ' gives "2" and 14.9999…, which Format "000" rounds to "015", so the result is
            ' "2.015". A version of 2.5 shows as "2.500".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            ' The three panels become visible only after all their contents are placed.
            ' IsInitialized is set last, so a failure anywhere earlier makes the next call rebuild
            ' the slider.
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            Frm.IsInitialized = True

        Catch ex As Exception
            ' Any exception ends the layout where it occurred, and earlier steps stay applied. A
            ' message is shown only when Debugvar is set.
            If Debugvar Then
                ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
            End If
        End Try
    End Function
End Class
