' Lays out the patient window of the CPAP device view and fills it with stored patient and device
' values. Every control is sized as a fraction of the form, or of a panel sized just before it.
' DesignView first builds two columns of label-and-textbox rows inside PnlPatient, then shrinks
' PnlPatient to end just under its buttons. Only after that does it fit PnlDisplay and
' PnlCharacter into the height left below, so that order must stay. The pressure bar segments are
' rebuilt only while Frm.IsInitialized is False, and the method sets it True at the end. Any
' exception stops the layout at the failing step and is reported only when Debugvar is set.
#Region "Imports"

Imports log4net

#End Region

Partial Public Class PointCPAP
    Inherits MonoLevel

#Region "design functions"

#Region "patient view"

    ''' <summary>
    ''' Design of the Patientview
    ''' </summary>
    ''' <param name="Frm">The actual PatientView-Frame</param>
    ''' <remarks></remarks>
    Public Overloads Overrides Function DesignView(ByVal Frm As FrmPatient)
        ' The pen and the string format created here are disposed in the Finally block, whether
        ' the layout succeeds or fails.
        Dim PrStrokes As New Pen(Color.DarkGoldenrod)
        Dim strFormat As New StringFormat

        Dim i As Integer
        Dim FrmHeight As Long
        Dim FrmWidth As Long
        Dim PnlHeight As Long
        Dim PnlWidth As Long
        Dim PnlLeft As Long
        Dim LblWidth As Long
        Dim LblWiMax As Long
        Dim BlLeft As Long
        Dim BlTop As Long
        Dim BlWidth As Long
        Dim BlHeight As Long
        Dim Space As Long

        Dim PRWidth As Long
        Dim PnlCPWidth As Long
        Dim RatioAddColorBar As Long
        Dim RatioAddPressureBack As Long

        Dim UnitPressure As Object

        Try
            ' The unit text comes from the saved value of the PressureUnit device parameter. It is
            ' read once here and reused for LblPressureUnit and for the start-pressure text
            ' further down.
            UnitPressure = gui.ViewUtils.getUnitString(prDeviceHandle.devicePara(ParaNames.PressureUnit).Saved)

            strFormat.FormatFlags = StringFormatFlags.DisplayFormatControl

            ' Fonts and Brush are class-level drawing state. The old brush is disposed before it
            ' is replaced, so a repeated call releases the previous brush instead of leaving it
            ' for finalization.
            Fonts = FontNormal
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' The form size is captured once here, and all outer panels below are scaled from
            ' these two values, so calling DesignView again after a resize lays the whole window
            ' out anew.
            FrmWidth = Frm.Width
            FrmHeight = Frm.Height

            'Frm.PnlPatien is the pannel for the data of the patien

            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D

            ' PnlPatient starts at 94% by 45% of the form. The height is provisional: near the end
            ' it is recomputed from the position of the buttons.
            Frm.PnlPatient.Width = (FrmWidth * 0.94)
            Frm.PnlPatient.Height = (FrmHeight * 0.45)

            'Top and Left Positiones
            Frm.PnlPatient.Top = (FrmHeight * 0.03)
            Frm.PnlPatient.Left = (FrmWidth * 0.04)
            ' Assigning Parent puts the panel into the form's Controls collection; PnlDisplay and
            ' PnlCharacter are attached the same way below.
            Frm.PnlPatient.Parent = Frm


            'LblPatient is the header of the panel PnlPatient

            Frm.LblPatient.Font = FontHead
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            ' Captions come from indexed text tables on PRFrmMain (MnuLng, PatLng, BtnLng and
            ' DeviceLng). The unit names, mode names, slash and scale numbers are set as literals
            ' further down.
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height


            'Height and Width of the panels and textboxes

            'Patien ID title

            PnlHeight = 0.1 * (Frm.PnlPatient.Height)

            ' Each field row is 10% of the provisional panel height, and the row width is just
            ' under half the panel width. With the 1% left margin set next, column one ends at
            ' about 47% of the panel.
            PnlWidth = 0.9174468085106382 * Frm.PnlPatient.Width / 2

            PnlLeft = 0.01 * ((Frm.PnlPatient.Width))

            ' BlTop is the running top of the next row. The first row starts at 12% of the panel
            ' height, under the header label.
            BlTop = 0.12 * (Frm.PnlPatient.Height)

            ' BlLeft serves here as the vertical gap between rows, 1% of the panel height. With a
            ' panel height of 450, rows are 45 high, the first starts at 54 and the gap converts
            ' to 4 (4.5 rounded to even), so row n starts at 54 plus n times 49.
            BlLeft = 0.01 * (Frm.PnlPatient.Height)


            Frm.PnlPatID.Left = PnlLeft
            Frm.PnlPatID.Top = BlTop
            Frm.PnlPatID.Width = PnlWidth
            Frm.PnlPatID.Height = PnlHeight
            ' Colours are stored as OLE colour values and converted with ColorTranslator.FromOle.
            ' COLOR_PANEL gives each row its background, and the captions and buttons in the row
            ' repeat it so they blend in.
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * PnlWidth
            ' Every row follows this pattern. The caption sits at 2% of the row width, and the
            ' input box sits at 37% with 60% width and 90% of the row height. Each control is
            ' centred vertically by (row height minus control height) / 2.
            Frm.LblPatID.Top = (PnlHeight - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            Frm.TxtPatID.Height = PnlHeight * 0.9
            Frm.TxtPatID.Width = PnlWidth * 0.6
            Frm.TxtPatID.Left = 0.37 * PnlWidth
            Frm.TxtPatID.Top = (PnlHeight - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            ' Text boxes are filled directly from the patient parameter values through CStr. A
            ' conversion that throws jumps to the Catch block, and the rest of the layout is left
            ' undone.
            Frm.TxtPatID.Text = CStr(Device.PatientPara(PatNames.PatID).Value)

            'LNAME

            BlTop = BlTop + PnlHeight + BlLeft

            ' Each following row starts one row height plus the gap below the previous one, so the
            ' rows stack down column one in this order.
            Frm.PnlLName.Left = PnlLeft
            Frm.PnlLName.Top = BlTop
            Frm.PnlLName.Width = PnlWidth
            Frm.PnlLName.Height = PnlHeight
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * PnlWidth
            Frm.LblLName.Top = (PnlHeight - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            Frm.TxtLName.Height = PnlHeight * 0.9
            Frm.TxtLName.Width = PnlWidth * 0.6
            Frm.TxtLName.Left = 0.37 * PnlWidth
            Frm.TxtLName.Top = (PnlHeight - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = CStr(Device.PatientPara(PatNames.LName).Value)


            'FNAME

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlFName.Left = PnlLeft
            Frm.PnlFName.Top = BlTop
            Frm.PnlFName.Width = PnlWidth
            Frm.PnlFName.Height = PnlHeight
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * PnlWidth
            Frm.LblFName.Top = (PnlHeight - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            Frm.TxtFName.Height = PnlHeight * 0.9
            Frm.TxtFName.Width = PnlWidth * 0.6
            Frm.TxtFName.Left = 0.37 * PnlWidth
            Frm.TxtFName.Top = (PnlHeight - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = CStr(Device.PatientPara(PatNames.FName).Value)

            'Sex

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlSex.Left = PnlLeft
            Frm.PnlSex.Top = BlTop
            Frm.PnlSex.Width = PnlWidth
            Frm.PnlSex.Height = PnlHeight
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * PnlWidth
            Frm.LblSex.Top = (PnlHeight - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            Frm.RBtnMale.Height = PnlHeight * 0.9
            Frm.RBtnFemale.Height = PnlHeight * 0.9
            ' The two sex buttons share the 60% input width equally. Male starts at 37% and female
            ' at 67%, so the pair ends at 97% of the row.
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
            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' A stored Sex of 1 checks the male button and 2 checks the female button. Any other
            ' value, including 0, leaves both unchecked.
            If Device.PatientPara(PatNames.Sex).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf Device.PatientPara(PatNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If


            'BIRTHDAY

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlBirthday.Left = PnlLeft
            Frm.PnlBirthday.Top = BlTop
            Frm.PnlBirthday.Width = PnlWidth
            Frm.PnlBirthday.Height = PnlHeight
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * PnlWidth
            Frm.LblBirthday.Top = (PnlHeight - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = PnlHeight * 0.9
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * PnlWidth
            Frm.TxtBirthday.Top = (PnlHeight - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black

            ' IsInitialized is flipped before the birthday text is assigned and flipped back
            ' afterwards. Anything that reads it during the assignment sees the opposite of its
            ' current value, and the net value is unchanged.
            Frm.IsInitialized = Not Frm.IsInitialized

            ' The birth date is packed into one integer: the year in bits 16 and up, the month in
            ' the next byte and the day in the lowest byte. For example, 130417937 (1990 × 65536 +
            ' 5 × 256 + 17) gives DateSerial(1990, 5, 17), shown in the current culture's short
            ' date format. Zero means no date and leaves the box empty.
            If Device.PatientPara(PatNames.DOB).Value <> 0 Then
                Frm.TxtBirthday.Text = (DateSerial(Device.PatientPara(PatNames.DOB).Value \ &H10000, Device.PatientPara(PatNames.DOB).Value \ &H100 And &HFF, Device.PatientPara(PatNames.DOB).Value And &HFF)).ToShortDateString
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.IsInitialized = Not Frm.IsInitialized


            'STREET

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlStreet.Left = PnlLeft
            Frm.PnlStreet.Top = BlTop
            Frm.PnlStreet.Width = PnlWidth
            Frm.PnlStreet.Height = PnlHeight
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * PnlWidth
            Frm.LblStreet.Top = (PnlHeight - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = PnlHeight * 0.9
            Frm.TxtStreet.Width = PnlWidth * 0.6
            Frm.TxtStreet.Left = 0.37 * PnlWidth
            Frm.TxtStreet.Top = (PnlHeight - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = CStr(Device.PatientPara(PatNames.Street).Value)


            'CITY


            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlCity.Left = PnlLeft
            Frm.PnlCity.Top = BlTop
            Frm.PnlCity.Width = PnlWidth
            Frm.PnlCity.Height = PnlHeight
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * PnlWidth
            Frm.LblCity.Top = (PnlHeight - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            Frm.TxtCity.Height = PnlHeight * 0.9
            Frm.TxtCity.Width = PnlWidth * 0.6
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (PnlHeight - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = CStr(Device.PatientPara(PatNames.City).Value)

            'ZIPCODE


            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlZipCode.Left = PnlLeft
            Frm.PnlZipCode.Top = BlTop
            Frm.PnlZipCode.Width = PnlWidth
            Frm.PnlZipCode.Height = PnlHeight
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * PnlWidth
            Frm.LblZipCode.Top = (PnlHeight - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            Frm.TxtZipCode.Height = PnlHeight * 0.9
            Frm.TxtZipCode.Width = PnlWidth * 0.6
            Frm.TxtZipCode.Left = 0.37 * PnlWidth
            Frm.TxtZipCode.Top = (PnlHeight - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = CStr(Device.PatientPara(PatNames.ZipCode).Value)


            'Phone

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlPhone.Left = PnlLeft
            Frm.PnlPhone.Top = BlTop
            Frm.PnlPhone.Width = PnlWidth
            Frm.PnlPhone.Height = PnlHeight
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * PnlWidth
            Frm.LblPhone.Top = (PnlHeight - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            Frm.TxtPhone.Height = PnlHeight * 0.9
            Frm.TxtPhone.Width = PnlWidth * 0.6
            Frm.TxtPhone.Left = 0.37 * PnlWidth
            Frm.TxtPhone.Top = (PnlHeight - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black
            Frm.TxtPhone.Text = CStr(Device.PatientPara(PatNames.Phone).Value)


            'Height and Width of the panels and textboxes second column


            'Weight



            BlTop = Frm.PnlPatID.Top
            ' The second column restarts at the first row's top. A left edge at about 53.1% plus
            ' the row width of about 45.9% puts its right edge at 99% of the panel, mirroring the
            ' 1% margin of column one.
            PnlLeft = (0.5312765957446809 * (Frm.PnlPatient.Width))

            Frm.PnlWeight.Left = PnlLeft
            Frm.PnlWeight.Top = BlTop
            Frm.PnlWeight.Width = PnlWidth
            Frm.PnlWeight.Height = PnlHeight
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * PnlWidth
            Frm.LblWeight.Top = (PnlHeight - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            Frm.TxtWeight.Height = PnlHeight * 0.9
            ' The weight and height rows split the row into a 20% input box at 37%, the unit label
            ' at 58%, and two 15% unit buttons at 68% and 83%, ending at 98%.
            Frm.TxtWeight.Width = PnlWidth * 0.2
            Frm.TxtWeight.Left = 0.37 * PnlWidth
            Frm.TxtWeight.Top = (PnlHeight - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * PnlWidth
            Frm.LblWeightUnit.Top = (PnlHeight - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnKg.Height = PnlHeight * 0.9
            Frm.RBtnLb.Height = PnlHeight * 0.9
            Frm.RBtnKg.Width = PnlWidth * 0.15
            Frm.RBtnLb.Width = PnlWidth * 0.15
            Frm.RBtnKg.Left = 0.68 * PnlWidth
            Frm.RBtnKg.Top = (PnlHeight - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * PnlWidth
            Frm.RBtnLb.Top = (PnlHeight - Frm.RBtnLb.Height) / 2
            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'Height

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlHeight.Left = PnlLeft
            Frm.PnlHeight.Top = BlTop
            Frm.PnlHeight.Width = PnlWidth
            Frm.PnlHeight.Height = PnlHeight
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * PnlWidth
            Frm.LblHeight.Top = (PnlHeight - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            Frm.TxtHeight.Height = PnlHeight * 0.9
            Frm.TxtHeight.Width = PnlWidth * 0.2
            Frm.TxtHeight.Left = 0.37 * PnlWidth
            Frm.TxtHeight.Top = (PnlHeight - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * PnlWidth
            Frm.LblHeightUnit.Top = (PnlHeight - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnCm.Height = PnlHeight * 0.9
            Frm.RBtnIn.Height = PnlHeight * 0.9
            Frm.RBtnCm.Width = PnlWidth * 0.15
            Frm.RBtnIn.Width = PnlWidth * 0.15
            Frm.RBtnCm.Left = 0.68 * PnlWidth
            Frm.RBtnCm.Top = (PnlHeight - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * PnlWidth
            Frm.RBtnIn.Top = (PnlHeight - Frm.RBtnIn.Height) / 2
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight and UnitHeight are class-level settings. A value of 0 selects kg or cm,
            ' and any other value selects lb or in. The choice sets both the radio buttons and the
            ' converted value shown below.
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

            ' Weight is stored scaled by its Convert factor, so dividing gives kilograms, and the
            ' lb branch multiplies by 2.204623. With a Convert of 10, a stored 750 shows "75.0" in
            ' kg or "165.3" in lb. Zero weight leaves the box empty.
            If Device.PatientPara(PatNames.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = (Format((2.204623 * Device.PatientPara(PatNames.Weight).Value) / Device.PatientPara(PatNames.Weight).Convert, "0.0"))
                Else
                    Frm.TxtWeight.Text = (Format((Device.PatientPara(PatNames.Weight).Value) / Device.PatientPara(PatNames.Weight).Convert, "0.0"))
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If

            ' Height in cm is shown as the raw stored value. The inch branch multiplies by
            ' 0.393701 and rounds to whole inches, so a stored 180 shows 180 or 71 (70.87
            ' rounded). Zero leaves the box empty.
            If Device.PatientPara(PatNames.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    Frm.TxtHeight.Text = (Math.Round(Device.PatientPara(PatNames.Height).Value * 0.393701, 0))
                Else
                    Frm.TxtHeight.Text = CStr(Device.PatientPara(PatNames.Height).Value)
                End If

            Else
                Frm.TxtHeight.Text = ""
            End If


            'Height and Width of the panels and textboxes third column

            'BMI


            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlBMI.Left = PnlLeft
            Frm.PnlBMI.Top = BlTop
            ' The BMI and blood pressure panels share one row. BMI takes 40% of the row width, and
            ' BP starts 42% in and takes 58%, so together they end where the full rows end.
            Frm.PnlBMI.Width = PnlWidth * 0.4
            Frm.PnlBMI.Height = PnlHeight
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * PnlWidth
            Frm.LblBMI.Top = (PnlHeight - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            Frm.LblBMIValue.AutoSize = True
            ' The BMI value sits 2% of the row width to the right of the caption's width.
            Frm.LblBMIValue.Left = 0.04 * PnlWidth + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (PnlHeight - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'BP
            Frm.PnlBP.Left = PnlLeft + 0.42 * PnlWidth
            Frm.PnlBP.Top = BlTop
            Frm.PnlBP.Width = PnlWidth * 0.58
            Frm.PnlBP.Height = PnlHeight
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * PnlWidth
            Frm.LblBP.Top = (PnlHeight - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            ' Inside the BP panel, TxtMax sits at 60%, the slash at 75% and TxtMin at 80% of the
            ' BP panel width, each box 15% wide. The maximum therefore reads before the slash and
            ' the minimum after it.
            Frm.TxtMin.Height = PnlHeight * 0.9
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (PnlHeight - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black

            ' A stored value of zero for either pressure shows an empty box rather than "0".
            If Device.PatientPara(PatNames.PMin).Value <> 0 Then
                Frm.TxtMin.Text = CStr(Device.PatientPara(PatNames.PMin).Value)
            Else
                Frm.TxtMin.Text = ""
            End If

            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (PnlHeight - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.TxtMax.Height = PnlHeight * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (PnlHeight - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black

            If Device.PatientPara(PatNames.PMax).Value <> 0 Then
                Frm.TxtMax.Text = CStr(Device.PatientPara(PatNames.PMax).Value)
            Else
                Frm.TxtMax.Text = ""
            End If

            ' BMI is computed only when both boxes were filled, which happens only for non-zero
            ' stored weight and height. The extra height check keeps zero out of the divisor. Both
            ' values come from the stored parameters, not from the displayed lb or in text, so the
            ' unit choice does not change the BMI.
            Frm.LblBMIValue.Text = ""
            If Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "" Then
                If Device.PatientPara(PatNames.Height).Value <> 0 Then
                    Dim x As Single
                    Dim y As Single
                    x = Device.PatientPara(PatNames.Weight).Value / Device.PatientPara(PatNames.Weight).Convert  'in kg
                    y = Device.PatientPara(PatNames.Height).Value / Device.PatientPara(PatNames.Height).Convert  'in m

                    ' BMI = kg / m². For example, 75 / 1.80² = 23.15 gives "23.1". If weight
                    ' or height is missing, LblBMIValue stays empty.
                    Frm.LblBMIValue.Text = (Format(x / (y ^ 2), "0.0"))

                End If
            End If
            'Height and Width of the panels and textboxes fourth column

            'Insurance


            BlTop = BlTop + PnlHeight + BlLeft

            ' The insurance and GP rows continue column two under the shared BMI and BP row, with
            ' the same row spacing.
            Frm.PnlInsurance.Left = PnlLeft
            Frm.PnlInsurance.Top = BlTop
            Frm.PnlInsurance.Width = PnlWidth
            Frm.PnlInsurance.Height = PnlHeight
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * PnlWidth
            Frm.LblInsurance.Top = (PnlHeight - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            Frm.TxtInsurance.Height = PnlHeight * 0.9
            Frm.TxtInsurance.Width = PnlWidth * 0.6
            Frm.TxtInsurance.Left = 0.37 * PnlWidth
            Frm.TxtInsurance.Top = (PnlHeight - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = CStr(Device.PatientPara(PatNames.Insurance).Value)


            'GP

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.PnlGP.Left = PnlLeft
            Frm.PnlGP.Top = BlTop
            Frm.PnlGP.Width = PnlWidth
            Frm.PnlGP.Height = PnlHeight
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * PnlWidth
            Frm.LblGP.Top = (PnlHeight - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            Frm.TxtGP.Height = PnlHeight * 0.9
            Frm.TxtGP.Width = PnlWidth * 0.6
            Frm.TxtGP.Left = 0.37 * PnlWidth
            Frm.TxtGP.Top = (PnlHeight - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = CStr(Device.PatientPara(PatNames.PCP).Value)


            'Comment

            BlTop = BlTop + PnlHeight + BlLeft

            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' The comment caption is styled like a panel header rather than a row caption. It is
            ' offset by the header's left offset and sits 2% of the panel height below the next
            ' row top.
            Frm.LblComment.Left = PnlLeft + Frm.LblPatient.Left
            Frm.LblComment.Top = BlTop + 0.02 * Frm.PnlPatient.Height

            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = CStr(Device.PatientPara(PatNames.Note).Value)

            BlTop = BlTop + PnlHeight + BlLeft

            ' The comment box spans three row heights plus the two gaps between them, so its
            ' bottom lines up with where a third stacked row would end.
            Frm.TxtComment.Height = 3 * PnlHeight + 2 * BlLeft
            Frm.TxtComment.Width = PnlWidth
            Frm.TxtComment.Left = PnlLeft
            Frm.TxtComment.Top = BlTop
            Frm.TxtComment.Multiline = True

            ' After the comment box, BlTop leaves a double gap before the button row.
            BlTop = BlTop + Frm.TxtComment.Height + BlLeft * 2

            'BtnReset and BtnChange in the last line
            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            ' LblTest acts as a measuring label. It receives each button caption in turn, its
            ' Width is read after each, and the larger value is kept. Both buttons then get the
            ' same width, 2.5 times that value.
            LblWiMax = Frm.LblTest.Width
            Frm.LblTest.Text = PRFrmMain.PatLng(19)

            If LblWiMax < Frm.LblTest.Width Then
                LblWiMax = Frm.LblTest.Width 'takes the longer word of two
            End If


            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(19)

            'Height and Width of the BOS buttons

            Frm.BtnReset.Width = LblWiMax * 2.5
            Frm.BtnAccept.Width = LblWiMax * 2.5

            ' The buttons are one field row high and share the row top computed after the comment
            ' box.
            Frm.BtnReset.Height = PnlHeight
            Frm.BtnAccept.Height = PnlHeight

            'Top and Left positions
            Frm.BtnReset.Top = BlTop
            Frm.BtnAccept.Top = BlTop

            ' Accept is right-aligned with the comment box's right edge. Reset is placed two
            ' button widths further left, leaving a gap one button wide between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width

            ' The patient panel's final height ends just under the buttons, plus a bottom margin
            ' equal to the header's top offset. This replaces the provisional 45% height, and
            ' every outer panel sized below depends on it.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            'Design

            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = FrmWidth * 0.6

            ' The display panel starts 3% of the form height under the patient panel. Its height
            ' is 90% of the form minus the patient panel height, and the patient panel starts at
            ' 3%, so the display bottom always lands at 96% of the form height.
            Frm.PnlDisplay.Height = (FrmHeight * 0.9) - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * FrmHeight
            Frm.PnlDisplay.Left = FrmWidth * 0.04
            Frm.PnlDisplay.Parent = Frm
            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = FrmWidth * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' PnlCharacter sits to the right at 68% of the form width with 30% width, ending at
            ' 98%, and takes the same top and height as PnlDisplay.
            Frm.PnlCharacter.Left = (FrmWidth * 0.08) + (FrmWidth * 0.6)
            Frm.PnlCharacter.Parent = Frm

            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28) 'Pressure platement
            ' Both section headers reuse the patient header's offsets, so the three headings line
            ' up inside their panels.
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21) 'Status display
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top

            ' Row sizes for the lower panels are recomputed. The height below the first-row offset
            ' is split into six slots, 95% content and 5% spacing. With a display height of 400
            ' and a first-row top of 40, PnlHeight becomes 57 and Space 3. PnlWidth keeps its
            ' value from the patient section.
            PnlLeft = 0.01 * Frm.PnlPatient.Width
            BlTop = Frm.PnlPatID.Top
            PnlHeight = 0.95 * (Frm.PnlDisplay.Height - BlTop) / 6
            Space = 0.05 * (Frm.PnlDisplay.Height - BlTop) / 6

            'BLOWER in first row

            Frm.PnlBlower.Left = PnlLeft
            Frm.PnlBlower.Top = BlTop
            Frm.PnlBlower.Width = PnlWidth

            ' The blower panel is three slots tall, covering three rows and the two spaces between
            ' them. The pressure caption and the bar are placed within this height.
            Frm.PnlBlower.Height = PnlHeight * 3 + 2 * Space
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Icons are square at 40% of a row height, placed at 5% of the row width; captions
            ' start at 10%. The therapy, soft start and mask test rows repeat these offsets.
            Frm.PicBlower.Width = PnlHeight / 2.5
            Frm.PicBlower.Height = PnlHeight / 2.5
            Frm.PicBlower.Left = 0.05 * PnlWidth
            Frm.PicBlower.Top = (PnlHeight - Frm.PicBlower.Height) / 2

            Frm.LblBlower.AutoSize = True

            Frm.LblBlower.Left = 0.1 * PnlWidth
            Frm.LblBlower.Top = (PnlHeight - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)
            Dim lblDummy = New Label With {.Font = FontNormal, .Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)}
            ' lblDummy carries the on/off button text in the normal font. If 70% of a row is
            ' shorter than that label's height, the button is made 71% high and moved to 7.5% of a
            ' row from the top. Otherwise it is 70% high and centred.
            If 0.7 * PnlHeight < lblDummy.Height Then
                Frm.BtnOnoff.Height = 0.71 * PnlHeight
                Frm.BtnOnoff.Top = (0.15 * PnlHeight) / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * PnlHeight
                Frm.BtnOnoff.Top = (PnlHeight - Frm.BtnOnoff.Height) / 2
            End If

            ' The on/off button is 30% of the row width and right-aligned at 98% of it.
            Frm.BtnOnoff.Width = 0.3 * PnlWidth

            Frm.BtnOnoff.Left = (0.98 * PnlWidth) - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            BlTop = BlTop + Space + PnlHeight 'change plus line

            'PRESSURE
            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * PnlWidth
            ' The pressure caption sits 1.1 label heights above three row heights, near the bottom
            ' of the three-slot blower panel. Its unit label shares the same top at 40% of the row
            ' width.
            Frm.LblPressure.Top = PnlHeight * 3 - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34)

            Frm.LblPressureUnit.AutoSize = True

            Frm.LblPressureUnit.Left = 0.4 * PnlWidth
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = UnitPressure


            'PRESSUREBAR
            PRWidth = CInt(CInt(0.7 * PnlWidth) / 39)

            ' PRWidth is 70% of the row width divided by 39, in whole pixels. The colour gap is
            ' one twenty-eighth of three bar widths, but at least 2, and the background gap is
            ' half of it. With a row width of 300, 210 / 39 gives 5, 15 / 28 gives 1 and is raised
            ' to 2, and the background gap is 1.
            PnlCPWidth = CInt(3 * PRWidth)

            RatioAddColorBar = PnlCPWidth / 28

            If RatioAddColorBar < 2 Then 'always mininum 2 for color bar
                RatioAddColorBar = 2
            End If

            RatioAddPressureBack = RatioAddColorBar / 2

            LblWidth = 0

            ' The bar is built only when IsInitialized is False here, which is its value on entry
            ' because the two birthday flips cancel. On later calls the existing bar panels are
            ' kept without being resized.
            If Not Frm.IsInitialized Then
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * PnlHeight
                Frm.PnlBack.Height = PnlHeight
                ' PnlBack and PnlColor are 40 bar widths plus 21 colour gaps plus 20 background
                ' gaps wide. With the example numbers that is 200 + 42 + 20 = 262.
                Frm.PnlBack.Width = PRWidth * 40 + RatioAddColorBar * 21 + RatioAddPressureBack * 20
                Frm.PnlBack.Left = 0.1 * PnlWidth 'is constant

                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                ' PnlColor is a strip along the top of PnlBack, 10% of a row high, and holds the
                ' separator panels.
                Frm.PnlColor.Top = 0 'allways over the masktest
                Frm.PnlColor.Height = 0.1 * PnlHeight
                Frm.PnlColor.Width = PRWidth * 40 + RatioAddColorBar * 21 + RatioAddPressureBack * 20
                Frm.PnlColor.Left = 0 'is constant
                Frm.PnlColor.Parent = Frm.PnlBack

                ' The old separator panels are removed from PnlColor from the last index down
                ' before a fresh PnlArray replaces the collection, so a rebuild does not stack new
                ' panels on old ones.
                If Not PnlPressureBack Is Nothing Then
                    If PnlPressureBack.Count > 0 Then
                        For i = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                        Next
                    End If
                End If
                PnlPressureBack = New PnlArray(Frm)

                ' Separator i starts one colour gap plus one bar width in, plus i bar widths and
                ' the widths of the separators before it. Even indices are background-gap wide and
                ' odd ones colour-gap wide. With the example numbers, separator 0 covers x 7 to 8
                ' and separator 1 covers 13 to 15, exactly the gaps after bars 0 and 1.
                For i = 0 To 34

                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(i))

                    PnlPressureBack(i).Top = 0
                    PnlPressureBack(i).Height = 1 * PnlHeight
                    PnlPressureBack(i).Left = RatioAddColorBar + PRWidth + i * PRWidth + LblWidth 'constant panels

                    If i Mod 2 = 0 Then
                        PnlPressureBack(i).Width = RatioAddPressureBack
                        LblWidth = LblWidth + RatioAddPressureBack
                    Else
                        PnlPressureBack(i).Width = RatioAddColorBar
                        LblWidth = LblWidth + RatioAddColorBar
                    End If

                    PnlPressureBack(i).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)

                Next

                ' The old bar panels are cleared from PnlBack the same way, and LblWidth is reset
                ' so the bar offsets start again from zero.
                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For i = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                        Next
                    End If
                End If
                PnlPressureBar = New PnlArray(Frm)
                LblWidth = 0
                ' Bars 0 to 39 sit 15% of a row below the top of PnlBack and are 80% of a row
                ' high. Before bar i is placed, the offset grows by a colour gap for even i and a
                ' background gap for odd i. With the example numbers, the bar lefts are 2, 8, 15
                ' and 21, so the gaps between bars alternate 1 and 2.
                For i = 0 To 39

                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(i))

                    PnlPressureBar(i).Top = 0.15 * PnlHeight
                    PnlPressureBar(i).Height = 0.8 * PnlHeight
                    PnlPressureBar(i).Width = PRWidth

                    If i Mod 2 = 0 Then
                        LblWidth = LblWidth + RatioAddColorBar
                    Else
                        LblWidth = LblWidth + RatioAddPressureBack
                    End If

                    PnlPressureBar(i).Left = i * PRWidth + LblWidth
                    PnlPressureBar(i).BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                Next

                ' The scale labels 0, 10 and 20 are centred on the left edge, midpoint and right
                ' edge of PnlBack by subtracting half their own width. All three take their top
                ' from LblFirstPress's height, ending at 1.4 row heights.
                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "10"
                Frm.LblEndPress.Text = "20"

                Frm.LblFirstPress.Top = (PnlHeight * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblMiddlePress.Top = (PnlHeight * 1.4 - Frm.LblFirstPress.Height)
                Frm.LblEndPress.Top = (PnlHeight * 1.4 - Frm.LblFirstPress.Height)

                Frm.LblFirstPress.Left = (0.1 * PnlWidth - ((Frm.LblFirstPress.Width) * 0.5))
                Frm.LblMiddlePress.Left = (0.1 * PnlWidth + (0.5 * Frm.PnlBack.Width) - ((Frm.LblMiddlePress.Width) * 0.5))
                Frm.LblEndPress.Left = (0.1 * PnlWidth + Frm.PnlBack.Width - ((Frm.LblEndPress.Width) * 0.5))


            End If

            'Second column
            BlLeft = (2 * PnlLeft + Frm.PnlBlower.Width)

            BlTop = Frm.PnlPatID.Top
            ' The second display column starts one margin to the right of the blower panel. Its
            ' width is the rest of PnlDisplay less three margins, so it ends one margin before the
            ' right edge.
            BlWidth = Frm.PnlDisplay.Width - 3 * PnlLeft - PnlWidth
            BlHeight = PnlHeight

            'THERAPYACTION
            Frm.PnlTherapy.Left = BlLeft
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = BlWidth
            Frm.PnlTherapy.Height = BlHeight
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicTherapy.Width = PnlHeight / 2.5
            Frm.PicTherapy.Height = PnlHeight / 2.5
            Frm.PicTherapy.Left = 0.05 * PnlWidth
            Frm.PicTherapy.Top = (PnlHeight - Frm.PicTherapy.Height) / 2

            Frm.LblTherapy.AutoSize = True

            Frm.LblTherapy.Left = 0.1 * PnlWidth
            Frm.LblTherapy.Top = (PnlHeight - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            ' The therapy, soft start and mask test rows stack down this column one slot plus
            ' Space apart and are made visible here. Their icon and caption offsets use PnlWidth,
            ' not BlWidth.
            Frm.PnlTherapy.Visible = True


            'SOFTSTART
            BlTop = BlTop + Space + BlHeight

            Frm.PnlSoftstart.Left = BlLeft
            Frm.PnlSoftstart.Top = BlTop
            Frm.PnlSoftstart.Width = BlWidth
            Frm.PnlSoftstart.Height = BlHeight
            Frm.PnlSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            Frm.PicSoftstart.Width = PnlHeight / 2.5
            Frm.PicSoftstart.Height = PnlHeight / 2.5
            Frm.PicSoftstart.Left = 0.05 * PnlWidth
            Frm.PicSoftstart.Top = (PnlHeight - Frm.PicSoftstart.Height) / 2

            Frm.LblSoftstart.AutoSize = True

            Frm.LblSoftstart.Left = 0.1 * PnlWidth
            Frm.LblSoftstart.Top = (PnlHeight - Frm.LblSoftstart.Height) / 2
            Frm.LblSoftstart.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSoftstart.Text = PRFrmMain.PatLng(31)
            Frm.PnlSoftstart.Visible = True

            'MASKTEST
            BlTop = BlTop + Space + BlHeight

            Frm.PnlMasktest.Left = BlLeft
            Frm.PnlMasktest.Top = BlTop
            Frm.PnlMasktest.Width = BlWidth
            Frm.PnlMasktest.Height = BlHeight

            Frm.PnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            Frm.PicMasktest.Width = PnlHeight / 2.5
            Frm.PicMasktest.Height = PnlHeight / 2.5
            Frm.PicMasktest.Left = 0.05 * PnlWidth
            Frm.PicMasktest.Top = (PnlHeight - Frm.PicMasktest.Height) / 2

            Frm.LblMasktest.AutoSize = True
            Frm.LblMasktest.Left = 0.1 * PnlWidth
            Frm.LblMasktest.Top = (PnlHeight - Frm.LblMasktest.Height) / 2
            Frm.LblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMasktest.Text = PRFrmMain.PatLng(32)
            Frm.PnlMasktest.Visible = True


            ' Second row


            PnlLeft = 0.01 * Frm.PnlPatient.Width
            ' The status rows restart at the first-row top with the same left margin, each 65% of
            ' the row width and one slot plus Space apart.
            BlTop = Frm.PnlPatID.Top

            'Mode
            Frm.PnlMode.Left = PnlLeft
            Frm.PnlMode.Top = BlTop
            Frm.PnlMode.Width = 0.65 * PnlWidth
            Frm.PnlMode.Height = PnlHeight
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * PnlWidth
            Frm.LblMode.Top = (PnlHeight - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * PnlWidth
            Frm.LblModeValue.Top = (PnlHeight - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Mode 0 shows CPAP and hides the minimum-pressure row, and mode 2 shows FLEX and
            ' shows that row. Any other mode value leaves LblModeValue, LblStartPressure and the
            ' minimum-pressure visibility as they were. PnlMaxPressure is hidden in every case.
            Frm.PnlMaxPressure.Visible = False

            If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblModeValue.Text = "CPAP"
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            ElseIf Device.DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblModeValue.Text = "FLEX"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            End If

            'Startpressure
            BlTop = BlTop + Space + PnlHeight
            Frm.PnlStartPressure.Left = PnlLeft
            Frm.PnlStartPressure.Top = BlTop
            Frm.PnlStartPressure.Width = 0.65 * PnlWidth
            Frm.PnlStartPressure.Height = PnlHeight

            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Left = 0.02 * PnlWidth
            Frm.LblStartPressure.Top = (PnlHeight - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * PnlWidth
            Frm.LblStartPressureValue.Top = (PnlHeight - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)



            If Device.DevicePara(ParaNames.Mode).Value = 0 Then
                ' The start pressure is the CPAP or Flex pressure parameter divided by its Convert
                ' factor, then a space and the unit text. With a Convert of 10, a stored 100 shows
                ' "10" followed by the unit. Other modes leave the text unchanged.
                Frm.LblStartPressureValue.Text = (Device.DevicePara(ParaNames.PressCPAP).Value / Device.DevicePara(ParaNames.PressCPAP).Convert) & " " & UnitPressure
            ElseIf Device.DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblStartPressureValue.Text = (Device.DevicePara(ParaNames.PressFlex).Value / Device.DevicePara(ParaNames.PressFlex).Convert) & " " & UnitPressure
            End If

            'MinPressure

            Frm.PnlMinPressure.Left = PnlLeft
            Frm.PnlMinPressure.Width = 0.65 * PnlWidth
            Frm.PnlMinPressure.Height = PnlHeight
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
            Frm.LblMinPressure.Left = 0.02 * PnlWidth
            Frm.LblMinPressure.Top = (PnlHeight - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * PnlWidth
            Frm.LblMinPressureValue.Top = (PnlHeight - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Only in mode 2 does the minimum-pressure row take a slot and advance BlTop; in other
            ' modes the serial number row moves up into that slot. The row's value is FlexLevel
            ' divided by its Convert factor, followed by that parameter's own Unit text.
            If Device.DevicePara(ParaNames.Mode).Value = 2 Then
                BlTop = BlTop + Space + PnlHeight
                Frm.PnlMinPressure.Top = BlTop
                If Device.DevicePara(ParaNames.Mode).Value = 2 Then
                    Frm.LblMinPressureValue.Text = (Device.DevicePara(ParaNames.FlexLevel).Value / Device.DevicePara(ParaNames.FlexLevel).Convert) & " " & Device.DevicePara(ParaNames.FlexLevel).Unit
                End If
            End If


            'serial number
            BlTop = BlTop + Space + PnlHeight
            Frm.PnlSN.Left = PnlLeft
            Frm.PnlSN.Top = BlTop
            Frm.PnlSN.Width = 0.65 * PnlWidth
            Frm.PnlSN.Height = PnlHeight

            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * PnlWidth
            Frm.LblSN.Top = (PnlHeight - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * PnlWidth
            Frm.LblSNValue.Top = (PnlHeight - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            ' Left keeps at most the first 16 characters of the serial number; a shorter value is
            ' shown whole.
            Frm.LblSNValue.Text = Left(CType(Device.DevicePara(ParaNames.SerialNumber).Value, String), 16)


            'softwareversion
            BlTop = BlTop + Space + PnlHeight
            Frm.PnlSVersion.Left = PnlLeft
            Frm.PnlSVersion.Top = BlTop
            Frm.PnlSVersion.Width = 0.65 * PnlWidth
            Frm.PnlSVersion.Height = PnlHeight

            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * PnlWidth
            Frm.LblSVersion.Top = (PnlHeight - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * PnlWidth
            Frm.LblSVersionValue.Top = (PnlHeight - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The version splits into its integer part and its fraction as thousandths padded to
            ' three digits. For example, 1.5 shows "1.500" and 3.25 shows "3.250".
            Frm.LblSVersionValue.Text = CStr(Int(PrSWVersion)) & "." & Format((PrSWVersion - Int(PrSWVersion)) * 1000, "000")


            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            ' This is reached only when every step above succeeded. From here on, later calls skip
            ' the bar-building block.
            Frm.IsInitialized = True

        Catch ex As Exception

            ' Exceptions are swallowed. Without Debugvar nothing is reported, the controls keep
            ' the layout reached so far, and IsInitialized is not set True here. If the failure
            ' falls between the two birthday flips, IsInitialized stays inverted.
            If Debugvar Then
                ErrorMessage("DesignView(FrmPatient), " & ex.ToString, "AutoTREND")
            End If

        Finally
            ' The pen and string format from the start are released here however the Try block
            ' ends.
            PrStrokes.Dispose()
            strFormat.Dispose()
        End Try

    End Function


#End Region
#End Region

End Class
