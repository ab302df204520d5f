' Sizes, positions and fills the patient form's controls from the form's current size, the stored
' patient fields and the connected device's saved settings. DesignView works in three blocks. The
' first is the patient data panel, with two columns of label and textbox rows. The second is the
' lower-left overview panel, with three status tiles, an on/off button and a bar diagram. The
' third is the lower-right panel, with mode, pressures, flex values, serial number and software
' version. All positions derive from a few local measures (row height v, gap h, column width
' Breite, margin Abstand) and a running Y position, TrendAbstand, that each row advances by v + h.
' The form's IsInitialized flag decides whether the bar diagram is rebuilt, and the method sets it
' True at the end; the PnlPressureBack and PnlPressureBar fields keep the bars between calls.
Imports ObdeRa.ToolTip
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.gui
Imports ObdeRa.devicecmd
Imports ObdeRa.devicelog


Partial Public Class VetT2
    Inherits Device

    ''' <summary>
    ''' Has no Return statement, so a caller receives Nothing; its work is entirely side effects on
    ''' Frm and on the class fields Brush, PnlPressureBack and PnlPressureBar. Any exception is
    ''' caught and logged, which leaves the form partly laid out and skips the final IsInitialized =
    ''' True.
    ''' </summary>
    Public Overloads Function DesignView(ByVal Frm As FrmPatient)

        ' Shared layout measures: v is the row height, h the gap between rows, Breite the width of
        ' one column, Abstand the left offset of the current column, and TrendAbstand the running
        ' Y position of the next row.
        Dim Abstand, v, TrendAbstand, Breite As Long
        Dim SaeulenBreite As Long
        Dim BtnBreite, ModeBreite As Integer
        ' Ends up holding the wider of the two measured button captions, which then scales both
        ' buttons; it is not a midpoint.
        Dim Mid As Integer ' Mittelpunkt (ist das in der Mitte, oder nicht ?)
        ' Right and Bottom start as the form's width and height; Bottom is later overwritten with
        ' bar-gap widths inside the diagram cases, so it only means form height up to the sizing
        ' of PnlDisplay.
        Dim Right, Bottom As Long ' Rand
        Dim sf As Drawing.StringFormat
        ' h is one hundredth of the patient panel height; L is only used in the fallback diagram
        ' case, as half of the wider gap.
        Dim h, L As Long
        Dim R As Integer
        ' Pen and sf are created here and released in the Finally block on every path, including
        ' when an exception is logged.
        Dim Pen As New Drawing.Pen(Drawing.Color.DarkGoldenrod)
        Dim BMIWeight, BMIHeight As Single
        sf = New Drawing.StringFormat
        Dim PressUnit As String

        Try

            ' DisplayFormatControl makes the string format render control characters as visible
            ' glyphs instead of dropping them.
            sf.FormatFlags = Drawing.StringFormatFlags.DisplayFormatControl

            ' The class-level Brush is replaced on each call; disposing the previous one first
            ' keeps repeated layouts from leaving one undisposed brush behind per call.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New Drawing.SolidBrush(Drawing.Color.Black)


            'Temporarily keep formular size
            Right = Frm.Width
            ' These are read once; later resizing of the panels does not change them, so all
            ' percentages below refer to the form size at call time.
            Bottom = Frm.Height

            ' Set sizes and Font depending on Screen
            Fonts = FontNormal


            'Druckeinheit aus der Magneteinlesung uebergeben
            PressUnit = gui.ViewUtils.getUnitString(CInt(prDeviceHandle.devicePara(ParaNames.PressureUnit).Saved))

            ' Unit Setup Patientenmaske Menue
            With Frm.PnlPatient
                ' Percentages of the form size: on a 1000 x 800 form the panel becomes 940 wide,
                ' 360 high, 24 from the top and 40 from the left. The height is only provisional;
                ' it is recomputed from the button position near the end of the patient block.
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(Right * 0.94)
                .Height = CInt(Bottom * 0.45)
                .Top = CInt(Bottom * 0.03)
                .Left = CInt(Right * 0.04)
                .Parent = Frm
            End With
            ' Untermenues
            With Frm.LblPatient
                ' COLOR_FONT is stored as an OLE colour value, so it goes through
                ' ColorTranslator.FromOle; the same applies to every COLOR_PANEL and
                ' COLOR_BACKGROUND use below.
                .ForeColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.MnuLng(17)
                ' The title label sits at 3% of the panel width and 1.5% of its height; LblDisplay
                ' and LblCharacter later copy these same offsets.
                .Left = CInt(0.03 * Frm.PnlPatient.Width)
                .Top = CInt(0.015 * Frm.PnlPatient.Height)
            End With


            ' from here on
            ' we calculate//...
            ' and define Coordinates for our Control-Elements
            '

            ' Hoehe von Abstand
            v = CLng(0.1 * Frm.PnlPatient.Height)

            ' Breite
            Breite = CLng(0.9174468085106382 * (Frm.PnlPatient.Width / 2))
            '

            ' Abstand Linker Rand  ( 1/100 )
            Abstand = CLng(0.01 * Frm.PnlPatient.Width)
            '

            'Anfangsabstand
            TrendAbstand = CLng(0.12 * Frm.PnlPatient.Height)

            'Abstand v  / 100
            h = CLng(0.01 * Frm.PnlPatient.Height)

            'ID-Nummer
            With Frm.PnlPatID
                ' With the 940 x 360 panel above, the measures come out as v = 36, Breite =
                ' CLng(0.9174468085106382 * 470) = 431, Abstand = 9, h = 4 and a first row at
                ' TrendAbstand = 43. Each of the nine left-column rows repeats this
                ' panel/label/textbox pattern and moves down by v + h = 40.
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.LblPatID
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                ' Centres the label vertically inside a row of height v using its current height;
                ' for a 13-pixel label, (36 - 13) / 2 = 11.5 rounds to 12 under CInt's
                ' round-half-to-even.
                .Top = CInt((v - Frm.LblPatID.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(0)
            End With
            With Frm.TxtPatID
                ' Every text entry is 90% of the row height, 60% of the column width, and starts
                ' at 37% of the column, so labels up to about a third of the column fit to its
                ' left.
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtPatID.Height) / 2)
                .ForeColor = Color.Black
                .Text = PatientPara(PatientNames.ID).Value
            End With
            ' Advancing by v + h after each row is what stacks the rows; dropping one of these
            ' increments would draw two rows on top of each other.
            TrendAbstand += (v + h)

            ' Nachname
            With Frm.PnlLName
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With

            With Frm.LblLName
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblLName.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(1)

            End With

            With Frm.TxtLName
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtLName.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.LastName).Value


            End With


            TrendAbstand += (v + h)


            ' Vorname
            With Frm.PnlFName
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblFName
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblFName.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(2)
            End With
            With Frm.TxtFName
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtFName.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.FirstName).Value
            End With

            TrendAbstand += (v + h)


            ' Geschlecht
            With Frm.PnlSex
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.LblSex
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblSex.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(3)
            End With
            ' The two radio buttons split the 60% entry width in half, at 37% and 67% of the
            ' column. Their captions come from PatLng entries 16 and 17.
            Frm.RBtnMale.Height = CInt(v * 0.9)
            Frm.RBtnFemale.Height = CInt(v * 0.9)
            Frm.RBtnMale.Width = CInt((Breite * 0.6) / 2)
            Frm.RBtnFemale.Width = CInt((Breite * 0.6) / 2)
            Frm.RBtnMale.Left = CInt(0.37 * Breite)
            Frm.RBtnMale.Top = CInt((v - Frm.RBtnMale.Height) / 2)
            Frm.RBtnFemale.Left = CInt(0.67 * Breite)
            Frm.RBtnFemale.Top = CInt((v - Frm.RBtnFemale.Height) / 2)
            Frm.RBtnMale.ForeColor = Drawing.Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Drawing.Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)
            Frm.RBtnMale.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.RBtnFemale.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)


            ' please don't ask, it' patient related
            If PatientPara(PatientNames.Sex).Value = 1 Then
                ' The stored sex value 1 checks the first button and 2 the second; any other
                ' value, including 0, clears both so neither option is preselected.
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(PatientNames.Sex).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If

            TrendAbstand += (v + h)


            ' Birthday
            With Frm.PnlBirthday
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblBirthday
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblBirthday.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(4)

            End With
            With Frm.TxtBirthday
                .Height = CInt(v * 0.9)
                ' Uses the panel width, which equals Breite at this point, so the box is the same
                ' 60% width as the other entries.
                .Width = CInt(Frm.PnlBirthday.Width * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtBirthday.Height) / 2)
                .ForeColor = Drawing.Color.Black

            End With
            ' The flag is inverted here and inverted back after the date text is written, so
            ' during that one assignment any code reading IsInitialized sees the opposite value;
            ' afterwards it is unchanged.
            Frm.IsInitialized = Not Frm.IsInitialized

            ' A stored birthday of 0 means no date, and the box is emptied instead of decoded.
            If PatientPara(PatientNames.Birthday).Value <> 0 Then
                Dim myDate As Date

                With Frm.TxtBirthday
                    ' The birthday is packed as year * 65536 + month * 256 + day; for example
                    ' 129762577 gives year 1980, month (129762577 \ 256) And 255 = 5, day 17. An
                    ' out-of-range month or day is passed to DateSerial, which rolls it over into
                    ' the neighbouring month or year.
                    myDate = DateSerial(CInt(PatientPara(PatientNames.Birthday).Value \ 65536), CInt((PatientPara(PatientNames.Birthday).Value \ 256) And 255), CInt(PatientPara(PatientNames.Birthday).Value And 255))
                    .Text = myDate.ToShortDateString
                End With
            Else
                ' Clearing the text also overwrites any date left from a previous call on the same
                ' form.
                Frm.TxtBirthday.Text = ""

            End If
            Frm.IsInitialized = Not Frm.IsInitialized

            TrendAbstand += (v + h)


            ' Strasse
            With Frm.PnlStreet
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblStreet
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblStreet.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(5)

            End With
            With Frm.TxtStreet
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtStreet.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.Street).Value
            End With

            TrendAbstand += (v + h)


            ' Postleitzahl
            With Frm.PnlCity
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblCity
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblCity.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(6)

            End With
            With Frm.TxtCity
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                ' Positioned from the panel width instead of Breite; since the panel was just
                ' given width Breite, the result is the same 37% offset as every other row.
                .Left = CInt(0.37 * Frm.PnlCity.Width)
                .Top = CInt((v - Frm.TxtCity.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.City).Value
            End With

            TrendAbstand += (v + h)
            ' Ort
            With Frm.PnlZipCode
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblZipCode
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblZipCode.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(7)

            End With
            With Frm.TxtZipCode
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtZipCode.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.Zip).Value
            End With


            TrendAbstand += (v + h)


            ' Telefon
            With Frm.PnlPhone
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblPhone
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblPhone.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(8)

            End With
            With Frm.TxtPhone
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtPhone.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.Phone).Value
            End With

            ' Weight
            TrendAbstand = Frm.PnlPatID.Top
            ' Switches to the right column and restarts at the first row's Y. For a 940-wide panel
            ' the offset is CLng(0.5312765957446809 * 940) = 499, which leaves a gap after the
            ' left column ending at 9 + 431 = 440.
            Abstand = CLng(0.5312765957446809 * Frm.PnlPatient.Width)
            With Frm.PnlWeight
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblWeight
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblWeight.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(9)

            End With
            With Frm.TxtWeight
                .Height = CInt(v * 0.9)
                ' The weight box is only 20% wide, leaving room for the unit label at 58% and two
                ' unit radio buttons at 68% and 83%, each 15% of the column.
                .Width = CInt(Breite * 0.2)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtWeight.Height) / 2)
                .ForeColor = Drawing.Color.Black

            End With
            With Frm.LblWeightUnit
                .AutoSize = True
                .Left = CInt(0.58 * Breite)
                .Top = CInt((v - Frm.LblWeightUnit.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            ' Weight and height rows share the same grid, so kg/lb and cm/in buttons line up
            ' vertically.
            Frm.RBtnKg.Height = CInt(v * 0.9)
            Frm.RBtnLb.Height = CInt(v * 0.9)
            Frm.RBtnKg.Width = CInt(Breite * 0.15)
            Frm.RBtnLb.Width = CInt(Breite * 0.15)
            Frm.RBtnKg.Left = CInt(0.68 * Breite)
            Frm.RBtnKg.Top = CInt((v - Frm.RBtnKg.Height) / 2)
            Frm.RBtnLb.Left = CInt(0.83 * Breite)
            Frm.RBtnLb.Top = CInt((v - Frm.RBtnLb.Height) / 2)
            Frm.RBtnKg.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.RBtnLb.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            TrendAbstand += (v + h)


            ' Height
            With Frm.PnlHeight
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblHeight
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblHeight.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(10)

            End With
            With Frm.TxtHeight
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.2)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtHeight.Height) / 2)
                .ForeColor = Drawing.Color.Black
            End With
            With Frm.LblHeightUnit
                .AutoSize = True
                .Left = CInt(0.58 * Breite)
                .Top = CInt((v - Frm.LblHeightUnit.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            Frm.RBtnCm.Height = CInt(v * 0.9)
            Frm.RBtnIn.Height = CInt(v * 0.9)
            Frm.RBtnCm.Width = CInt(Breite * 0.15)
            Frm.RBtnIn.Width = CInt(Breite * 0.15)
            Frm.RBtnCm.Left = CInt(0.68 * Breite)
            Frm.RBtnCm.Top = CInt((v - Frm.RBtnCm.Height) / 2)
            Frm.RBtnIn.Left = CInt(0.83 * Breite)
            Frm.RBtnIn.Top = CInt((v - Frm.RBtnIn.Height) / 2)
            Frm.RBtnCm.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.RBtnIn.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            ' UnitWeight and UnitHeight of 0 select metric; any other value selects pounds or
            ' inches. The unit label text follows the same choice, and the numbers below are
            ' converted to match.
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

            If (PatientPara(PatientNames.Weight).Value <> 0) Then
                If (UnitWeight = 1) Then
                    ' Stored weight divided by its Convert factor gives kilograms; for pounds it
                    ' is first multiplied by 2.204623. For example, Value 750 with Convert 10
                    ' shows 75.0 in kg or 165.3 in lb.
                    Frm.TxtWeight.Text = Format((2.204623 * PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format((PatientPara(PatientNames.Weight).Value) / PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                ' Zero weight is shown as an empty box, and the BMI step below uses that empty
                ' text to skip the calculation.
                Frm.TxtWeight.Text = ""

            End If

            If (PatientPara(PatientNames.Height).Value <> 0) Then
                If (UnitHeight = 1) Then
                    ' The stored height is used as centimetres without dividing by Convert here,
                    ' and for inches it is multiplied by 0.393701 and rounded to a whole number:
                    ' 180 becomes 70.87, shown as 71.
                    Frm.TxtHeight.Text = Math.Round(PatientPara(PatientNames.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(PatientNames.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If

            TrendAbstand += (v + h)


            ' BMI
            With Frm.PnlBMI
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                ' BMI and blood pressure share one row: BMI takes 40% of the column and BP starts
                ' at 42% with 58% width, leaving a 2% gap.
                .Width = CInt(Breite * 0.4)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblBMI
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblBMI.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(11)

            End With
            With Frm.LblBMIValue
                .AutoSize = True
                ' The BMI value is placed right after the BMI caption's actual width plus 4% of
                ' the column, so a longer caption pushes the value right.
                .Left = CInt((0.04 * Breite) + Frm.LblBMI.Width)
                .Top = CInt((v - Frm.LblBMIValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With

            With Frm.PnlBP
                .Left = CInt(Abstand + (0.42 * Breite))
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite * 0.58)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblBP
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblBP.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(12)
            End With
            With Frm.TxtMin
                .Height = CInt(v * 0.9)
                .Width = CInt(Frm.PnlBP.Width * 0.15)
                ' Within the BP panel, systolic (TxtMax) sits at 60%, the slash at 75% and
                ' diastolic (TxtMin) at 80%, so the row reads systolic/diastolic left to right.
                .Left = CInt(0.8 * Frm.PnlBP.Width)
                .Top = CInt((v - Frm.TxtMin.Height) / 2)
                .ForeColor = Drawing.Color.Black
            End With
            ' A stored pressure of 0 is shown as an empty box, as is a zero systolic value below.
            If (PatientPara(PatientNames.BPdias).Value <> 0) Then
                Frm.TxtMin.Text = PatientPara(PatientNames.BPdias).Value
            Else
                Frm.TxtMin.Text = ""
            End If

            With Frm.LblSlash
                .AutoSize = True
                .Text = "/"
                .Left = CInt(0.75 * Frm.PnlBP.Width)
                .Top = CInt((v - Frm.LblSlash.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.TxtMax
                .Height = CInt(v * 0.9)
                .Width = CInt(Frm.PnlBP.Width * 0.15)
                .Left = CInt(0.6 * Frm.PnlBP.Width)
                .Top = CInt((v - Frm.TxtMax.Height) / 2)
                .ForeColor = Drawing.Color.Black
            End With
            If (PatientPara(PatientNames.BPsys).Value <> 0) Then
                Frm.TxtMax.Text = PatientPara(PatientNames.BPsys).Value
            Else
                Frm.TxtMax.Text = ""

            End If

            'Berechnung des Bodymass Index
            If (Frm.TxtWeight.Text <> "" And Frm.TxtHeight.Text <> "") Then

                ' BMI always uses metric values, whatever display units were chosen: weight in kg
                ' over height in metres squared. For example, weight 750 / 10 = 75 and height 180
                ' / 1 / 100 = 1.8 give 75 / 3.24 = 23.1. If either box is empty or the stored
                ' height is 0, the value label keeps whatever text it had.
                If (PatientPara(PatientNames.Height).Value <> 0) Then
                    BMIWeight = (PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert)
                    BMIHeight = (PatientPara(PatientNames.Height).Value / PatientPara(PatientNames.Height).Convert / 100)
                    Frm.LblBMIValue.Text = Format(BMIWeight / (BMIHeight ^ 2), "0.0")
                End If

            End If

            ' After BMI/BP the right column continues with insurance and GP rows at the same
            ' 40-pixel spacing.
            TrendAbstand += (v + h)

            ' Insurance
            With Frm.PnlInsurance
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblInsurance
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblInsurance.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(13)

            End With
            With Frm.TxtInsurance
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtInsurance.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.Insurance).Value
            End With


            TrendAbstand += (v + h)

            'General Practitioner
            With Frm.PnlGP
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblGP
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblGP.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(14)

            End With
            With Frm.TxtGP
                .Height = CInt(v * 0.9)
                .Width = CInt(Breite * 0.6)
                .Left = CInt(0.37 * Breite)
                .Top = CInt((v - Frm.TxtGP.Height) / 2)
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.Physician).Value
            End With

            TrendAbstand += (v + h)

            ' Bemerkungen
            With Frm.LblComment
                .ForeColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.PatLng(15)
                ' The comments caption is indented by the column offset plus the title label's
                ' offset and dropped by 2% of the panel height below the current row.
                .Left = CInt(Abstand + Frm.LblPatient.Left)
                .Top = CInt(TrendAbstand + (0.02 * Frm.PnlPatient.Height))
            End With

            With Frm.TxtComment
                .ForeColor = Drawing.Color.Black
                .Text = PatientPara(PatientNames.Comment).Value
            End With

            ' Comments var height
            TrendAbstand += (v + h)
            With Frm.TxtComment
                ' The comment box spans three rows including their two gaps, 3v + 2h: 3 * 36 + 2 *
                ' 4 = 116 with the sample sizes.
                .Height = CInt(3 * v + (2 * h))
                .Width = CInt(Breite)
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Multiline = True
            End With

            ' The buttons go two gaps below the comment box rather than one.
            TrendAbstand += (Frm.TxtComment.Height + (h * 2))

            ' Button Reset
            With Frm.LblTest
                ' LblTest is used only as a measuring label: it receives each button caption in
                ' turn so both widths can be compared before the real buttons are sized.
                .Text = PRFrmMain.PatLng(18)
            End With
            Mid = Frm.LblTest.Width
            With Frm.LblTest
                .Text = PRFrmMain.PatLng(19)
            End With
            ' Keeps the larger of the two caption widths so both buttons get the same width and
            ' neither caption is clipped.
            If (Mid < Frm.LblTest.Width) Then
                Mid = Frm.LblTest.Width
            End If

            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(19)


            ' Buttons are 2.5 times the widest caption; captions of 60 and 80 pixels give
            ' 200-pixel buttons.
            Frm.BtnReset.Width = CInt(Mid * 2.5)
            Frm.BtnAccept.Width = CInt(Mid * 2.5)
            Frm.BtnReset.Height = CInt(v)
            Frm.BtnAccept.Height = CInt(v)
            Frm.BtnReset.Top = CInt(TrendAbstand)
            Frm.BtnAccept.Top = CInt(TrendAbstand)
            ' Accept is right-aligned to the comment box edge, and Reset is placed two button
            ' widths further left, leaving a one-button-width gap between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - (2 * Frm.BtnAccept.Width)

            ' The panel height is replaced so it ends just below the buttons, with a bottom margin
            ' equal to the title label's top offset. With the sample numbers the comment box
            ' starts at 283, the buttons at 283 + 116 + 8 = 407, and the panel becomes 407 + 36 +
            ' 5 = 448 high.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top


            ' ----------------------------------------------------------------------------
            ' Patient Masks ÜBERSICHT
            '------------------------------------------------------------------------------

            Abstand = CLng(0.01 * Frm.PnlPatient.Width)

            ' Abstand is reset to the 1% margin just before this, undoing the right-column offset.
            ' The overview panel fills the space under the patient panel: 800 * 0.9 - 448 = 272
            ' high, starting 24 pixels below it at 496, and as wide as one column plus two
            ' margins.
            With Frm.PnlDisplay
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(Breite + (2 * Abstand))
                .Height = CInt((Bottom * 0.9) - Frm.PnlPatient.Height)
                .Top = CInt(Frm.PnlPatient.Top + Frm.PnlPatient.Height + (0.03 * Bottom))
                .Left = CInt(Right * 0.04)
                .Parent = Frm
            End With
            With Frm.PnlCharacter
                .BorderStyle = BorderStyle.Fixed3D
                .Width = CInt(2 * Abstand + Breite)
                .Height = Frm.PnlDisplay.Height
                .Top = Frm.PnlDisplay.Top
                ' Aligns the right overview panel's right edge with the patient panel's right
                ' edge, so both lower panels line up with the frame above.
                .Left = Frm.PnlPatient.Left + (Frm.PnlPatient.Width - Frm.PnlCharacter.Width)
                .Parent = Frm
            End With
            With Frm.LblDisplay
                .ForeColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.PatLng(28)
                ' Both overview titles reuse the patient title's offsets, so the three panel
                ' captions sit at the same relative position.
                .Left = Frm.LblPatient.Left
                .Top = Frm.LblPatient.Top
            End With

            With Frm.LblCharacter
                .ForeColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.PatLng(21)
                .Left = Frm.LblPatient.Left
                .Top = Frm.LblPatient.Top
            End With

            TrendAbstand = Frm.PnlPatID.Top
            ' Three equal tiles with margins between them: (431 - 18) / 3 rounds to 138, giving
            ' lefts of 9, 147 and 285.
            BtnBreite = CInt((Breite - 2 * Abstand) / 3) ' Breite eines Buttons

            ' Therapie
            With Frm.PnlTherapy
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = BtnBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.PicTherapy
                ' Each tile icon is a square of v / 2.5 (about 14 pixels for v = 36) at 5% of the
                ' column, with its caption starting at 10%.
                .Width = CInt(v / 2.5)
                .Height = CInt(v / 2.5)
                .Left = CInt(0.05 * Breite)
                .Top = CInt((v - Frm.PicTherapy.Height) / 2)
            End With

            With Frm.LblTherapy
                .AutoSize = True
                .Left = CInt(0.1 * Breite)
                .Top = CInt((v - Frm.LblTherapy.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(30)

            End With
            ' The three tiles are made visible unconditionally on every call.
            Frm.PnlTherapy.Visible = True


            ' Softstart
            With Frm.PnlSoftstart
                .Left = CInt(2 * Abstand + BtnBreite)
                .Top = CInt(TrendAbstand)
                .Width = BtnBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.PicSoftstart
                .Width = CInt(v / 2.5)
                .Height = CInt(v / 2.5)
                .Left = CInt(0.05 * Breite)
                .Top = CInt((v - Frm.PicSoftstart.Height) / 2)
            End With

            With Frm.LblSoftstart
                .AutoSize = True
                .Left = CInt(0.1 * Breite)
                .Top = CInt((v - Frm.LblSoftstart.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(31)

            End With
            Frm.PnlSoftstart.Visible = True


            ' Mask Test
            With Frm.PnlMasktest
                .Left = CInt(3 * Abstand + (2 * BtnBreite))
                .Top = CInt(TrendAbstand)
                .Width = BtnBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.PicMasktest
                .Width = CInt(v / 2.5)
                .Height = CInt(v / 2.5)
                .Left = CInt(0.05 * Breite)
                .Top = CInt((v - Frm.PicMasktest.Height) / 2)
            End With

            With Frm.LblMasktest
                .AutoSize = True
                .Left = CInt(0.1 * Breite)
                .Top = CInt((v - Frm.LblMasktest.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(32)

            End With
            Frm.PnlMasktest.Visible = True

            TrendAbstand += (h + v)


            ' Therapy
            With Frm.PnlBlower
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = CInt(Breite)
                ' The blower panel spans the next three row heights plus two gaps and holds the
                ' on/off button, the pressure caption and the bar diagram.
                .Height = CInt((v * 3) + (2 * h))
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With

            ' The blower icon and caption are hidden on every call, so the panel shows only the
            ' button, pressure labels and diagram.
            Frm.PicBlower.Visible = False
            Frm.LblBlower.Visible = False

            ' A throwaway label with the normal font and the button's caption is used only to
            ' measure how tall that text renders.
            Dim fontBtnLabel As New Label()
            fontBtnLabel.AutoSize = True
            fontBtnLabel.Font = FontNormal
            fontBtnLabel.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            ' If the caption is taller than 70% of a row, the button gets 71% of the row and a
            ' fixed top of 7.5% of v; otherwise it is 70% high and centred. With v = 36 and a
            ' fitting caption: height 25, top (36 - 25) / 2 = 5.5, which rounds to 6.
            If (0.7 * v < fontBtnLabel.Height) Then
                Frm.BtnOnoff.Height = CInt(0.71 * v)
                Frm.BtnOnoff.Top = CInt((0.15) * v / 2)
            Else
                Frm.BtnOnoff.Height = CInt(0.7 * v)
                Frm.BtnOnoff.Top = CInt((v - Frm.BtnOnoff.Height) / 2)
            End If

            Frm.BtnOnoff.Width = CInt(0.3 * Breite)
            ' The button takes 30% of the column and is right-aligned to 98% of it.
            Frm.BtnOnoff.Left = CInt((0.98 * Breite) - Frm.BtnOnoff.Width)
            Frm.BtnOnoff.BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            TrendAbstand += (h + v)


            ' Druck-Symbol
            With Frm.LblPressure
                .AutoSize = True
                .Left = CInt(0.1 * Breite)
                ' The pressure caption is lifted by 1.1 times its own height from 3v, which places
                ' it near the bottom of the three-row blower panel; the unit label copies this Top
                ' so both share a line.
                .Top = CInt(((v * 3) - (1.1 * Frm.LblPressure.Height)))
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(34)

            End With
            With Frm.LblPressureUnit
                .AutoSize = True
                .Left = CInt(0.4 * Breite)
                .Top = Frm.LblPressure.Top
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PressUnit
            End With

            ' Pressure-Diagramm

            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                ' Devices in this list get a 60-bar diagram with fixed 2-pixel gaps; the next case
                ' gets 50 bars, and all others get 40 bars with alternating gap widths. The device
                ' ID comes from the singleton device model, not from this class.
                Case devicedef.AcceptedDevices.VECTORETST30.ID, AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.TREND2ST30.ID, AcceptedDevices.MELODY4ST30.ID, AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.CARATETIST30.ID, AcceptedDevices.ATMOIVORYST30.ID

                    ' Bar width is 94% of the column split into 60, minus the gap: CLng(0.94 * 431
                    ' / 60) = 7, then 5. Bottom now means gap width, not form height.
                    SaeulenBreite = CLng(0.94 * Breite / 60) 'Breite einer Säule
                    Bottom = 2 ' Breite zwischen den Säulen
                    SaeulenBreite -= 2

                    ' The diagram is only built while the form flag is False; since the method
                    ' sets it True at the end, later calls on the same form keep the existing
                    ' bars, scale labels and sizes.
                    If (Frm.IsInitialized = False) Then
                        With Frm.PnlBack
                            .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                            .Top = CInt(1.3 * v)
                            .Height = CInt(v)
                            ' Total width is 60 bars plus 61 gaps, one before each bar and one
                            ' after the last: 5 * 60 + 2 * 61 = 422.
                            .Width = Convert.ToInt32((SaeulenBreite * 60) + (Bottom * 61))
                            .Left = CInt(0.03 * Breite)
                        End With

                        ' PnlColor is a strip 10% of a row high across the top of PnlBack, sized
                        ' to the same total width; it holds the separators.
                        With Frm.PnlColor
                            .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                            .Top = 0
                            .Height = CInt(0.1 * v)
                            .Width = Convert.ToInt32((SaeulenBreite * 60) + (Bottom * 61))
                            .Left = 0
                            .Parent = Frm.PnlBack
                        End With

                        ' Removes the previous separators from PnlColor in reverse index order
                        ' before the array is replaced, so rebuilding never leaves old panels on
                        ' screen.
                        If (Not (PnlPressureBack Is Nothing)) Then
                            If PnlPressureBack.Count > 0 Then
                                For i = (PnlPressureBack.Count - 1) To 0 Step -1

                                    Frm.PnlColor.Controls.Remove(PnlPressureBack(i))

                                Next i
                            End If
                        End If
                        ' A fresh PnlArray replaces the old one; the field keeps it so the next
                        ' rebuild can find and remove these panels.
                        PnlPressureBack = New PnlArray(Frm)
                        Dim temp As Long = 0

                        For i = 0 To 58

                            PnlPressureBack.AddNewPanel()
                            Frm.PnlColor.Controls.Add(PnlPressureBack.Item(i))
                            PnlPressureBack.Item(i).Top = 0
                            PnlPressureBack.Item(i).Height = CInt(v)

                            ' Separator i fills the gap right after bar i: left = 2 + 5 + 5i + 2i
                            ' = 7 + 7i, width 2. Bar i ends exactly at 2 + 7i + 5 = 7 + 7i, so
                            ' there are 59 separators for the 59 inner gaps.
                            PnlPressureBack.Item(i).Left = Convert.ToInt32(Bottom + SaeulenBreite + (i * SaeulenBreite) + temp)
                            PnlPressureBack.Item(i).Width = Convert.ToInt32(Bottom)
                            temp += Bottom

                            PnlPressureBack.Item(i).BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                        Next i

                        If (Not (PnlPressureBar Is Nothing)) Then
                            If PnlPressureBar.Count > 0 Then
                                For i = (PnlPressureBar.Count - 1) To 0 Step -1

                                    Frm.PnlBack.Controls.Remove(PnlPressureBar(i))

                                Next i
                            End If
                        End If
                        ' Old bars are removed from PnlBack, not PnlColor, because that is where
                        ' they were added.
                        PnlPressureBar = New PnlArray(Frm)
                        temp = 0

                        For i = 0 To 59
                            PnlPressureBar.AddNewPanel()
                            Frm.PnlBack.Controls.Add(PnlPressureBar.Item(i))
                            PnlPressureBar.Item(i).Top = CInt(0.15 * v)
                            PnlPressureBar.Item(i).Height = CInt(0.8 * v)
                            PnlPressureBar.Item(i).Width = Convert.ToInt32(SaeulenBreite)
                            temp += Bottom
                            ' temp is increased before use, so every bar is preceded by a gap: bar
                            ' 0 at 2, bar 1 at 9, bar i at 7i + 2.
                            PnlPressureBar.Item(i).Left = Convert.ToInt32((i * SaeulenBreite) + temp)
                            PnlPressureBar.Item(i).BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

                        Next i


                        ' The scale labels read 0, 15 and 30 under the start, middle and end of
                        ' PnlBack; all three take their Top from LblFirstPress so they share one
                        ' line.
                        Frm.LblFirstPress.Text = "0"
                        Frm.LblMiddlePress.Text = "15"
                        Frm.LblEndPress.Text = "30"
                        Frm.LblFirstPress.Top = CInt(((v * 1.4) - Frm.LblFirstPress.Height))
                        Frm.LblMiddlePress.Top = CInt(((v * 1.4) - Frm.LblFirstPress.Height))
                        Frm.LblEndPress.Top = CInt(((v * 1.4) - Frm.LblFirstPress.Height))
                        ' Each scale label is centred on its point by subtracting half its own
                        ' width from the column offset plus 0, 0.5 or 1 times the diagram width.
                        Frm.LblFirstPress.Left = CInt(((0.03 * Breite) - (Frm.LblFirstPress.Width * 0.5)))
                        Frm.LblMiddlePress.Left = CInt((0.03 * Breite + (0.5 * Frm.PnlBack.Width) - (Frm.LblMiddlePress.Width * 0.5)))
                        Frm.LblEndPress.Left = CInt(((0.03 * Breite) + Frm.PnlBack.Width - (Frm.LblEndPress.Width * 0.5)))

                    End If

                ' Same construction as the 60-bar case with 50 bars and scale 0, 12.5, 25. With
                ' Breite 431: CLng(0.94 * 431 / 50) = 8, then 6, and width 6 * 50 + 2 * 51 = 402.
                Case devicedef.AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                    SaeulenBreite = CLng(0.94 * Breite / 50) 'Breite einer Säule
                    Bottom = 2 ' Breite zwischen den Säulen
                    SaeulenBreite -= 2

                    If (Frm.IsInitialized = False) Then
                        With Frm.PnlBack
                            .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                            .Top = CInt(1.3 * v)
                            .Height = CInt(v)
                            .Width = Convert.ToInt32((SaeulenBreite * 50) + (Bottom * 51))
                            .Left = CInt(0.03 * Breite)
                        End With

                        With Frm.PnlColor
                            .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                            .Top = 0
                            .Height = CInt(0.1 * v)
                            .Width = Convert.ToInt32((SaeulenBreite * 50) + (Bottom * 51))
                            .Left = 0
                            .Parent = Frm.PnlBack
                        End With

                        If (Not (PnlPressureBack Is Nothing)) Then
                            If PnlPressureBack.Count > 0 Then
                                For i = (PnlPressureBack.Count - 1) To 0 Step -1
                                    Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                                Next i
                            End If
                        End If

                        PnlPressureBack = New PnlArray(Frm)
                        Dim temp As Long = 0

                        ' 49 separators for the 49 gaps between 50 bars, using the same 7 + 7i
                        ' style placement scaled to this bar width.
                        For i = 0 To 48

                            PnlPressureBack.AddNewPanel()
                            Frm.PnlColor.Controls.Add(PnlPressureBack.Item(i))
                            PnlPressureBack.Item(i).Top = 0
                            PnlPressureBack.Item(i).Height = CInt(v)

                            PnlPressureBack.Item(i).Left = Convert.ToInt32(Bottom + SaeulenBreite + (i * SaeulenBreite) + temp)
                            PnlPressureBack.Item(i).Width = Convert.ToInt32(Bottom)
                            temp += Bottom

                            PnlPressureBack.Item(i).BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                        Next i

                        If (Not PnlPressureBar Is Nothing) Then
                            If PnlPressureBar.Count > 0 Then
                                For i = (PnlPressureBar.Count - 1) To 0 Step -1
                                    Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                                Next i
                            End If
                        End If
                        PnlPressureBar = New PnlArray(Frm)
                        temp = 0

                        For i = 0 To 49

                            PnlPressureBar.AddNewPanel()
                            Frm.PnlBack.Controls.Add(PnlPressureBar.Item(i))
                            PnlPressureBar.Item(i).Top = CInt(0.15 * v)
                            PnlPressureBar.Item(i).Height = CInt(0.8 * v)
                            PnlPressureBar.Item(i).Width = Convert.ToInt32(SaeulenBreite)
                            temp += Bottom
                            PnlPressureBar.Item(i).Left = Convert.ToInt32((i * SaeulenBreite) + temp)
                            PnlPressureBar.Item(i).BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

                        Next i


                        ' The middle label is the literal "12.5" with a dot, regardless of
                        ' regional decimal settings.
                        Frm.LblFirstPress.Text = "0"
                        Frm.LblMiddlePress.Text = "12.5"
                        Frm.LblEndPress.Text = "25"
                        Frm.LblFirstPress.Top = CInt(((v * 1.4) - Frm.LblFirstPress.Height))
                        Frm.LblMiddlePress.Top = CInt(((v * 1.4) - Frm.LblFirstPress.Height))
                        Frm.LblEndPress.Top = CInt(((v * 1.4) - Frm.LblFirstPress.Height))
                        Frm.LblFirstPress.Left = CInt(((0.03 * Breite) - (Frm.LblFirstPress.Width * 0.5)))
                        Frm.LblMiddlePress.Left = CInt((0.03 * Breite + (0.5 * Frm.PnlBack.Width) - (Frm.LblMiddlePress.Width * 0.5)))
                        Frm.LblEndPress.Left = CInt(((0.03 * Breite) + Frm.PnlBack.Width - (Frm.LblEndPress.Width * 0.5)))

                    End If


                Case Else

                    ' Fallback diagram with 40 bars. With Breite 431: CInt(0.7 * 431) = 302, 302 /
                    ' 39 rounds to 8 for the bar width, temp = 24, and 24 / 28 rounds to 1 for
                    ' Bottom.
                    SaeulenBreite = CInt(CInt(0.7 * Breite) / 39) ' Breite von Pressurebar
                    Dim temp As Long = CInt(3 * SaeulenBreite) ' Breite der Achsenbeschriftung
                    Bottom = CLng(temp / 28) 'Breite einer kleinen Säule
                    ' The wider gap is held at a minimum of 2 pixels so the narrower gap L below
                    ' never rounds to zero.
                    If (Bottom < 2) Then
                        Bottom = 2
                    End If
                    ' L is half of Bottom, rounded half-to-even by CLng: Bottom 2 gives 1, Bottom
                    ' 3 gives 2.
                    L = CLng(Bottom / 2) ' Breite einer groszen Säule
                    temp = 0 ' Summe der Breiten
                    If (Frm.IsInitialized = False) Then
                        With Frm.PnlBack
                            .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)
                            .Top = CInt(1.3 * v)
                            .Height = CInt(v)
                            ' Width is 40 bars plus 21 wide gaps plus 20 narrow gaps: 8 * 40 + 2 *
                            ' 21 + 1 * 20 = 382 with the sample numbers.
                            .Width = CInt((SaeulenBreite * 40) + (Bottom * 21) + (L * 20))
                            .Left = CInt(0.1 * Breite)

                        End With

                        With Frm.PnlColor
                            .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                            .Top = 0
                            .Height = CInt(0.1 * v)
                            .Width = CInt((SaeulenBreite * 40) + (Bottom * 21) + (L * 20))
                            .Left = 0

                            .Parent = Frm.PnlBack
                        End With

                        If (Not (PnlPressureBack Is Nothing)) Then
                            If PnlPressureBack.Count > 0 Then
                                For i = (PnlPressureBack.Count - 1) To 0 Step -1
                                    Frm.PnlColor.Controls.Remove(PnlPressureBack(i))
                                Next i
                            End If
                        End If
                        PnlPressureBack = New PnlArray(Frm)

                        For i = 0 To 38

                            PnlPressureBack.AddNewPanel()
                            Frm.PnlColor.Controls.Add(PnlPressureBack.Item(i))
                            PnlPressureBack.Item(i).Top = 0
                            PnlPressureBack.Item(i).Height = CInt(v)

                            ' Separators alternate between narrow (even i, width L) and wide (odd
                            ' i, width Bottom). Separator 0 sits at 2 + 8 = 10 with width 1, and
                            ' separator 1 at 2 + 8 + 8 + 1 = 19 with width 2, each filling the gap
                            ' after bar i.
                            PnlPressureBack.Item(i).Left = CInt(Bottom + SaeulenBreite + (i * SaeulenBreite) + temp)
                            If ((i Mod 2) = 0) Then
                                PnlPressureBack.Item(i).Width = CInt(L)
                                temp += L
                            Else
                                PnlPressureBack.Item(i).Width = CInt(Bottom)
                                temp += Bottom
                            End If
                            PnlPressureBack.Item(i).BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_BACKGROUND)

                        Next i


                        If (Not (PnlPressureBar Is Nothing)) Then
                            If PnlPressureBar.Count > 0 Then
                                For i = (PnlPressureBar.Count - 1) To 0 Step -1

                                    Frm.PnlBack.Controls.Remove(PnlPressureBar(i))
                                Next i
                            End If
                        End If

                        PnlPressureBar = New PnlArray(Frm)
                        temp = 0
                        For i = 0 To 39

                            PnlPressureBar.AddNewPanel()
                            Frm.PnlBack.Controls.Add(PnlPressureBar.Item(i))
                            PnlPressureBar.Item(i).Top = CInt(0.15 * v)
                            PnlPressureBar.Item(i).Height = CInt(0.8 * v)
                            PnlPressureBar.Item(i).Width = CInt(SaeulenBreite)
                            ' Bars alternate in step with the separators: even bars are preceded
                            ' by a wide gap and odd bars by a narrow one, giving bar 0 at 2, bar 1
                            ' at 11 and bar 2 at 21.
                            If ((i Mod 2) = 0) Then
                                temp += Bottom
                            Else
                                temp += L
                            End If

                            PnlPressureBar.Item(i).Left = CInt((i * SaeulenBreite) + temp)
                            PnlPressureBar.Item(i).BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

                        Next i

                        ' This layout uses a 0, 10, 20 scale and offsets the diagram and labels by
                        ' 10% of the column instead of 3%.
                        Frm.LblFirstPress.Text = "0"
                        Frm.LblMiddlePress.Text = "10"
                        Frm.LblEndPress.Text = "20"
                        Frm.LblFirstPress.Top = CInt((v * 1.4) - Frm.LblFirstPress.Height)
                        Frm.LblMiddlePress.Top = CInt((v * 1.4) - Frm.LblFirstPress.Height)
                        Frm.LblEndPress.Top = CInt((v * 1.4) - Frm.LblFirstPress.Height)
                        Frm.LblFirstPress.Left = CInt((0.1 * Breite) - (Frm.LblFirstPress.Width * 0.5))
                        Frm.LblMiddlePress.Left = CInt((0.1 * Breite) + (0.5 * Frm.PnlBack.Width) - (Frm.LblMiddlePress.Width * 0.5))
                        Frm.LblEndPress.Left = CInt((0.1 * Breite) + Frm.PnlBack.Width - (Frm.LblEndPress.Width * 0.5))

                    End If

            End Select

            ' The right overview panel restarts at the first row's Y.
            TrendAbstand = Frm.PnlPatID.Top

            ' Mode
            ModeBreite = CInt((Breite - Abstand) / 2)
            ' ModeBreite is half of the column minus one margin: (431 - 9) / 2 = 211, so two tiles
            ' fit side by side with a margin between them.
            With Frm.PnlMode
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblMode
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblMode.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(22)

            End With
            With Frm.LblModeValue
                .AutoSize = True
                ' Values sit at two thirds of the tile, CInt(140.67) = 141 for a 211-pixel tile,
                ' which leaves the left part for the caption.
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblModeValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With

            TrendAbstand += (h + v)


            ' Modestatus
            With Frm.PnlStartPressure
                .Left = CInt(Abstand)
                .Top = CInt(TrendAbstand)
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblStartPressure
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblStartPressure.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblStartPressureValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblStartPressureValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With


            ' Modestatus Min
            With Frm.PnlMinPressure
                ' The min and max panels get no Top here; only the mode branches below set Top and
                ' visibility for them.
                .Left = CInt(Abstand)
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblMinPressure
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblMinPressure.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblMinPressureValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblMinPressureValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With


            ' Modestatus Max
            With Frm.PnlMaxPressure
                .Left = CInt(Abstand)
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblMaxPressure
                .AutoSize = True
                .Text = PRFrmMain.PatLng(25)
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblMaxPressure.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblMaxPressureValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblMaxPressureValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With

            ' Maps the saved mode number to its display text; a mode not listed leaves
            ' LblModeValue unchanged.
            Select Case DevicePara(ParaNames.Mode).Saved
                Case DeviceMode.CPAP.Value
                    Frm.LblModeValue.Text = DeviceMode.CPAP.DisplayValue
                Case DeviceMode.APAP.Value
                    Frm.LblModeValue.Text = DeviceMode.APAP.DisplayValue
                Case DeviceMode.FPAP.Value
                    Frm.LblModeValue.Text = DeviceMode.FPAP.DisplayValue
                Case DeviceMode.BIPAPS.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPS.DisplayValue
                Case DeviceMode.BIPAPST.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPST.DisplayValue
                Case DeviceMode.BIPAPT.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPT.DisplayValue
                Case DeviceMode.BIPAPPCV.Value
                    Frm.LblModeValue.Text = DeviceMode.BIPAPPCV.DisplayValue
            End Select

            ' The pressure rows depend on mode. CPAP shows only the fixed pressure. APAP shows
            ' start, min and max stacked. FPAP shows its pressure plus an optional flex-level row.
            ' The three BIPAP S/ST/T modes show inspiratory and expiratory pressure.
            If DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.CPAP.Value Then
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                ' Each shown pressure is Saved / Convert followed by the unit text; for example,
                ' Saved 85 with Convert 10 gives "8.5" plus a space and the unit.
                Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressCPAP).Saved / DevicePara(ParaNames.PressCPAP).Convert & " " & PressUnit)
            ElseIf DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.APAP.Value Then
                Frm.LblStartPressure.Text = PRFrmMain.PatLng(23)
                Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.StartPress).Saved / DevicePara(ParaNames.StartPress).Convert & " " & PressUnit)
                ' Each extra APAP row moves TrendAbstand down one row, so min and max appear
                ' directly below the start pressure in the left tile column.
                TrendAbstand += (h + v)
                Frm.LblMinPressure.Text = PRFrmMain.PatLng(24)
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMinPressure.Top = CInt(TrendAbstand)
                Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.MinPress).Saved / DevicePara(ParaNames.MinPress).Convert & " " & PressUnit)

                TrendAbstand += (h + v)
                Frm.PnlMaxPressure.Visible = True
                Frm.PnlMaxPressure.Top = CInt(TrendAbstand)

                Frm.LblMaxPressureValue.Text = (DevicePara(ParaNames.MaxPress).Saved / DevicePara(ParaNames.MaxPress).Convert & " " & PressUnit)
            ElseIf DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.FPAP.Value Then
                ' In FPAP the second row appears only when the IFlex parameter index is -1 and
                ' then shows the flex level with its own unit instead of the pressure unit;
                ' otherwise that row is hidden.
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
                Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressFlex).Saved / DevicePara(ParaNames.PressFlex).Convert & " " & PressUnit)
                If ParaNames.IFlex = -1 Then
                    TrendAbstand += (h + v)
                    Frm.PnlMinPressure.Visible = True

                    Frm.PnlMinPressure.Top = CInt(TrendAbstand)
                    Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
                    Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.FlexLevel).Saved / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit)
                Else
                    Frm.PnlMinPressure.Visible = False

                End If
            Else
                Select Case DevicePara(ParaNames.Mode).Saved
                    ' These three modes reuse the min-pressure row for expiratory pressure and
                    ' hide the max row.
                    Case devicedef.DeviceMode.BIPAPS.Value, devicedef.DeviceMode.BIPAPST.Value, devicedef.DeviceMode.BIPAPT.Value
                        Frm.PnlMaxPressure.Visible = False
                        Frm.LblStartPressure.Text = PRFrmMain.PatLng(42)
                        Frm.LblStartPressureValue.Text = (DevicePara(ParaNames.PressureInsp).Saved / DevicePara(ParaNames.PressureInsp).Convert & " " & PressUnit)
                        TrendAbstand += (h + v)
                        Frm.PnlMinPressure.Visible = True

                        Frm.PnlMinPressure.Top = CInt(TrendAbstand)
                        Frm.LblMinPressure.Text = PRFrmMain.PatLng(43)
                        Frm.LblMinPressureValue.Text = (DevicePara(ParaNames.PressureExsp).Saved / DevicePara(ParaNames.PressureExsp).Convert & " " & PressUnit)
                    ' Nothing is set for this mode, so the min and max panels keep the visibility
                    ' and Top they had before.
                    Case devicedef.DeviceMode.BIPAPPCV.Value

                End Select

            End If

            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                ' For the listed device IDs, I-Flex and E-Flex are shown as resistance values
                ' divided by their Convert factor, placed depending on mode.
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.CARACPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, _
                     AcceptedDevices.ATMOVITALS20.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID

                    Frm.PnlIFlex.Visible = True
                    Frm.PnlEFlex.Visible = True
                    Frm.LblIFlexValue.Text = (DevicePara(ParaNames.IFlexResistance).Saved / DevicePara(ParaNames.IFlexResistance).Convert).ToString
                    Frm.LblEFlexValue.Text = (DevicePara(ParaNames.EFlexResistance).Saved / DevicePara(ParaNames.EFlexResistance).Convert).ToString

                    ' In APAP the left column is full with three pressure rows, so the flex tiles
                    ' go into the right column at rows one and two. TrendAbstand is left at row
                    ' three for the serial number.
                    If DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.APAP.Value Then
                        TrendAbstand = Frm.PnlPatID.Top
                        Frm.PnlIFlex.Top = CInt(TrendAbstand)
                        Frm.PnlIFlex.Left = CInt((2 * Abstand) + ModeBreite)
                        TrendAbstand += (h + Frm.PnlStartPressure.Height)
                        Frm.PnlEFlex.Top = CInt(TrendAbstand)
                        Frm.PnlEFlex.Left = CInt((2 * Abstand) + ModeBreite)
                        TrendAbstand += (h + Frm.PnlStartPressure.Height)
                    ElseIf DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.CPAP.Value Then
                        ' In CPAP the flex tiles go under the single pressure row in the left
                        ' column. TrendAbstand is then reset to the top, so the serial number
                        ' starts the right column.
                        TrendAbstand += (h + Frm.PnlStartPressure.Height)
                        Frm.PnlIFlex.Top = CInt(TrendAbstand)
                        Frm.PnlIFlex.Left = CInt(Abstand)
                        TrendAbstand += (h + Frm.PnlStartPressure.Height)
                        Frm.PnlEFlex.Top = CInt(TrendAbstand)
                        Frm.PnlEFlex.Left = CInt(Abstand)
                        TrendAbstand = Frm.PnlPatID.Top
                    Else
                        ' In any other mode these devices hide both flex tiles and the right
                        ' column starts at the top.
                        Frm.PnlIFlex.Visible = False
                        Frm.PnlEFlex.Visible = False
                        TrendAbstand = Frm.PnlPatID.Top
                    End If

                Case Else
                    ' Other devices show the flex tiles only when an IFlex parameter exists (index
                    ' not -1) and the mode is APAP or FPAP. Their values are the raw saved numbers
                    ' without Convert.
                    If Not (ParaNames.IFlex = -1) And (DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.APAP.Value Or DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.FPAP.Value) Then
                        Frm.PnlIFlex.Visible = True
                        Frm.PnlEFlex.Visible = True
                        Frm.LblIFlexValue.Text = DevicePara(ParaNames.IFlex).Saved.ToString
                        Frm.LblEFlexValue.Text = DevicePara(ParaNames.EFlex).Saved.ToString

                        ' The placement mirrors the first device group: APAP uses the right column
                        ' and advances TrendAbstand past both tiles, while FPAP stacks them under
                        ' the pressure row on the left.
                        If DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.APAP.Value Then
                            TrendAbstand = Frm.PnlPatID.Top
                            Frm.PnlIFlex.Top = CInt(TrendAbstand)
                            Frm.PnlIFlex.Left = CInt((2 * Abstand) + ModeBreite)
                            TrendAbstand += (h + v)
                            Frm.PnlEFlex.Top = CInt(TrendAbstand)
                            Frm.PnlEFlex.Left = CInt((2 * Abstand) + ModeBreite)
                            TrendAbstand += (h + v)
                        Else
                            TrendAbstand += (h + v)
                            Frm.PnlIFlex.Top = CInt(TrendAbstand)
                            Frm.PnlIFlex.Left = CInt(Abstand)
                            TrendAbstand += (h + v)
                            Frm.PnlEFlex.Top = CInt(TrendAbstand)
                            Frm.PnlEFlex.Left = CInt(Abstand)
                            TrendAbstand = Frm.PnlPatID.Top
                        End If

                    Else
                        Frm.PnlIFlex.Visible = False
                        Frm.PnlEFlex.Visible = False
                        TrendAbstand = Frm.PnlPatID.Top

                    End If
            End Select

            ' Serial number and version always go in the right tile column; their Top comes from
            ' TrendAbstand, which the flex placement above left at the first free right-column
            ' row.
            Frm.PnlSN.Left = CInt((2 * Abstand) + ModeBreite)
            Frm.PnlSVersion.Left = CInt((2 * Abstand) + ModeBreite)

            'I-Flex
            With Frm.PnlIFlex
                ' Flex tile size and inner layout are set after the Top and Left chosen above, so
                ' the mode logic only decides where these tiles go.
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

            End With
            With Frm.LblIFlex
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblIFlex.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                ' Captions come from DeviceLng entries 89 and 90, with "I-FLEX" and "E-FLEX"
                ' passed to getResourceString as fallbacks.
                .Text = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 89, "I-FLEX")
            End With
            With Frm.LblIFlexValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblIFlexValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With


            ' E-Flex
            With Frm.PnlEFlex
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            With Frm.LblEFlex
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblEFlex.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = common.ResourceTools.getResourceString(PRFrmMain.DeviceLng, 90, "E-FLEX")
            End With
            With Frm.LblEFlexValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblEFlexValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With


            ' Serial Number
            With Frm.PnlSN
                .Top = CInt(TrendAbstand)
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblSN
                .AutoSize = True
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblSN.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Text = PRFrmMain.PatLng(26)
            End With

            With Frm.LblSNValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblSNValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' No serial number, or one equal to the fixed literal "ZZA9900001", leaves the value
            ' empty; any other serial is shown as text.
            If devicelog.DeviceModel.getInstance.CurrentDevice.SerialNumber IsNot Nothing Then

                If devicelog.DeviceModel.getInstance.CurrentDevice.SerialNumber.ToString = "ZZA9900001" Then
                    Frm.LblSNValue.Text = String.Empty
                Else
                    Frm.LblSNValue.Text = devicelog.DeviceModel.getInstance.CurrentDevice.SerialNumber.ToString
                End If
            Else
                Frm.LblSNValue.Text = String.Empty
            End If

            ' The version row always follows directly below the serial number row.
            TrendAbstand += (h + v)


            ' SW-Version
            With Frm.PnlSVersion
                .Top = CInt(TrendAbstand)
                .Width = ModeBreite
                .Height = CInt(v)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblSVersion
                .AutoSize = True
                .Text = PRFrmMain.PatLng(27)
                .Left = CInt(0.02 * Breite)
                .Top = CInt((v - Frm.LblSVersion.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            With Frm.LblSVersionValue
                .AutoSize = True
                .Left = CInt((2 / 3) * ModeBreite)
                .Top = CInt((v - Frm.LblSVersionValue.Height) / 2)
                .BackColor = Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With
            ' The device's software version is formatted with three decimals, and its decimal
            ' separator is then changed by changeToAmericanDecimalSeparator.
            Dim versHex As String = gui.ViewUtils.changeToAmericanDecimalSeparator(Format(devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion, "###0.000"))

            ' When a SalesVersion parameter exists, its saved value divided by 1000 replaces the
            ' software version: 1234 is shown as 1.234.
            If ParaNames.SalesVersion <> -1 Then 'SalesVersion
                versHex = gui.ViewUtils.changeToAmericanDecimalSeparator(Format(prDeviceHandle.Devicepara(ParaNames.SalesVersion).saved / 1000, "###0.000"))

            End If
            Frm.LblSVersionValue.Text = versHex


            ' When the device's data source is the SD_INIT group, the version row is hidden, and
            ' otherwise shown.
            If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_INIT Then
                Frm.PnlSVersion.Visible = False
            Else
                Frm.PnlSVersion.Visible = True
            End If

            ' The three main panels are shown only at the end, after all their children are
            ' positioned and filled.
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True

            ' Setting the flag here makes later calls skip the bar-diagram rebuild; it is only
            ' reached when no exception was thrown.
            Frm.IsInitialized = True


        Catch ex As Exception
            ' Errors are only logged, with the exception text added to the message, and are not
            ' rethrown.
            log.ErrorFormat("Error in designing Patientsenttings View" & ex.ToString(), ex.StackTrace)
        Finally
            ' Runs after success and after a logged error alike.
            Pen.Dispose()
            sf.Dispose()
        End Try
    End Function

End Class
