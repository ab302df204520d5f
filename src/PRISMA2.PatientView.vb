Partial Public Class PRISMA2
    Inherits BiLevel

#Region "Methods"
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient) As Object

        Dim MyPen As New Pen(System.Drawing.Color.DarkGoldenrod)
        Dim PicFromPressure As Long
        Dim PicToPressure As Long
        Dim CurrentLeft As Long
        Dim i As Integer
        Dim k As Integer
        Dim LblLength As Integer
        Dim MyFormat As New StringFormat
        Dim MyGraphics As Graphics
        Dim StandardHeight As Long
        Dim StandardLeft As Long
        Dim StandardTop As Long
        Dim StandardWidth As Long
        Dim SumPics As Integer
        Dim SumPictureWidth As Long
        Dim Weight As Single
        Dim Height As Single
        Dim lblNPBuffer As System.Windows.Forms.Label
        Dim StandardSpacing As Long
        Dim SumCaptionWidth As Long
        Dim SumTextWidth As Long
        Dim bgcolor As System.Drawing.Color
        Dim bstDateTime As Date ' Birthday
        Dim FrmDimension As System.Drawing.Size

        Try

            MyFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            Fonts = FontNormal
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            'Formgröße zuweisen
            SumTextWidth = Frm.Width
            ' From here on, SumTextWidth holds the form width and SumCaptionWidth the form height.
            ' All top-level panel sizes are fractions of these two.
            SumCaptionWidth = Frm.Height

            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D

            'Breite ändern
            Frm.PnlPatient.Width = SumTextWidth * 0.94

            'Höhe ändern
            Frm.PnlPatient.Height = SumCaptionWidth * 0.45

            'Oben neu setzen
            Frm.PnlPatient.Top = SumCaptionWidth * 0.03

            'Links neu setzen
            Frm.PnlPatient.Left = SumTextWidth * 0.04

            'Container ist Frm
            Frm.PnlPatient.Parent = Frm

            'HeadLine patient groupbox
            'Schriftart Attribute handling
            Frm.LblPatient.Font = FontHead
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            ' Headings use the main form's back colour rather than the panel colour, so they stand
            ' out from the row panels.
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True

            'Patient Caption
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)

            'Positionieren
            Frm.LblPatient.Left = ((Frm.PnlPatient.Width * 0.03))
            Frm.LblPatient.Top = (Frm.PnlPatient.Height * 0.015)

            '-------------------------------------------------------------------------
            'First column
            '-------------------------------------------------------------------------

            'Calculate ratio depened on Width and Hight of the Panel
            StandardHeight = Frm.PnlPatient.Height * 0.1
            ' StandardWidth is just under half the patient panel width. With a panel width of 940,
            ' it is 940*0.91745/2 = 431.2, stored as 431. Assigning to Long rounds to the nearest
            ' whole pixel here and in every similar line.
            StandardWidth = ((Frm.PnlPatient.Width * 0.9174468085106382) / 2)
            StandardLeft = Frm.PnlPatient.Width * 0.01
            StandardSpacing = Frm.PnlPatient.Height * 0.12
            StandardTop = Frm.PnlPatient.Height * 0.01

            'Patient ID
            'Position
            Frm.PnlPatID.Left = StandardLeft
            Frm.PnlPatID.Top = StandardSpacing
            Frm.PnlPatID.Width = StandardWidth
            Frm.PnlPatID.Height = StandardHeight

            'Hintergrundfarbe und Überschrift
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = StandardWidth * 0.02
            ' AutoSize is switched on before Height is read, so the label is centred using its
            ' measured height. Every label in this method follows this pattern.
            Frm.LblPatID.Top = (StandardHeight - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            'Text
            Frm.TxtPatID.Height = StandardHeight * 0.9
            Frm.TxtPatID.Width = StandardWidth * 0.6
            Frm.TxtPatID.Left = StandardWidth * 0.37
            Frm.TxtPatID.Top = (StandardHeight - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            Frm.TxtPatID.Text = PatientPara(PatientNames.ID).Value

            'Nachname
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlLName.Left = StandardLeft
            Frm.PnlLName.Top = StandardSpacing
            Frm.PnlLName.Width = StandardWidth
            Frm.PnlLName.Height = StandardHeight

            'Hintergrundfarbe
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label name
            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = StandardWidth * 0.02
            Frm.LblLName.Top = (StandardHeight - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            'Value text
            Frm.TxtLName.Height = StandardHeight * 0.9
            Frm.TxtLName.Width = StandardWidth * 0.6
            Frm.TxtLName.Left = StandardWidth * 0.37
            Frm.TxtLName.Top = (StandardHeight - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = PatientPara(PatientNames.LastName).Value

            '-------------------------------------------------------------------------
            'First Name
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlFName.Left = StandardLeft
            Frm.PnlFName.Top = StandardSpacing
            Frm.PnlFName.Width = StandardWidth
            Frm.PnlFName.Height = StandardHeight

            'Background color
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = StandardWidth * 0.02
            Frm.LblFName.Top = (StandardHeight - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            'Text
            Frm.TxtFName.Height = StandardHeight * 0.9
            Frm.TxtFName.Width = StandardWidth * 0.6
            Frm.TxtFName.Left = StandardWidth * 0.37
            Frm.TxtFName.Top = (StandardHeight - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = PatientPara(PatientNames.FirstName).Value

            '-------------------------------------------------------------------------
            'Sex
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlSex.Left = StandardLeft
            Frm.PnlSex.Top = StandardSpacing
            Frm.PnlSex.Width = StandardWidth
            Frm.PnlSex.Height = StandardHeight

            'Background Color
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = StandardWidth * 0.02
            Frm.LblSex.Top = (StandardHeight - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            'Button male and female
            Frm.RBtnMale.Height = StandardHeight * 0.9
            Frm.RBtnFemale.Height = StandardHeight * 0.9
            Frm.RBtnMale.Width = (StandardWidth * 0.6) / 2
            Frm.RBtnFemale.Width = (StandardWidth * 0.6) / 2
            Frm.RBtnMale.Left = StandardWidth * 0.37
            Frm.RBtnMale.Top = (StandardHeight - Frm.RBtnMale.Height) / 2
            Frm.RBtnFemale.Left = StandardWidth * 0.67
            Frm.RBtnFemale.Top = (StandardHeight - Frm.RBtnFemale.Height) / 2

            'forecolor
            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)

            'backcolor
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Sex code 1 checks male and 2 checks female. Any other value clears both buttons so
            ' neither is preselected.
            If PatientPara(PatientNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            '-------------------------------------------------------------------------
            'Birth Date
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlBirthday.Left = StandardLeft
            Frm.PnlBirthday.Top = StandardSpacing
            Frm.PnlBirthday.Width = StandardWidth
            Frm.PnlBirthday.Height = StandardHeight

            'Hintergrundfarbe und Überschrift
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = StandardWidth * 0.02
            Frm.LblBirthday.Top = (StandardHeight - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = StandardHeight * 0.9
            ' The birthday panel width equals StandardWidth here, so this matches the other value
            ' boxes.
            Frm.TxtBirthday.Width = (Frm.PnlBirthday.Width * 0.6)
            Frm.TxtBirthday.Left = StandardWidth * 0.37
            Frm.TxtBirthday.Top = (StandardHeight - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black
            Frm.IsInitialized = Not Frm.IsInitialized
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
                ' The birthday is packed into one integer: the year is at 65536 and above, the
                ' month is in the next byte and the day is in the low byte. For example,
                ' 2000-03-15 is stored as 2000*65536 + 3*256 + 15 = 131072783. A value of 0 means
                ' no birthday and shows an empty box.
                bstDateTime = DateSerial( _
                    PatientPara(PatientNames.Birthday).Value \ 65536, _
                    (PatientPara(PatientNames.Birthday).Value \ 256) And 255, _
                    PatientPara(PatientNames.Birthday).Value And 255)
                Frm.TxtBirthday.Text = (bstDateTime.ToShortDateString)
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.IsInitialized = Not Frm.IsInitialized

            '-------------------------------------------------------------------------
            'Street
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlStreet.Left = StandardLeft
            Frm.PnlStreet.Top = StandardSpacing
            Frm.PnlStreet.Width = StandardWidth
            Frm.PnlStreet.Height = StandardHeight

            'Background color
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = StandardWidth * 0.02
            Frm.LblStreet.Top = (StandardHeight - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = StandardHeight * 0.9
            Frm.TxtStreet.Width = StandardWidth * 0.6
            Frm.TxtStreet.Left = StandardWidth * 0.37
            Frm.TxtStreet.Top = (StandardHeight - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = PatientPara(PatientNames.Street).Value

            '-------------------------------------------------------------------------
            'Town
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlCity.Left = StandardLeft
            Frm.PnlCity.Top = StandardSpacing
            Frm.PnlCity.Width = StandardWidth
            Frm.PnlCity.Height = StandardHeight

            'Background color
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = StandardWidth * 0.02
            Frm.LblCity.Top = (StandardHeight - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            'Text
            Frm.TxtCity.Height = StandardHeight * 0.9
            Frm.TxtCity.Width = StandardWidth * 0.6
            ' PnlCity.Width was just set to StandardWidth, so this gives the same left as the
            ' other value boxes.
            Frm.TxtCity.Left = Frm.PnlCity.Width * 0.37
            Frm.TxtCity.Top = (StandardHeight - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = PatientPara(PatientNames.City).Value

            '-------------------------------------------------------------------------
            'Zip Code
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlZipCode.Left = StandardLeft
            Frm.PnlZipCode.Top = StandardSpacing
            Frm.PnlZipCode.Width = StandardWidth
            Frm.PnlZipCode.Height = StandardHeight

            'Background color
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = StandardWidth * 0.02
            Frm.LblZipCode.Top = (StandardHeight - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            'Text
            Frm.TxtZipCode.Height = StandardHeight * 0.9
            Frm.TxtZipCode.Width = StandardWidth * 0.6
            Frm.TxtZipCode.Left = StandardWidth * 0.37
            Frm.TxtZipCode.Top = (StandardHeight - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = PatientPara(PatientNames.Zip).Value

            '-------------------------------------------------------------------------
            'Phone
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlPhone.Left = StandardLeft
            Frm.PnlPhone.Top = StandardSpacing
            Frm.PnlPhone.Width = StandardWidth
            Frm.PnlPhone.Height = StandardHeight

            'Background color
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = StandardWidth * 0.02
            Frm.LblPhone.Top = (StandardHeight - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            'Text
            Frm.TxtPhone.Height = StandardHeight * 0.9
            Frm.TxtPhone.Width = StandardWidth * 0.6
            Frm.TxtPhone.Left = StandardWidth * 0.37
            Frm.TxtPhone.Top = (StandardHeight - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = PatientPara(PatientNames.Phone).Value

            '-------------------------------------------------------------------------
            'Second column
            '-------------------------------------------------------------------------
            StandardSpacing = Frm.PnlPatID.Top
            ' The second column starts about 53% across. With a panel width of 940 that is 499,
            ' against a first column that ends at 9 + 431 = 440.
            StandardLeft = Frm.PnlPatient.Width * 0.5312765957446809

            'Weight
            'Position
            Frm.PnlWeight.Left = StandardLeft
            Frm.PnlWeight.Top = StandardSpacing
            Frm.PnlWeight.Width = StandardWidth
            Frm.PnlWeight.Height = StandardHeight

            'Background color
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = StandardWidth * 0.02
            Frm.LblWeight.Top = (StandardHeight - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            'Text
            Frm.TxtWeight.Height = StandardHeight * 0.9
            Frm.TxtWeight.Width = StandardWidth * 0.2
            Frm.TxtWeight.Left = StandardWidth * 0.37
            Frm.TxtWeight.Top = (StandardHeight - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            'Single Unit
            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = StandardWidth * 0.58
            Frm.LblWeightUnit.Top = (StandardHeight - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Button kg and lb
            Frm.RBtnKg.Height = StandardHeight * 0.9
            Frm.RBtnLb.Height = StandardHeight * 0.9
            Frm.RBtnKg.Width = StandardWidth * 0.15
            Frm.RBtnLb.Width = StandardWidth * 0.15
            Frm.RBtnKg.Left = StandardWidth * 0.68
            Frm.RBtnKg.Top = (StandardHeight - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = StandardWidth * 0.83
            Frm.RBtnLb.Top = (StandardHeight - Frm.RBtnLb.Height) / 2

            'BackColor
            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            '-------------------------------------------------------------------------
            'Height
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlHeight.Left = StandardLeft
            Frm.PnlHeight.Top = StandardSpacing
            Frm.PnlHeight.Width = StandardWidth
            Frm.PnlHeight.Height = StandardHeight

            'Background color
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = StandardWidth * 0.02
            Frm.LblHeight.Top = (StandardHeight - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            'Text
            Frm.TxtHeight.Height = StandardHeight * 0.9
            Frm.TxtHeight.Width = StandardWidth * 0.2
            Frm.TxtHeight.Left = StandardWidth * 0.37
            Frm.TxtHeight.Top = (StandardHeight - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            'Unit
            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = StandardWidth * 0.58
            Frm.LblHeightUnit.Top = (StandardHeight - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Button cm and in
            Frm.RBtnCm.Height = StandardHeight * 0.9
            Frm.RBtnIn.Height = StandardHeight * 0.9
            Frm.RBtnCm.Width = StandardWidth * 0.15
            Frm.RBtnIn.Width = StandardWidth * 0.15
            Frm.RBtnCm.Left = StandardWidth * 0.68
            Frm.RBtnCm.Top = (StandardHeight - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = StandardWidth * 0.83
            Frm.RBtnIn.Top = (StandardHeight - Frm.RBtnIn.Height) / 2

            'BackColor
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            'Units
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

            If PatientPara(PatientNames.Weight).Value <> 0 Then
                'Weight as kg
                If UnitWeight = 1 Then
                    ' The stored weight divided by Convert is kg, and 2.204623 converts it to lb.
                    ' For example, Value 800 with Convert 10 is 80.0 kg or 176.4 lb. A weight of 0
                    ' means not entered and leaves the box empty.
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If

            If PatientPara(PatientNames.Height).Value <> 0 Then
                'Height as cm
                If UnitHeight = 1 Then
                    ' The stored height is shown as cm without dividing by Convert. Inches use
                    ' 0.393701 per cm rounded to a whole number, so 180 cm shows as 71.
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If

            '-------------------------------------------------------------------------
            'BMI
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlBMI.Left = StandardLeft
            Frm.PnlBMI.Top = StandardSpacing
            ' The BMI and blood pressure panels share one row: 40% and 58% of StandardWidth with a
            ' 2% gap.
            Frm.PnlBMI.Width = StandardWidth * 0.4
            Frm.PnlBMI.Height = StandardHeight

            'Background color
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = StandardWidth * 0.02
            Frm.LblBMI.Top = (StandardHeight - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            'Position and color
            Frm.LblBMIValue.AutoSize = True
            ' The BMI value is placed after the label's autosized width, so the label text must be
            ' set before this line.
            Frm.LblBMIValue.Left = StandardWidth * 0.04 + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (StandardHeight - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Blood pressure
            Frm.PnlBP.Left = StandardLeft + StandardWidth * 0.42
            Frm.PnlBP.Top = StandardSpacing
            Frm.PnlBP.Width = StandardWidth * 0.58
            Frm.PnlBP.Height = StandardHeight

            'Background color
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = StandardWidth * 0.02
            Frm.LblBP.Top = (StandardHeight - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            'Text
            Frm.TxtMin.Height = StandardHeight * 0.9
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = Frm.PnlBP.Width * 0.8
            Frm.TxtMin.Top = (StandardHeight - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black
            ' A blood pressure value of 0 means not entered and leaves the box empty.
            If PatientPara(PatientNames.BPdias).Value <> 0 Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If

            'Slash
            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = Frm.PnlBP.Width * 0.75
            Frm.LblSlash.Top = (StandardHeight - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.TxtMax.Height = StandardHeight * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            ' PatientPara(PatientNames.BPsys) is shown left of the slash, from 60% to 75% of the panel width.
            ' PatientPara(PatientNames.BPdias) is shown right of it, from 80% to 95%.
            Frm.TxtMax.Left = Frm.PnlBP.Width * 0.6
            Frm.TxtMax.Top = (StandardHeight - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black
            If PatientPara(PatientNames.BPsys).Value <> 0 Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""
            End If
            'Calculate BMI
            If (Frm.TxtWeight.Text <> "") And (Frm.TxtHeight.Text <> "") Then
                ' Without this zero check the height squared would be 0 and the division would
                ' fail.
                If PatientPara(PatientNames.Height).Value <> 0 Then
                    Weight = (PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert)
                    Height = ((PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert) / 100)
                    Frm.LblBMIValue.Text = Format(((Weight) / (Height ^ 2)), "0.0")
                End If
            Else
                Frm.LblBMIValue.Text = ""
            End If

            '-------------------------------------------------------------------------
            'Insurance
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlInsurance.Left = StandardLeft
            Frm.PnlInsurance.Top = StandardSpacing
            Frm.PnlInsurance.Width = StandardWidth
            Frm.PnlInsurance.Height = StandardHeight

            'Background color
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = StandardWidth * 0.02
            Frm.LblInsurance.Top = (StandardHeight - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            'Text
            Frm.TxtInsurance.Height = StandardHeight * 0.9
            Frm.TxtInsurance.Width = StandardWidth * 0.6
            Frm.TxtInsurance.Left = StandardWidth * 0.37
            Frm.TxtInsurance.Top = (StandardHeight - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = PatientPara(PatientNames.Insurance).Value

            '-------------------------------------------------------------------------
            'General Practice
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.PnlGP.Left = StandardLeft
            Frm.PnlGP.Top = StandardSpacing
            Frm.PnlGP.Width = StandardWidth
            Frm.PnlGP.Height = StandardHeight

            'Background color
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = StandardWidth * 0.02
            Frm.LblGP.Top = (StandardHeight - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            'Text
            Frm.TxtGP.Height = StandardHeight * 0.9
            Frm.TxtGP.Width = StandardWidth * 0.6
            Frm.TxtGP.Left = StandardWidth * 0.37
            Frm.TxtGP.Top = (StandardHeight - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = PatientPara(PatientNames.Physician).Value

            '-------------------------------------------------------------------------
            'Comments
            '-------------------------------------------------------------------------
            'Position
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' The comment heading is indented within the second column by the same offset the
            ' patient heading has in the panel.
            Frm.LblComment.Left = StandardLeft + Frm.LblPatient.Left
            Frm.LblComment.Top = StandardSpacing + Frm.PnlPatient.Height * 0.02
            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = PatientPara(PatientNames.Comment).Value
            'New Line
            StandardSpacing = StandardSpacing + StandardHeight + StandardTop
            'Size (new line)
            Frm.TxtComment.Height = StandardHeight * 3 + StandardTop * 2
            Frm.TxtComment.Width = StandardWidth
            Frm.TxtComment.Left = StandardLeft
            Frm.TxtComment.Top = StandardSpacing
            Frm.TxtComment.Multiline = True

            'Locate reset and accept again
            StandardSpacing = StandardSpacing + Frm.TxtComment.Height + (StandardTop * 2)

            '-------------------------------------------------------------------------
            'Create 2 standard Button reset and accept
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            ' LblTest receives each button caption in turn only so its Width can be read.
            ' LblLength keeps the wider one so both buttons get the same width.
            LblLength = Frm.LblTest.Width

            Frm.LblTest.Text = PRFrmMain.PatLng(19)
            If LblLength < Frm.LblTest.Width Then LblLength = Frm.LblTest.Width

            'Text
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(19)

            'Size 2,5 the size of the lable
            Frm.BtnReset.Width = LblLength * 2.5
            Frm.BtnAccept.Width = LblLength * 2.5
            Frm.BtnReset.Height = StandardHeight
            Frm.BtnAccept.Height = StandardHeight

            'Position
            Frm.BtnReset.Top = StandardSpacing
            Frm.BtnAccept.Top = StandardSpacing

            'Seitlich ausrichten, lästige Justage :-(...
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            ' Accept is right-aligned with the comment box. Reset sits one button width further
            ' left, so the gap between them equals a button width.
            Frm.BtnReset.Left = Frm.BtnAccept.Left - (2 * Frm.BtnAccept.Width)

            ' The patient panel is shrunk to end below the buttons, with a bottom margin equal to
            ' the header's top offset. This must run after the buttons are placed and before
            ' PnlDisplay is sized, because the display height and top depend on it.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            'Frm.PnlDisplay in this container Form
            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D

            'Width and height and margins
            Frm.PnlDisplay.Width = SumTextWidth * 0.6
            ' The display takes what is left of 90% of the form height after the patient panel. A
            ' 3% form-height gap sits between the two panels.
            Frm.PnlDisplay.Height = SumCaptionWidth * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + (0.03 * SumCaptionWidth)
            Frm.PnlDisplay.Left = SumTextWidth * 0.04

            'In the container is the Form to set it
            Frm.PnlDisplay.Parent = Frm

            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D

            'Value has to be related to the Display itself
            Frm.PnlCharacter.Width = SumTextWidth * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The display spans 4% to 64% of the form width. This panel starts at 68% and is 30%
            ' wide, leaving a 4% gap between them and ending at 98%.
            Frm.PnlCharacter.Left = SumTextWidth * 0.08 + (SumTextWidth * 0.6)
            Frm.PnlCharacter.Parent = Frm

            'Color and backcolor

            'Headline sub display
            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)

            'Position
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top


            'Headline character display
            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)

            'Position
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top

            'General design
            StandardLeft = Frm.PnlPatient.Width * 0.01

            'Reset row height and spacing
            StandardSpacing = Frm.PnlPatID.Top
            ' The display has six rows below the first row's offset, each split 95% height and 5%
            ' gap. For example, a display height of 300 and a PnlPatID.Top of 30 give 270/6 = 45,
            ' so the row height is 43 and the gap is 2.
            StandardHeight = (0.95 * (Frm.PnlDisplay.Height - StandardSpacing) / 6)
            StandardTop = (0.05 * (Frm.PnlDisplay.Height - StandardSpacing) / 6)

            'Calculating Calculate rate is identical with Patient Panel - 3 Rows only 6
            'Rows spacing to each edge is equal

            'Position
            Frm.PnlBlower.Left = StandardLeft
            Frm.PnlBlower.Top = StandardSpacing
            Frm.PnlBlower.Width = StandardWidth
            ' The blower panel spans three rows and their two gaps, so its bottom lines up with
            ' the mask test row on its right.
            Frm.PnlBlower.Height = (StandardHeight * 3) + (2 * StandardTop)
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Calculating Pictures
            Frm.PicBlower.Width = StandardHeight / 2.5
            Frm.PicBlower.Height = StandardHeight / 2.5
            Frm.PicBlower.Left = StandardWidth * 0.05
            Frm.PicBlower.Top = (StandardHeight - Frm.PicBlower.Height) / 2

            'Calculating Label
            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = StandardWidth * 0.1
            Frm.LblBlower.Top = (StandardHeight - Frm.LblBlower.Height) / 2

            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)

            lblNPBuffer = New System.Windows.Forms.Label
            'Calculating Button
            lblNPBuffer.Font = FontNormal
            lblNPBuffer.AutoSize = True
            lblNPBuffer.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)
            ' A throwaway label measures the height of the combined on/off caption in FontNormal.
            ' When 70% of the row is too short for it, the button grows to 71% and starts 7.5%
            ' from the top instead of being centred.
            If (StandardHeight * 0.7) < lblNPBuffer.Height Then
                Frm.BtnOnoff.Height = StandardHeight * 0.71
                Frm.BtnOnoff.Top = ((StandardHeight * 0.15) / 2)
            Else
                Frm.BtnOnoff.Height = StandardHeight * 0.7
                Frm.BtnOnoff.Top = (StandardHeight - Frm.BtnOnoff.Height) / 2
            End If
            Frm.BtnOnoff.Width = StandardWidth * 0.3
            Frm.BtnOnoff.Left = StandardWidth * 0.98 - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)


            StandardSpacing = StandardSpacing + StandardTop + StandardHeight

            'Calculating Label
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = StandardWidth * 0.1
            ' The pressure label sits just above the bottom of the three-row blower block.
            Frm.LblPressure.Top = (StandardHeight * 3) - (1.1 * Frm.LblPressure.Height)
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)
            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = StandardWidth * 0.4
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            'Calculating coordnates for all bars of pressure
            'number of bars mulitplies with length is equal to 70% of the front width of the
            'side display
            PicToPressure = CInt(CInt(0.7 * StandardWidth) / 39)
            SumPictureWidth = CInt(3 * PicToPressure)
            PicFromPressure = SumPictureWidth / 28

            If PicFromPressure < 2 Then PicFromPressure = 2
            CurrentLeft = PicFromPressure / 2
            SumPictureWidth = 0

            If Not Frm.IsInitialized Then
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * StandardHeight
                Frm.PnlBack.Height = StandardHeight
                ' The width covers 36 bars, 18 wide and 18 narrow gaps, plus one extra wide gap at
                ' the right end. With 8, 2 and 1 this is 288+38+18 = 344.
                Frm.PnlBack.Width = (PicToPressure * 36) + (PicFromPressure * 19) + (CurrentLeft * 18)
                Frm.PnlBack.Left = StandardWidth * 0.1

                'Create Array for bars and controls
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * StandardHeight
                Frm.PnlColor.Width = (PicToPressure * 36) + (PicFromPressure * 19) + (CurrentLeft * 18)
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack


                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For i = (PnlPressureBack.Count - 1) To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next
                    End If
                End If

                PnlPressureBack = New PnlArray(Frm)

                'Create the 35 PICTUREs
                For i = 0 To 34
                    'insert New pic in controls and ptr array
                    PnlPressureBack.AddNewPanel()

                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))
                    'Locate PRESSURE pic(i)
                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = StandardHeight


                    ' The 35 separators fill the gaps between consecutive bars, so each one starts
                    ' one bar plus one wide gap after the previous total. With 8, 2 and 1,
                    ' separator 0 covers 10 to 11 and separator 1 covers 19 to 21. Even indexes
                    ' get the narrow width and odd indexes the wide one. This must stay the mirror
                    ' image of the bar loop below.
                    PnlPressureBack(i).Left = PicFromPressure + PicToPressure + (i * PicToPressure) + SumPictureWidth
                    If i Mod 2 = 0 Then
                        PnlPressureBack(i).Width = CurrentLeft
                        SumPictureWidth = SumPictureWidth + CurrentLeft

                    Else
                        PnlPressureBack(i).Width = PicFromPressure
                        SumPictureWidth = SumPictureWidth + PicFromPressure
                    End If
                    PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next

                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For i = (PnlPressureBar.Count - 1) To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)

                SumPictureWidth = 0
                For i = 0 To 35
                    'insert New pic in controls and ptr array
                    PnlPressureBar.AddNewPanel()

                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))
                    'Locate Pressure pic(i)
                    PnlPressureBar(i).Top = StandardHeight * 0.15
                    PnlPressureBar(i).Height = StandardHeight * 0.8
                    PnlPressureBar(i).Width = (PicToPressure)

                    ' The gap before each bar alternates, wide before even bars and narrow before
                    ' odd ones. Bar 0 starts at 2, bar 1 at 11, and bar 35 at 35*8 + 54 = 334,
                    ' ending at 342 inside the 344 wide PnlBack.
                    If i Mod 2 = 0 Then
                        SumPictureWidth = SumPictureWidth + PicFromPressure
                    Else
                        SumPictureWidth = SumPictureWidth + CurrentLeft
                    End If
                    PnlPressureBar(i).Left = (i * PicToPressure) + SumPictureWidth

                    PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next


                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"
                Frm.LblFirstPress.Top = (StandardHeight * 1.4) - Frm.LblFirstPress.Height
                ' All three scale labels use the first label's height, so they share one top.
                Frm.LblMiddlePress.Top = (StandardHeight * 1.4) - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = (StandardHeight * 1.4) - Frm.LblFirstPress.Height
                ' The scale labels are centred on the left edge, middle and right edge of PnlBack,
                ' which starts at 10% of StandardWidth.
                Frm.LblFirstPress.Left = (StandardWidth * 0.1) - (Frm.LblFirstPress.Width * 0.5)
                Frm.LblMiddlePress.Left = (StandardWidth * 0.1) + (0.5 * Frm.PnlBack.Width) - (Frm.LblMiddlePress.Width * 0.5)
                Frm.LblEndPress.Left = (StandardWidth * 0.1) + Frm.PnlBack.Width - (Frm.LblEndPress.Width * 0.5)
            End If


            'End blower
            StandardSpacing = Frm.PnlPatID.Top
            'Therapy
            'Position
            Frm.PnlTherapy.Left = (2 * StandardLeft) + Frm.PnlBlower.Width

            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            ' The right-hand panels take the display width minus the blower width and three
            ' margins: left, between and right.
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - (3 * StandardLeft) - StandardWidth
            Frm.PnlTherapy.Height = StandardHeight

            'Calculating Pictures
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicTherapy.Width = StandardHeight / 2.5
            Frm.PicTherapy.Height = StandardHeight / 2.5
            Frm.PicTherapy.Left = StandardWidth * 0.05
            Frm.PicTherapy.Top = (StandardHeight - Frm.PicTherapy.Height) / 2

            'Calculating Label
            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = StandardWidth * 0.1
            Frm.LblTherapy.Top = (StandardHeight - Frm.LblTherapy.Height) / 2

            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True


            'Calculation is identical with Patient Panel
            StandardSpacing = StandardSpacing + StandardTop + StandardHeight

            'Softstart
            'Position
            Frm.PnlSoftstart.Left = (2 * StandardLeft) + Frm.PnlBlower.Width

            Frm.PnlSoftstart.Top = StandardSpacing
            Frm.PnlSoftstart.Width = Frm.PnlDisplay.Width - (3 * StandardLeft) - StandardWidth
            Frm.PnlSoftstart.Height = StandardHeight

            'Calculating Pictures
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicSoftstart.Width = StandardHeight / 2.5
            Frm.PicSoftstart.Height = StandardHeight / 2.5
            Frm.PicSoftstart.Left = StandardWidth * 0.05
            Frm.PicSoftstart.Top = (StandardHeight - Frm.PicSoftstart.Height) / 2

            'Calculating Label
            Frm.LblSoftstart.AutoSize = True
            Frm.LblSoftstart.Left = StandardWidth * 0.1
            Frm.LblSoftstart.Top = (StandardHeight - Frm.LblSoftstart.Height) / 2

            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True
            'Calculation is identical with Patient Panel
            StandardSpacing = StandardSpacing + StandardTop + StandardHeight

            'Mask Test
            'Position
            Frm.PnlMasktest.Left = (2 * StandardLeft) + Frm.PnlBlower.Width

            Frm.PnlMasktest.Top = StandardSpacing
            Frm.PnlMasktest.Width = Frm.PnlDisplay.Width - (3 * StandardLeft) - StandardWidth
            Frm.PnlMasktest.Height = StandardHeight

            'Calculating Pictures
            Frm.PnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.PicMasktest.Width = StandardHeight / 2.5
            Frm.PicMasktest.Height = StandardHeight / 2.5
            Frm.PicMasktest.Left = StandardWidth * 0.05
            Frm.PicMasktest.Top = (StandardHeight - Frm.PicMasktest.Height) / 2

            'Calculating Label
            Frm.LblMasktest.AutoSize = True
            Frm.LblMasktest.Left = StandardWidth * 0.1
            Frm.LblMasktest.Top = (StandardHeight - Frm.LblMasktest.Height) / 2

            Frm.LblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMasktest.Text = PRFrmMain.PatLng(32)
            Frm.PnlMasktest.Visible = True

            '-------------------------------------------------------------------------
            'Third column - Values part
            '-------------------------------------------------------------------------
            StandardLeft = Frm.PnlPatient.Width * 0.01
            StandardSpacing = Frm.PnlPatID.Top

            'Mode
            'Position
            Frm.PnlMode.Left = StandardLeft
            Frm.PnlMode.Top = StandardSpacing
            Frm.PnlMode.Width = StandardWidth * 0.65
            Frm.PnlMode.Height = StandardHeight

            'Background color
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = StandardWidth * 0.02
            Frm.LblMode.Top = (StandardHeight - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)
            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = StandardWidth * 0.45
            Frm.LblModeValue.Top = (StandardHeight - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblModeValue.Text = "Bilevel S"

            'Diverse Visibility
            'Minpressure is visible
            Frm.PnlMinPressure.Visible = True
            ' The minimum pressure panel starts visible and the maximum pressure panel hidden,
            ' whatever the mode.
            Frm.PnlMaxPressure.Visible = False
            Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
            Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)

            'Startdruck
            'Position
            StandardSpacing = StandardSpacing + StandardTop + StandardHeight
            Frm.PnlStartPressure.Left = StandardLeft
            Frm.PnlStartPressure.Top = StandardSpacing
            Frm.PnlStartPressure.Width = StandardWidth * 0.65
            Frm.PnlStartPressure.Height = StandardHeight

            'Background color
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            'Label
            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Left = StandardWidth * 0.02
            Frm.LblStartPressure.Top = (StandardHeight - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = StandardWidth * 0.45
            Frm.LblStartPressureValue.Top = (StandardHeight - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The stored value divided by Convert gives the pressure, followed by the parameter's
            ' own unit text. For example, Value 120 with Convert 10 shows "12" and the unit.
            Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).Convert) & " " & DevicePara(ParaNames.PressureInsp).Unit

            ' Only a non-zero mode lays out the minimum pressure row. That shifts the serial
            ' number and version rows down by one row.
            If DevicePara(ParaNames.Mode).Value <> 0 Then
                'Min Pressure
                StandardSpacing = StandardSpacing + StandardTop + StandardHeight
                Frm.PnlMinPressure.Left = StandardLeft
                Frm.PnlMinPressure.Top = StandardSpacing
                Frm.PnlMinPressure.Width = StandardWidth * 0.65
                Frm.PnlMinPressure.Height = StandardHeight

                'Background color
                Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


                'Label
                Frm.LblMinPressure.AutoSize = True
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
                Frm.LblMinPressure.Left = StandardWidth * 0.02
                Frm.LblMinPressure.Top = (StandardHeight - Frm.LblMinPressure.Height) / 2
                Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblMinPressureValue.AutoSize = True
                Frm.LblMinPressureValue.Left = StandardWidth * 0.45
                Frm.LblMinPressureValue.Top = (StandardHeight - Frm.LblMinPressureValue.Height) / 2
                Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.PressureExsp).Value / DevicePara(ParaNames.PressureExsp).Convert) & " " & DevicePara(ParaNames.PressureExsp).Unit

            End If

            'Serial number
            'Position
            StandardSpacing = StandardSpacing + StandardTop + StandardHeight
            Frm.PnlSN.Left = StandardLeft
            Frm.PnlSN.Top = StandardSpacing
            Frm.PnlSN.Width = StandardWidth * 0.65
            Frm.PnlSN.Height = StandardHeight

            'Background color
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Label
            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = StandardWidth * 0.02
            Frm.LblSN.Top = (StandardHeight - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            'Value label
            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = StandardWidth * 0.45
            Frm.LblSNValue.Top = (StandardHeight - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The serial number is cut to its first 16 characters; shorter values show unchanged.
            Frm.LblSNValue.Text = Left(DevicePara(ParaNames.SerialNumber).Value, 16)

            'Software version
            'Position
            StandardSpacing = StandardSpacing + StandardTop + StandardHeight
            Frm.PnlSVersion.Left = StandardLeft
            Frm.PnlSVersion.Top = StandardSpacing
            Frm.PnlSVersion.Width = StandardWidth * 0.65
            Frm.PnlSVersion.Height = StandardHeight
            'Background color
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            'Label
            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = StandardWidth * 0.02
            Frm.LblSVersion.Top = (StandardHeight - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Value label
            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = StandardWidth * 0.45
            Frm.LblSVersionValue.Top = (StandardHeight - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' The version is shown as the integer part, a dot and the fraction as three digits.
            ' 2.015 shows as "2.015" and 2.5 as "2.500". Format rounds, so a fraction held as
            ' 14.9999 still prints "015".
            Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            'Show the panels
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True

            ' Setting this flag here makes later calls skip the bar construction block.
            Frm.IsInitialized = True


        Catch ex As Exception
            ' Any exception ends the layout at the failing step. Panels not yet shown stay hidden,
            ' and a message appears only when Debugvar is set.
            If Debugvar = True Then ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")

        Finally
            MyPen.Dispose()
        End Try
    End Function

#End Region


End Class
