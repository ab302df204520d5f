' Lays out the patient form from the form's own size. It builds three areas: a patient-data panel
' with two columns of labelled rows filled from PatientPara; a display panel with a blower row, a
' segmented pressure bar and three therapy rows; and a side panel that lists device settings from
' DevicePara. Each size and position is a fraction of the form or of a control placed earlier, so
' the steps must run in this order. The patient panel's final height sets the display panel's
' height, and that height then sets the row height for the lower areas. The pressure-bar panels
' are rebuilt only while Frm.IsInitialized is False, and the method sets it to True at the end.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Text
Imports AutoTREND.FormatLibrary.FormatStringConverter
Partial Public Class FlexTREND1700
        Inherits Device

    ''' <summary>
    ''' Returns no value; all of its work is side effects on Frm's controls and on members not
    ''' declared here (Fonts, Brush, PnlPressureBack, PnlPressureBar, Frm.IsInitialized).
    ''' </summary>
    Public Overridable Overloads Function DesignView(ByVal Frm As FrmPatient)

        Dim PenPatient As New System.Drawing.Pen(System.Drawing.Color.DarkGoldenrod)
        Dim I, K As Integer
        Dim StrFormat As New System.Drawing.StringFormat
        Dim Y, YPosition, YDelta, XPosition, XDelta, Width, Height, IconSize As Long
        Dim PnlY, PnlX, PnlDX, PnlDY As Long
        Dim PnlPatID_Y, PnlPatID_X, PnlPatID_DY As Long
        Dim PnlPatDropping_X, PnlPatDropping_DY As Long
        Dim PnlBmi_X, PnlBp_X, PnlBmi_Y, PnlBp_Y As Long
        Dim PnlBmi_DX, PnlBp_DX, PnlBmi_DY, PnlBp_DY As Long
        Dim PnlModul_X, PnlModul_Y, PnlModul_DX, PnlModul_DY As Long
        Dim PnlBackground_DY, PnlBackground_DX As Long
        Dim TextDX, TextDY, TextX, TextY As Long
        Dim FieldDX, FieldDY, FieldX, FieldY As Long
        Dim BtnDX, BtnDY, BtnX, BtnY As Long

        Try
            StrFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
            ' Fonts and Brush are not local variables, so any other code that reads them
            ' afterwards gets the normal font and a black brush.
            Fonts = FontNormal
            ' The old brush is disposed before a new one is assigned, so repeated layouts do not
            ' leave undisposed GDI brushes behind.
            If Brush IsNot Nothing Then Brush.Dispose()
            Brush = New SolidBrush(Color.Black)

            ' Width and Height are the form's outer size. Every proportional size below comes from
            ' them or from a control that was sized from them.
            Width = Frm.Width 'Get Width of PnlPatient
            Height = Frm.Height 'Get Height of PnlPatient

            '*********************************
            '* Patientdaten                  *
            '*********************************

            Frm.PnlPatient.BorderStyle = BorderStyle.Fixed3D
            ' The 45 % height is only a starting value that sets the row height. The panel's final
            ' height is recomputed after the buttons are placed. A form 889 high gives 400 here.
            Frm.PnlPatient.Width = Width * 0.94
            Frm.PnlPatient.Height = Height * 0.45
            Frm.PnlPatient.Top = Height * 0.03
            Frm.PnlPatient.Left = Width * 0.04
            Frm.PnlPatient.Parent = Frm

            'Label for PnlPatient
            Frm.LblPatient.Font = FontHead 'Setting the font
            ' Captions outside the row panels take the main form's background colour, while
            ' captions inside rows use COLOR_PANEL like their rows. All caption texts come from
            ' the PRFrmMain language arrays by index.
            Frm.LblPatient.ForeColor = ColorTranslator.FromOle(COLOR_FONT) 'Setting the fontcolor
            Frm.LblPatient.BackColor = PRFrmMain.BackColor
            Frm.LblPatient.AutoSize = True
            Frm.LblPatient.Text = PRFrmMain.MnuLng(17)
            ' The title is indented 3 % of the panel width and 1.5 % of its height. Other panel
            ' titles and the bottom margin of this panel reuse these offsets.
            Frm.LblPatient.Left = 0.03 * Frm.PnlPatient.Width
            Frm.LblPatient.Top = 0.015 * Frm.PnlPatient.Height

            'Definition of the height (3 lines) for the test entries
            TextDY = 0.1 * Frm.PnlPatient.Height
            'Definition of the width (2 lines) for the test entries
            TextDX = 0.9174468085106382 * Frm.PnlPatient.Width / 2
            ' TextDX, computed just above, is a little under half the panel width so two columns
            ' of rows fit side by side, and FieldDX is the left column's margin. A Double product
            ' assigned to a Long is rounded to a whole number because Option Strict is off.
            FieldDX = 0.01 * Frm.PnlPatient.Width
            ' XPosition holds the Top of the next row despite its name, and YPosition holds the
            ' vertical gap between rows. With a 400-high panel, rows are 40 high, the gap is 4 and
            ' the first row starts at 48.
            XPosition = 0.12 * Frm.PnlPatient.Height
            YPosition = 0.01 * Frm.PnlPatient.Height

            Frm.PnlPatID.Left = FieldDX 'Set the Left to 1 % of the Width
            Frm.PnlPatID.Top = XPosition
            Frm.PnlPatID.Width = TextDX
            Frm.PnlPatID.Height = TextDY
            Frm.PnlPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPatID.AutoSize = True
            Frm.LblPatID.Left = 0.02 * TextDX
            ' AutoSize was set first, so Height already matches the font, and (row height − label
            ' height) / 2 centres the caption vertically in its row.
            Frm.LblPatID.Top = (TextDY - Frm.LblPatID.Height) / 2
            Frm.LblPatID.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPatID.Text = PRFrmMain.PatLng(0)

            'Setting the Textboxes
            Frm.TxtPatID.Height = TextDY * 0.9
            Frm.TxtPatID.Width = TextDX * 0.6
            ' Each text box starts at 37 % of the row width and spans 60 %, so it ends at 97 %.
            ' This leaves a small margin inside the row panel, and most rows below repeat the same
            ' proportions.
            Frm.TxtPatID.Left = 0.37 * TextDX
            Frm.TxtPatID.Top = (TextDY - Frm.TxtPatID.Height) / 2
            Frm.TxtPatID.ForeColor = Color.Black
            ' The stored value is shown as is. Weight, height and blood pressure instead map a
            ' stored 0 to an empty box.
            Frm.TxtPatID.Text = CStr(PatientPara(Parameter_Neu.PatientId).Value)

            ' Moves down one row plus one gap, for example 48 + 40 + 4 = 92 for the second row.
            ' Every row below advances the same way.
            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Last Name                      *
            '*********************************

            Frm.PnlLName.Left = FieldDX
            Frm.PnlLName.Top = XPosition
            Frm.PnlLName.Width = TextDX
            Frm.PnlLName.Height = TextDY
            Frm.PnlLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblLName.AutoSize = True
            Frm.LblLName.Left = 0.02 * TextDX
            Frm.LblLName.Top = (TextDY - Frm.LblLName.Height) / 2
            Frm.LblLName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblLName.Text = PRFrmMain.PatLng(1)

            Frm.TxtLName.Height = TextDY * 0.9
            Frm.TxtLName.Width = TextDX * 0.6
            Frm.TxtLName.Left = 0.37 * TextDX
            Frm.TxtLName.Top = (TextDY - Frm.TxtLName.Height) / 2
            Frm.TxtLName.ForeColor = Color.Black
            Frm.TxtLName.Text = CStr(PatientPara(Parameter_Neu.LastName).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* First Name                    *
            '*********************************

            Frm.PnlFName.Left = FieldDX
            Frm.PnlFName.Top = XPosition
            Frm.PnlFName.Width = TextDX
            Frm.PnlFName.Height = TextDY
            Frm.PnlFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblFName.AutoSize = True
            Frm.LblFName.Left = 0.02 * TextDX
            Frm.LblFName.Top = (TextDY - Frm.LblFName.Height) / 2
            Frm.LblFName.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblFName.Text = PRFrmMain.PatLng(2)

            Frm.TxtFName.Height = TextDY * 0.9
            Frm.TxtFName.Width = TextDX * 0.6
            Frm.TxtFName.Left = 0.37 * TextDX
            Frm.TxtFName.Top = (TextDY - Frm.TxtFName.Height) / 2
            Frm.TxtFName.ForeColor = Color.Black
            Frm.TxtFName.Text = CStr(PatientPara(Parameter_Neu.FirstName).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Gender                        *
            '*********************************

            Frm.PnlSex.Left = FieldDX
            Frm.PnlSex.Top = XPosition
            Frm.PnlSex.Width = TextDX
            Frm.PnlSex.Height = TextDY
            Frm.PnlSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSex.AutoSize = True
            Frm.LblSex.Left = 0.02 * TextDX
            Frm.LblSex.Top = (TextDY - Frm.LblSex.Height) / 2
            Frm.LblSex.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSex.Text = PRFrmMain.PatLng(3)

            Frm.RBtnMale.Height = TextDY * 0.9
            Frm.RBtnFemale.Height = TextDY * 0.9

            ' The two gender buttons each take half of the 60 % field width, and the female button
            ' starts 30 % after the male one, so they sit side by side.
            Frm.RBtnMale.Width = TextDX * 0.6 / 2
            Frm.RBtnFemale.Width = TextDX * 0.6 / 2

            Frm.RBtnMale.Left = 0.37 * TextDX
            Frm.RBtnMale.Top = (TextDY - Frm.RBtnMale.Height) / 2

            Frm.RBtnFemale.Left = 0.67 * TextDX
            Frm.RBtnFemale.Top = (TextDY - Frm.RBtnFemale.Height) / 2

            Frm.RBtnMale.ForeColor = Color.Black
            Frm.RBtnMale.Text = PRFrmMain.PatLng(16)
            Frm.RBtnFemale.ForeColor = Color.Black
            Frm.RBtnFemale.Text = PRFrmMain.PatLng(17)

            Frm.RBtnMale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnFemale.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Gender code 1 checks the male button and 2 the female button. Any other value,
            ' including 0, clears both so neither appears selected.
            If PatientPara(Parameter_Neu.Gender).Value = 1 Then
                Frm.RBtnMale.Checked = True
            ElseIf PatientPara(Parameter_Neu.Gender).Value = 2 Then
                Frm.RBtnFemale.Checked = True
            Else
                Frm.RBtnMale.Checked = False
                Frm.RBtnFemale.Checked = False
            End If
            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Birthday                      *
            '*********************************

            Frm.PnlBirthday.Left = FieldDX
            Frm.PnlBirthday.Top = XPosition
            Frm.PnlBirthday.Width = TextDX
            Frm.PnlBirthday.Height = TextDY
            Frm.PnlBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBirthday.AutoSize = True
            Frm.LblBirthday.Left = 0.02 * TextDX
            Frm.LblBirthday.Top = (TextDY - Frm.LblBirthday.Height) / 2
            Frm.LblBirthday.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBirthday.Text = PRFrmMain.PatLng(4)

            Frm.TxtBirthday.Height = TextDY * 0.9
            ' PnlBirthday.Width was just set to TextDX, so this equals the 60 % width the other
            ' boxes get.
            Frm.TxtBirthday.Width = Frm.PnlBirthday.Width * 0.6
            Frm.TxtBirthday.Left = 0.37 * TextDX
            Frm.TxtBirthday.Top = (TextDY - Frm.TxtBirthday.Height) / 2
            Frm.TxtBirthday.ForeColor = Color.Black

            ' IsInitialized is inverted before the birthday text is set and inverted back
            ' afterwards. Its value ends up unchanged, but any handler that reads the flag while
            ' TxtBirthday.Text changes sees the opposite value.
            Frm.IsInitialized = Not Frm.IsInitialized
            ' A stored 0 means no birthday and leaves the box empty.
            If PatientPara(Parameter_Neu.Birthday).Value <> 0 Then
                With Frm.TxtBirthday

                    ' The birthday is packed into one integer: the year above bit 16, the month in
                    ' bits 8–15 and the day in bits 0–7. For example, 1980 * 65536 + 5 * 256 + 17
                    ' unpacks to DateSerial(1980, 5, 17) and is shown in the current culture's
                    ' short date format.
                    .Text = DateSerial(PatientPara(Parameter_Neu.Birthday).Value \ 65536, (PatientPara(Parameter_Neu.Birthday).Value \ 256) And 255, PatientPara(Parameter_Neu.Birthday).Value And 255).ToShortDateString()

                End With
            Else
                Frm.TxtBirthday.Text = ""
            End If
            Frm.IsInitialized = Not Frm.IsInitialized

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Street                        *
            '*********************************

            Frm.PnlStreet.Left = FieldDX
            Frm.PnlStreet.Top = XPosition
            Frm.PnlStreet.Width = TextDX
            Frm.PnlStreet.Height = TextDY
            Frm.PnlStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStreet.AutoSize = True
            Frm.LblStreet.Left = 0.02 * TextDX
            Frm.LblStreet.Top = (TextDY - Frm.LblStreet.Height) / 2
            Frm.LblStreet.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblStreet.Text = PRFrmMain.PatLng(5)

            Frm.TxtStreet.Height = TextDY * 0.9
            Frm.TxtStreet.Width = TextDX * 0.6
            Frm.TxtStreet.Left = 0.37 * TextDX
            Frm.TxtStreet.Top = (TextDY - Frm.TxtStreet.Height) / 2
            Frm.TxtStreet.ForeColor = Color.Black
            Frm.TxtStreet.Text = CStr(PatientPara(Parameter_Neu.Street).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* City                          *
            '*********************************

            Frm.PnlCity.Left = FieldDX
            Frm.PnlCity.Top = XPosition
            Frm.PnlCity.Width = TextDX
            Frm.PnlCity.Height = TextDY
            Frm.PnlCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblCity.AutoSize = True
            Frm.LblCity.Left = 0.02 * TextDX
            Frm.LblCity.Top = (TextDY - Frm.LblCity.Height) / 2
            Frm.LblCity.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblCity.Text = PRFrmMain.PatLng(6)

            Frm.TxtCity.Height = TextDY * 0.9
            Frm.TxtCity.Width = TextDX * 0.6
            ' PnlCity.Width equals TextDX at this point, so the city box lines up with the other
            ' boxes.
            Frm.TxtCity.Left = 0.37 * Frm.PnlCity.Width
            Frm.TxtCity.Top = (TextDY - Frm.TxtCity.Height) / 2
            Frm.TxtCity.ForeColor = Color.Black
            Frm.TxtCity.Text = CStr(PatientPara(Parameter_Neu.City).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* ZipCode                       *
            '*********************************

            Frm.PnlZipCode.Left = FieldDX
            Frm.PnlZipCode.Top = XPosition
            Frm.PnlZipCode.Width = TextDX
            Frm.PnlZipCode.Height = TextDY
            Frm.PnlZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblZipCode.AutoSize = True
            Frm.LblZipCode.Left = 0.02 * TextDX
            Frm.LblZipCode.Top = (TextDY - Frm.LblZipCode.Height) / 2
            Frm.LblZipCode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblZipCode.Text = PRFrmMain.PatLng(7)

            Frm.TxtZipCode.Height = TextDY * 0.9
            Frm.TxtZipCode.Width = TextDX * 0.6
            Frm.TxtZipCode.Left = 0.37 * TextDX
            Frm.TxtZipCode.Top = (TextDY - Frm.TxtZipCode.Height) / 2
            Frm.TxtZipCode.ForeColor = Color.Black
            Frm.TxtZipCode.Text = CStr(PatientPara(Parameter_Neu.ZipCode).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Phone                         *
            '*********************************

            Frm.PnlPhone.Left = FieldDX
            Frm.PnlPhone.Top = XPosition
            Frm.PnlPhone.Width = TextDX
            Frm.PnlPhone.Height = TextDY
            Frm.PnlPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblPhone.AutoSize = True
            Frm.LblPhone.Left = 0.02 * TextDX
            Frm.LblPhone.Top = (TextDY - Frm.LblPhone.Height) / 2
            Frm.LblPhone.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPhone.Text = PRFrmMain.PatLng(8)

            Frm.TxtPhone.Height = TextDY * 0.9
            Frm.TxtPhone.Width = TextDX * 0.6
            Frm.TxtPhone.Left = 0.37 * TextDX
            Frm.TxtPhone.Top = (TextDY - Frm.TxtPhone.Height) / 2
            Frm.TxtPhone.ForeColor = Color.Black

            ' Phone is the ninth and last row of the left column. In the 400-high example its row
            ' starts at 48 + 8 * 44 = 400 and ends at 440.
            Frm.TxtPhone.Text = CStr(PatientPara(Parameter_Neu.Phone).Value)

            '*********************************
            '* Weight                        *
            '*********************************

            XPosition = Frm.PnlPatID.Top
            ' The right column restarts at the first row's Top and moves its margin to about 53 %
            ' of the panel width. Since 0.53128 + 0.45872 = 0.99, it ends at 99 %, mirroring the
            ' left column's 1 % margin, with about 6 % between the columns.
            FieldDX = 0.5312765957446809 * Frm.PnlPatient.Width
            Frm.PnlWeight.Left = FieldDX
            Frm.PnlWeight.Top = XPosition
            Frm.PnlWeight.Width = TextDX
            Frm.PnlWeight.Height = TextDY
            Frm.PnlWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblWeight.AutoSize = True
            Frm.LblWeight.Left = 0.02 * TextDX
            Frm.LblWeight.Top = (TextDY - Frm.LblWeight.Height) / 2
            Frm.LblWeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblWeight.Text = PRFrmMain.PatLng(9)

            Frm.TxtWeight.Height = TextDY * 0.9
            ' The weight box is narrow (20 %). It is followed by the unit caption at 58 % and the
            ' two unit buttons at 68 % and 83 % of the row.
            Frm.TxtWeight.Width = TextDX * 0.2
            Frm.TxtWeight.Left = 0.37 * TextDX
            Frm.TxtWeight.Top = (TextDY - Frm.TxtWeight.Height) / 2
            Frm.TxtWeight.ForeColor = Color.Black

            Frm.LblWeightUnit.AutoSize = True
            Frm.LblWeightUnit.Left = 0.58 * TextDX
            Frm.LblWeightUnit.Top = (TextDY - Frm.LblWeightUnit.Height) / 2
            Frm.LblWeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnKg.Height = TextDY * 0.9
            Frm.RBtnLb.Height = TextDY * 0.9
            Frm.RBtnKg.Width = TextDX * 0.15
            Frm.RBtnLb.Width = TextDX * 0.15
            Frm.RBtnKg.Left = 0.68 * TextDX
            Frm.RBtnKg.Top = (TextDY - Frm.RBtnKg.Height) / 2
            Frm.RBtnLb.Left = 0.83 * TextDX
            Frm.RBtnLb.Top = (TextDY - Frm.RBtnLb.Height) / 2
            Frm.RBtnKg.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnLb.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Height                        *
            '*********************************

            Frm.PnlHeight.Left = FieldDX
            Frm.PnlHeight.Top = XPosition
            Frm.PnlHeight.Width = TextDX
            Frm.PnlHeight.Height = TextDY
            Frm.PnlHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblHeight.AutoSize = True
            Frm.LblHeight.Left = 0.02 * TextDX
            Frm.LblHeight.Top = (TextDY - Frm.LblHeight.Height) / 2
            Frm.LblHeight.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblHeight.Text = PRFrmMain.PatLng(10)

            Frm.TxtHeight.Height = TextDY * 0.9
            Frm.TxtHeight.Width = TextDX * 0.2
            Frm.TxtHeight.Left = 0.37 * TextDX
            Frm.TxtHeight.Top = (TextDY - Frm.TxtHeight.Height) / 2
            Frm.TxtHeight.ForeColor = Color.Black

            Frm.LblHeightUnit.AutoSize = True
            Frm.LblHeightUnit.Left = 0.58 * TextDX
            Frm.LblHeightUnit.Top = (TextDY - Frm.LblHeightUnit.Height) / 2
            Frm.LblHeightUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.RBtnCm.Height = TextDY * 0.9
            Frm.RBtnIn.Height = TextDY * 0.9
            Frm.RBtnCm.Width = TextDX * 0.15
            Frm.RBtnIn.Width = TextDX * 0.15
            Frm.RBtnCm.Left = 0.68 * TextDX
            Frm.RBtnCm.Top = (TextDY - Frm.RBtnCm.Height) / 2
            Frm.RBtnIn.Left = 0.83 * TextDX
            Frm.RBtnIn.Top = (TextDY - Frm.RBtnIn.Height) / 2
            Frm.RBtnCm.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.RBtnIn.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' UnitWeight 0 selects kilograms; any other value selects pounds, for both the buttons
            ' and the unit caption. UnitHeight below works the same way for centimetres and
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


            ' A stored weight of 0 means nothing was entered and shows an empty box. Otherwise
            ' Value / Convert is the weight, multiplied by 2.204623 pounds per kilogram when
            ' UnitWeight is 1. If Value / Convert is 75, the box shows "75.0" or "165.3".
            If PatientPara(Parameter_Neu.Weight).Value <> 0 Then
                If UnitWeight = 1 Then
                    Frm.TxtWeight.Text = Format(2.204623 * PatientPara(Parameter_Neu.Weight).Value / PatientPara(Parameter_Neu.Weight).Convert, "0.0")
                Else
                    Frm.TxtWeight.Text = Format(PatientPara(Parameter_Neu.Weight).Value / PatientPara(Parameter_Neu.Weight).Convert, "0.0")
                End If
            Else
                Frm.TxtWeight.Text = ""
            End If

            ' Height is shown as the raw stored value, or, when UnitHeight is 1, converted at
            ' 0.393701 inches per centimetre and rounded to whole inches. For example, 180 becomes
            ' 70.87 and is shown as 71.
            If PatientPara(Parameter_Neu.Height).Value <> 0 Then
                If UnitHeight = 1 Then
                    Frm.TxtHeight.Text = Math.Round(PatientPara(Parameter_Neu.Height).Value * 0.393701, 0)
                Else
                    Frm.TxtHeight.Text = PatientPara(Parameter_Neu.Height).Value
                End If
            Else
                Frm.TxtHeight.Text = ""
            End If

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* BMI                           *
            '*********************************

            Frm.PnlBMI.Left = FieldDX
            Frm.PnlBMI.Top = XPosition
            ' BMI and blood pressure share one row. The BMI panel takes 40 % of the row width, and
            ' the blood-pressure panel starts at 42 % and takes the remaining 58 %, leaving a 2 %
            ' gap.
            Frm.PnlBMI.Width = TextDX * 0.4
            Frm.PnlBMI.Height = TextDY
            Frm.PnlBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBMI.AutoSize = True
            Frm.LblBMI.Left = 0.02 * TextDX
            Frm.LblBMI.Top = (TextDY - Frm.LblBMI.Height) / 2
            Frm.LblBMI.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBMI.Text = PRFrmMain.PatLng(11)

            Frm.LblBMIValue.AutoSize = True
            ' The value is placed after the BMI caption's auto-sized width, so LblBMI.Text must
            ' already be set when this runs.
            Frm.LblBMIValue.Left = 0.04 * TextDX + Frm.LblBMI.Width
            Frm.LblBMIValue.Top = (TextDY - Frm.LblBMIValue.Height) / 2
            Frm.LblBMIValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            '*********************************
            '* Blood pressure                *
            '*********************************

            Frm.PnlBP.Left = FieldDX + 0.42 * TextDX
            Frm.PnlBP.Top = XPosition
            Frm.PnlBP.Width = TextDX * 0.58
            Frm.PnlBP.Height = TextDY
            Frm.PnlBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblBP.AutoSize = True
            Frm.LblBP.Left = 0.02 * TextDX
            Frm.LblBP.Top = (TextDY - Frm.LblBP.Height) / 2
            Frm.LblBP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBP.Text = PRFrmMain.PatLng(12)

            Frm.TxtMin.Height = TextDY * 0.9
            ' The blood-pressure boxes are sized from PnlBP.Width rather than TextDX. The max box
            ' sits at 60 %, the slash at 75 % and the min box at 80 %, so the row reads max / min
            ' from left to right.
            Frm.TxtMin.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMin.Left = 0.8 * Frm.PnlBP.Width
            Frm.TxtMin.Top = (TextDY - Frm.TxtMin.Height) / 2
            Frm.TxtMin.ForeColor = Color.Black
            ' A stored 0 means no reading and leaves the box empty; the same applies to the
            ' maximum below.
            If PatientPara(Parameter_Neu.BpMin).Value <> 0 Then
                Frm.TxtMin.Text = CStr(PatientPara(Parameter_Neu.BpMin).Value)
            Else
                Frm.TxtMin.Text = ""
            End If

            Frm.LblSlash.AutoSize = True
            Frm.LblSlash.Text = "/"
            Frm.LblSlash.Left = 0.75 * Frm.PnlBP.Width
            Frm.LblSlash.Top = (TextDY - Frm.LblSlash.Height) / 2
            Frm.LblSlash.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.TxtMax.Height = TextDY * 0.9
            Frm.TxtMax.Width = Frm.PnlBP.Width * 0.15
            Frm.TxtMax.Left = 0.6 * Frm.PnlBP.Width
            Frm.TxtMax.Top = (TextDY - Frm.TxtMax.Height) / 2
            Frm.TxtMax.ForeColor = Color.Black

            If PatientPara(Parameter_Neu.BpMax).Value <> 0 Then
                Frm.TxtMax.Text = CStr(PatientPara(Parameter_Neu.BpMax).Value)
            Else
                Frm.TxtMax.Text = ""
            End If

            'Setting the BMI-Value
            If Not (Frm.TxtWeight.Text = "") And Not (Frm.TxtHeight.Text = "") Then

                'Formulae for BMI into variable

                If PatientPara(Parameter_Neu.Height).Value <> 0 Then
                    ' BMI is computed only when both boxes above were filled, that is, when weight
                    ' and height are non-zero; otherwise LblBMIValue keeps its previous text. It
                    ' always uses the stored values, whatever units are displayed, with height
                    ' divided down to metres.
                    Dim tmpweight, tmpheight As Single

                    'We have to convert back
                    tmpweight = PatientPara(Parameter_Neu.Weight).Value / PatientPara(Parameter_Neu.Weight).Convert

                    'Height must be calculated in meter
                    tmpheight = PatientPara(Parameter_Neu.Height).Value / PatientPara(Parameter_Neu.Height).Convert / 100
                    ' For example, 75 kg and a height of 180 after Convert give 1.8 m, so 75 /
                    ' 3.24 = 23.148, which "0.0" formats as "23.1".
                    Frm.LblBMIValue.Text = Format((tmpweight / (tmpheight ^ 2)), "0.0")
                End If
            End If

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Insurance                     *
            '*********************************

            Frm.PnlInsurance.Left = FieldDX
            Frm.PnlInsurance.Top = XPosition
            Frm.PnlInsurance.Width = TextDX
            Frm.PnlInsurance.Height = TextDY
            Frm.PnlInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblInsurance.AutoSize = True
            Frm.LblInsurance.Left = 0.02 * TextDX
            Frm.LblInsurance.Top = (TextDY - Frm.LblInsurance.Height) / 2
            Frm.LblInsurance.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblInsurance.Text = PRFrmMain.PatLng(13)

            Frm.TxtInsurance.Height = TextDY * 0.9
            Frm.TxtInsurance.Width = TextDX * 0.6
            Frm.TxtInsurance.Left = 0.37 * TextDX
            Frm.TxtInsurance.Top = (TextDY - Frm.TxtInsurance.Height) / 2
            Frm.TxtInsurance.ForeColor = Color.Black
            Frm.TxtInsurance.Text = CStr(PatientPara(Parameter_Neu.Insurance).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Physician                     *
            '*********************************

            Frm.PnlGP.Left = FieldDX
            Frm.PnlGP.Top = XPosition
            Frm.PnlGP.Width = TextDX
            Frm.PnlGP.Height = TextDY
            Frm.PnlGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblGP.AutoSize = True
            Frm.LblGP.Left = 0.02 * TextDX
            Frm.LblGP.Top = (TextDY - Frm.LblGP.Height) / 2
            Frm.LblGP.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblGP.Text = PRFrmMain.PatLng(14)

            Frm.TxtGP.Height = TextDY * 0.9
            Frm.TxtGP.Width = TextDX * 0.6
            Frm.TxtGP.Left = 0.37 * TextDX
            Frm.TxtGP.Top = (TextDY - Frm.TxtGP.Height) / 2
            Frm.TxtGP.ForeColor = Color.Black
            Frm.TxtGP.Text = CStr(PatientPara(Parameter_Neu.GP).Value)

            XPosition = XPosition + TextDY + YPosition

            '*********************************
            '* Anmerkungen                   *
            '*********************************

            Frm.LblComment.ForeColor = ColorTranslator.FromOle(COLOR_FONT) 'Setting the fontcolor
            Frm.LblComment.BackColor = PRFrmMain.BackColor
            Frm.LblComment.AutoSize = True
            Frm.LblComment.Text = PRFrmMain.PatLng(15)
            ' The comment caption starts at the right column's margin plus the same indent the
            ' panel title has from the panel edge.
            Frm.LblComment.Left = FieldDX + Frm.LblPatient.Left
            Frm.LblComment.Top = XPosition + 0.02 * Frm.PnlPatient.Height

            Frm.TxtComment.ForeColor = Color.Black
            Frm.TxtComment.Text = CStr(PatientPara(Parameter_Neu.Comment).Value)

            ' The caption uses one row slot, and the comment box starts on the next row.
            XPosition = XPosition + TextDY + YPosition

            ' The box spans three rows and the two gaps between them, 3 * 40 + 2 * 4 = 128 in the
            ' example. Its bottom therefore matches where a third row would end.
            Frm.TxtComment.Height = 3 * TextDY + 2 * YPosition
            Frm.TxtComment.Width = TextDX
            Frm.TxtComment.Left = FieldDX
            Frm.TxtComment.Top = XPosition
            'To enable multiline functionality
            Frm.TxtComment.Multiline = True

            ' The buttons are placed two gaps below the comment box.
            XPosition = XPosition + Frm.TxtComment.Height + YPosition * 2

            '*********************************
            '* Buttons (Accept & Reset)      *
            '*********************************

            Frm.LblTest.Text = PRFrmMain.PatLng(18)
            ' LblTest is used only as a measuring label; its width after each text assignment is
            ' taken as the rendered width of that caption.
            K = Frm.LblTest.Width 'Retrieving the width of the current text in the current font and setting
            'it as the width for the labels

            Frm.LblTest.Text = PRFrmMain.PatLng(19) 'Retrieving the width of the current text in the current font and setting
            'it as the width for the label
            'Checking which of the values is the larger one (in two steps)
            If K < Frm.LblTest.Width Then
                K = Frm.LblTest.Width
            End If
            Frm.BtnReset.Text = PRFrmMain.PatLng(18)
            Frm.BtnAccept.Text = PRFrmMain.PatLng(19)
            ' Both buttons get 2.5 times the wider caption width, so they match in size and
            ' neither caption is clipped.
            Frm.BtnReset.Width = K * 2.5
            Frm.BtnAccept.Width = K * 2.5
            Frm.BtnReset.Height = TextDY
            Frm.BtnAccept.Height = TextDY
            Frm.BtnReset.Top = XPosition
            Frm.BtnAccept.Top = XPosition
            ' Accept is right-aligned with the comment box's right edge. Reset starts two button
            ' widths further left, leaving one button width of space between them.
            Frm.BtnAccept.Left = Frm.TxtComment.Left + Frm.TxtComment.Width - Frm.BtnAccept.Width
            Frm.BtnReset.Left = Frm.BtnAccept.Left - 2 * Frm.BtnAccept.Width
            ' The panel's height is replaced so it ends just below the buttons, with a bottom
            ' margin equal to the title's top offset. In the example the buttons start at 448, so
            ' the height becomes 448 + 40 + 6 = 494. Rows above keep the sizes derived from the
            ' initial 45 % height.
            Frm.PnlPatient.Height = Frm.BtnReset.Top + Frm.BtnReset.Height + Frm.LblPatient.Top

            '*********************************
            '* Display - Panel               *
            '*********************************

            Frm.PnlDisplay.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlDisplay.Width = Width * 0.6
            ' The display panel starts 3 % of the form height below the patient panel. Because its
            ' height is 90 % of the form minus the patient panel's height, its bottom always lands
            ' at 96 % of the form height.
            Frm.PnlDisplay.Height = Height * 0.9 - Frm.PnlPatient.Height
            Frm.PnlDisplay.Top = Frm.PnlPatient.Top + Frm.PnlPatient.Height + 0.03 * Height
            Frm.PnlDisplay.Left = Width * 0.04
            Frm.PnlDisplay.Parent = Frm

            Frm.PnlCharacter.BorderStyle = BorderStyle.Fixed3D
            Frm.PnlCharacter.Width = Width * 0.3
            Frm.PnlCharacter.Height = Frm.PnlDisplay.Height
            Frm.PnlCharacter.Top = Frm.PnlDisplay.Top
            ' The side panel starts 4 % of the form width after the display panel's right edge at
            ' 64 % and ends at 98 %. It shares the display panel's top and height.
            Frm.PnlCharacter.Left = Width * 0.08 + Width * 0.6
            Frm.PnlCharacter.Parent = Frm

            Frm.LblDisplay.ForeColor = ColorTranslator.FromOle(COLOR_FONT) 'Setting the fontcolor
            Frm.LblDisplay.BackColor = PRFrmMain.BackColor
            Frm.LblDisplay.AutoSize = True
            Frm.LblDisplay.Text = PRFrmMain.PatLng(28)
            ' Both captions reuse the patient title's offsets, so the three panel titles line up
            ' in their panels.
            Frm.LblDisplay.Left = Frm.LblPatient.Left
            Frm.LblDisplay.Top = Frm.LblPatient.Top

            Frm.LblCharacter.ForeColor = ColorTranslator.FromOle(COLOR_FONT) 'Setting the fontcolor
            Frm.LblCharacter.BackColor = PRFrmMain.BackColor
            Frm.LblCharacter.AutoSize = True
            Frm.LblCharacter.Text = PRFrmMain.PatLng(21)
            Frm.LblCharacter.Left = Frm.LblPatient.Left
            Frm.LblCharacter.Top = Frm.LblPatient.Top

            '*********************************
            '* Gebläse - Panel               *
            '*********************************

            IconSize = 0.01 * Frm.PnlPatient.Width
            ' IconSize, 1 % of the patient panel's width, now serves as the horizontal margin.
            ' XPosition restarts at the same header offset the patient rows used.
            XPosition = Frm.PnlPatID.Top
            TextDY = 0.95 * (Frm.PnlDisplay.Height - XPosition) / 6  'Reduced bottom spacing of the panel using factor 0.95
            ' TextDY is overwritten here, so every later row uses this height. For a 306-high
            ' display panel and an offset of 48, (306 − 48) / 6 = 43, which gives TextDY 41 and
            ' YPosition 2.
            YPosition = 0.05 * (Frm.PnlDisplay.Height - XPosition) / 6

            Frm.PnlBlower.Left = IconSize
            Frm.PnlBlower.Top = XPosition
            Frm.PnlBlower.Width = TextDX
            ' The blower panel is three rows tall including two gaps, matching the three therapy
            ' rows beside it.
            Frm.PnlBlower.Height = 3 * TextDY + 2 * YPosition
            Frm.PnlBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Each row icon is a square 40 % of the row height, placed at 5 % of TextDX and
            ' centred vertically. Captions start at 10 %.
            Frm.PicBlower.Width = TextDY / 2.5
            Frm.PicBlower.Height = TextDY / 2.5
            Frm.PicBlower.Left = 0.05 * TextDX
            Frm.PicBlower.Top = (TextDY - Frm.PicBlower.Height) / 2

            Frm.LblBlower.AutoSize = True
            Frm.LblBlower.Left = 0.1 * TextDX
            Frm.LblBlower.Top = (TextDY - Frm.LblBlower.Height) / 2
            Frm.LblBlower.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblBlower.Text = PRFrmMain.PatLng(30)


            '*********************************
            '* Ein-Ausknopf                  *
            '*********************************

            Dim tmplbl As Windows.Forms.Label

            tmplbl = New System.Windows.Forms.Label
            tmplbl.Font = FontNormal

            tmplbl.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)


            ' The temporary label, given the normal font and the on/off caption, is used as a
            ' height reference. When 70 % of the row is smaller than its Height, the button gets
            ' 71 % of the row with its top fixed at 7.5 %; otherwise it gets 70 % and is centred.
            If 0.7 * TextDY < tmplbl.Height Then
                Frm.BtnOnoff.Height = 0.71 * TextDY
                Frm.BtnOnoff.Top = 0.15 * TextDY / 2
            Else
                Frm.BtnOnoff.Height = 0.7 * TextDY
                Frm.BtnOnoff.Top = (TextDY - Frm.BtnOnoff.Height) / 2
            End If

            Frm.BtnOnoff.Width = 0.3 * TextDX
            ' The button's right edge sits at 98 % of TextDX, so it ends 2 % inside the blower
            ' panel, which is TextDX wide.
            Frm.BtnOnoff.Left = 0.98 * TextDX - Frm.BtnOnoff.Width
            Frm.BtnOnoff.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.BtnOnoff.Text = PRFrmMain.BtnLng(5) & " / " & PRFrmMain.BtnLng(6)

            XPosition = XPosition + YPosition + TextDY

            Frm.LblPressure.AutoSize = True
            Frm.LblPressure.Left = 0.1 * TextDX
            ' The pressure caption sits near the bottom of the three-row blower panel. Its bottom
            ' edge is one tenth of its own height above 3 * TextDY, and the unit caption shares
            ' its Top.
            Frm.LblPressure.Top = 3 * TextDY - 1.1 * Frm.LblPressure.Height
            Frm.LblPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressure.Text = PRFrmMain.PatLng(34) 'Aktueller Druck

            Frm.LblPressureUnit.AutoSize = True
            Frm.LblPressureUnit.Left = 0.4 * TextDX
            Frm.LblPressureUnit.Top = Frm.LblPressure.Top
            Frm.LblPressureUnit.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblPressureUnit.Text = "hPa"

            '*********************************
            '* Balken Mitte                  *
            '*********************************

            PnlDX = CInt(CInt(0.7 * TextDX) / 39)
            ' PnlDX is the width of one bar, 70 % of TextDX split into 39 parts. PnlY temporarily
            ' holds three bar widths so it can derive the gap size. With TextDX 400, 280 / 39
            ' gives 7 and PnlY gives 21. Then 21 / 28 = 0.75 rounds to 1 and is raised to the
            ' 2-pixel minimum.
            PnlY = CInt(3 * PnlDX)
            PnlBackground_DX = PnlY / 28
            If PnlBackground_DX < 2 Then
                PnlBackground_DX = 2
            End If
            ' The narrow gap is half the wide one, rounded to a whole pixel: with a wide gap of 2
            ' it is 1. PnlY is then cleared to add up gap widths in the loops below.
            PnlBackground_DY = PnlBackground_DX / 2

            PnlY = 0

            ' The bar is built only while IsInitialized is False. The method sets it True at the
            ' end, so later calls keep the existing bars, their sizes and the scale labels even if
            ' row sizes change.
            If Not (Frm.IsInitialized) Then

                '----------------------------------------------------
                'Panel als Hintergrund über alle  PnlPressureBars
                Frm.PnlBack.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Frm.PnlBack.Top = 1.3 * TextDY
                Frm.PnlBack.Height = TextDY
                ' The back panel fits 36 bars, 18 narrow gaps and 19 wide ones. The wide ones are
                ' a margin at each end plus 17 between bars, alternating with the narrow ones. In
                ' the example that is 7 * 36 + 2 * 19 + 1 * 18 = 308.
                Frm.PnlBack.Width = PnlDX * 36 + PnlBackground_DX * 19 + PnlBackground_DY * 18
                Frm.PnlBack.Left = 0.1 * TextDX


                ' PnlColor is a strip in the panel colour across the top 10 % of the back panel.
                ' The background-coloured separators added to it below make notches that line up
                ' with the gaps between bars.
                Frm.PnlColor.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Frm.PnlColor.Top = 0
                Frm.PnlColor.Height = 0.1 * TextDY
                Frm.PnlColor.Width = PnlDX * 36 + PnlBackground_DX * 19 + PnlBackground_DY * 18
                Frm.PnlColor.Left = 0
                Frm.PnlColor.Parent = Frm.PnlBack

                '----------------------------------------------------
                If Not PnlPressureBack Is Nothing Then
                    ' Old separators are detached from the strip, last first, before the array is
                    ' replaced, so a rebuild does not leave stale panels behind. The bars are
                    ' handled the same way further down.
                    If PnlPressureBack.Count > 0 Then
                        For I = PnlPressureBack.Count - 1 To 0 Step -1
                            Frm.PnlColor.Controls.Remove(PnlPressureBack(I))
                        Next
                    End If
                End If

                PnlPressureBack = New PnlArray(Frm)

                For I = 0 To 34
                    PnlPressureBack.AddNewPanel()
                    Frm.PnlColor.Controls.Add(PnlPressureBack(I))
                    PnlPressureBack(I).Top = 0
                    ' Separators are a full row high, but the 10 %-high strip that holds them
                    ' clips what is shown.
                    PnlPressureBack(I).Height = TextDY
                    PnlPressureBack(I).Left = PnlBackground_DX + PnlDX + I * PnlDX + PnlY
                    If I Mod 2 = 0 Then
                        PnlPressureBack(I).Width = PnlBackground_DY
                        PnlY = PnlY + PnlBackground_DY
                    Else
                        PnlPressureBack(I).Width = PnlBackground_DX
                        PnlY = PnlY + PnlBackground_DX

                    End If
                    PnlPressureBack(I).BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
                Next I
                '----------------------------------------------------

                If Not PnlPressureBar Is Nothing Then
                    If PnlPressureBar.Count > 0 Then
                        For I = PnlPressureBar.Count - 1 To 0 Step -1
                            Frm.PnlBack.Controls.Remove(PnlPressureBar(I))
                        Next
                    End If
                End If

                PnlPressureBar = New PnlArray(Frm)
                PnlY = 0
                For I = 0 To 35

                    PnlPressureBar.AddNewPanel()
                    Frm.PnlBack.Controls.Add(PnlPressureBar(I))

                    ' Bars cover 15 % to 95 % of the row height, below the 10 % strip.
                    PnlPressureBar(I).Top = 0.15 * TextDY
                    PnlPressureBar(I).Height = 0.8 * TextDY
                    PnlPressureBar(I).Width = PnlDX

                    If I Mod 2 = 0 Then
                        PnlY = PnlY + PnlBackground_DX
                    Else
                        PnlY = PnlY + PnlBackground_DY
                    End If

                    PnlPressureBar(I).Left = I * PnlDX + PnlY
                    PnlPressureBar(I).BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                Next I

                Frm.LblFirstPress.Text = "0"
                Frm.LblMiddlePress.Text = "9"
                Frm.LblEndPress.Text = "18"

                ' All three scale labels take their Top from LblFirstPress's height, so they share
                ' one line, with bottoms at 1.4 * TextDY.
                Frm.LblFirstPress.Top = 1.4 * TextDY - Frm.LblFirstPress.Height
                Frm.LblMiddlePress.Top = 1.4 * TextDY - Frm.LblFirstPress.Height
                Frm.LblEndPress.Top = 1.4 * TextDY - Frm.LblFirstPress.Height

                ' Each scale label is centred horizontally on a point of the back panel, which
                ' starts at 10 % of TextDX: its left edge, its middle and its right edge.
                Frm.LblFirstPress.Left = 0.1 * TextDX - Frm.LblFirstPress.Width * 0.5
                Frm.LblMiddlePress.Left = 0.1 * TextDX + 0.5 * Frm.PnlBack.Width - Frm.LblMiddlePress.Width * 0.5
                Frm.LblEndPress.Left = 0.1 * TextDX + Frm.PnlBack.Width - Frm.LblEndPress.Width * 0.5
            End If

            XPosition = Frm.PnlPatID.Top

            ' The therapy rows fill the display panel to the right of the blower panel. An
            ' IconSize margin sits on the left, between the two and on the right, so the width is
            ' the display width minus three margins minus the blower width.
            Frm.PnlTherapy.Left = 2 * IconSize + Frm.PnlBlower.Width
            Frm.PnlTherapy.Top = Frm.PnlPatID.Top
            Frm.PnlTherapy.Width = Frm.PnlDisplay.Width - 3 * IconSize - TextDX
            Frm.PnlTherapy.Height = TextDY
            Frm.PnlTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicTherapy.Width = TextDY / 2.5
            Frm.PicTherapy.Height = TextDY / 2.5
            Frm.PicTherapy.Left = 0.05 * TextDX
            Frm.PicTherapy.Top = (TextDY - Frm.PicTherapy.Height) / 2

            Frm.LblTherapy.AutoSize = True
            Frm.LblTherapy.Left = 0.1 * TextDX
            Frm.LblTherapy.Top = (TextDY - Frm.LblTherapy.Height) / 2
            Frm.LblTherapy.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTherapy.Text = PRFrmMain.PatLng(30)
            Frm.PnlTherapy.Visible = True

            '*********************************
            '* Therapy - Telsaliat           *
            '*********************************

            XPosition = XPosition + YPosition + TextDY

            ' Each following therapy row starts one row and one gap below the previous one, using
            ' the same left edge and width.
            Frm.PnlTelsaliat.Left = 2 * IconSize + Frm.PnlBlower.Width
            Frm.PnlTelsaliat.Top = XPosition
            Frm.PnlTelsaliat.Width = Frm.PnlDisplay.Width - 3 * IconSize - TextDX
            Frm.PnlTelsaliat.Height = TextDY
            Frm.PnlTelsaliat.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicTelsaliat.Width = TextDY / 2.5
            Frm.PicTelsaliat.Height = TextDY / 2.5
            Frm.PicTelsaliat.Left = 0.05 * TextDX
            Frm.PicTelsaliat.Top = (TextDY - Frm.PicTelsaliat.Height) / 2

            Frm.LblTelsaliat.AutoSize = True
            Frm.LblTelsaliat.Left = 0.1 * TextDX
            Frm.LblTelsaliat.Top = (TextDY - Frm.LblTelsaliat.Height) / 2
            Frm.LblTelsaliat.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblTelsaliat.Text = PRFrmMain.PatLng(31)
            Frm.PnlTelsaliat.Visible = True

            '*********************************
            '* Therapy - Masktest            *
            '*********************************

            XPosition = XPosition + YPosition + TextDY

            Frm.PnlMasktest.Left = 2 * IconSize + Frm.PnlBlower.Width
            Frm.PnlMasktest.Top = XPosition
            Frm.PnlMasktest.Width = Frm.PnlDisplay.Width - 3 * IconSize - TextDX
            Frm.PnlMasktest.Height = TextDY
            Frm.PnlMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.PicMasktest.Width = TextDY / 2.5
            Frm.PicMasktest.Height = TextDY / 2.5
            Frm.PicMasktest.Left = 0.05 * TextDX
            Frm.PicMasktest.Top = (TextDY - Frm.PicMasktest.Height) / 2


            Frm.LblMasktest.AutoSize = True
            Frm.LblMasktest.Left = 0.1 * TextDX
            Frm.LblMasktest.Top = (TextDY - Frm.LblMasktest.Height) / 2
            Frm.LblMasktest.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMasktest.Text = PRFrmMain.PatLng(32)
            Frm.PnlMasktest.Visible = True

            '*********************************
            '* Therapiedaten                 *
            '*********************************

            FieldDX = 0.01 * Frm.PnlPatient.Width

            ' The device-setting rows restart at the header offset with the 1 % margin and the
            ' display-panel row height. Each row is 65 % of TextDX wide, with its value at 45 %.
            XPosition = Frm.PnlPatID.Top
            Frm.PnlMode.Left = FieldDX
            Frm.PnlMode.Top = XPosition
            Frm.PnlMode.Width = TextDX * 0.65
            Frm.PnlMode.Height = TextDY
            Frm.PnlMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMode.AutoSize = True
            Frm.LblMode.Left = 0.02 * TextDX
            Frm.LblMode.Top = (TextDY - Frm.LblMode.Height) / 2
            Frm.LblMode.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblMode.Text = PRFrmMain.PatLng(22)

            Frm.LblModeValue.AutoSize = True
            Frm.LblModeValue.Left = 0.45 * TextDX
            Frm.LblModeValue.Top = (TextDY - Frm.LblModeValue.Height) / 2
            Frm.LblModeValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            'AUTO deactivate Maximum Pressure-Panel & MinPressure-Panel

            Frm.PnlMaxPressure.Visible = False

            ' Mode 0 shows CPAP and hides both pressure-range panels, and mode 2 shows FLEX and
            ' the minimum-pressure panel. For any other mode, the mode text, start caption and
            ' min-panel visibility keep what an earlier call set, while the max panel stays
            ' hidden.
            If DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblModeValue.Text = "CPAP"
                Frm.PnlMinPressure.Visible = False
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then
                Frm.LblModeValue.Text = "FLEX"
                Frm.PnlMinPressure.Visible = True
                Frm.PnlMaxPressure.Visible = False
                Frm.LblStartPressure.Text = PRFrmMain.DeviceLng(7)
            End If


            '***************** Startdruck *********************

            XPosition = XPosition + YPosition + TextDY

            Frm.PnlStartPressure.Left = FieldDX
            Frm.PnlStartPressure.Top = XPosition
            Frm.PnlStartPressure.Width = TextDX * 0.65
            Frm.PnlStartPressure.Height = TextDY
            Frm.PnlStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressure.AutoSize = True
            Frm.LblStartPressure.Left = 0.02 * TextDX
            Frm.LblStartPressure.Top = (TextDY - Frm.LblStartPressure.Height) / 2
            Frm.LblStartPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblStartPressureValue.AutoSize = True
            Frm.LblStartPressureValue.Left = 0.45 * TextDX
            Frm.LblStartPressureValue.Top = (TextDY - Frm.LblStartPressureValue.Height) / 2
            Frm.LblStartPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The start pressure is Value / Convert followed by a space and the unit text, read
            ' from the CPAP or the FLEX pressure parameter depending on the mode. If Value were
            ' 100 with Convert 10, the number part would read "10".
            If DevicePara(ParaNames.Mode).Value = 0 Then
                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressCPAP).Value / DevicePara(ParaNames.PressCPAP).Convert & " " & DevicePara(ParaNames.PressCPAP).Unit

            ElseIf DevicePara(ParaNames.Mode).Value = 2 Then

                Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressFlex).Value / DevicePara(ParaNames.PressFlex).Convert & " " & DevicePara(ParaNames.PressFlex).Unit
            End If


            '*****************Min Pressure ***************

            Frm.PnlMinPressure.Left = FieldDX
            Frm.PnlMinPressure.Width = TextDX * 0.65
            Frm.PnlMinPressure.Height = TextDY
            Frm.PnlMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressure.AutoSize = True
            Frm.LblMinPressure.Text = PRFrmMain.DeviceLng(53)
            Frm.LblMinPressure.Left = 0.02 * TextDX
            Frm.LblMinPressure.Top = (TextDY - Frm.LblMinPressure.Height) / 2
            Frm.LblMinPressure.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblMinPressureValue.AutoSize = True
            Frm.LblMinPressureValue.Left = 0.45 * TextDX
            Frm.LblMinPressureValue.Top = (TextDY - Frm.LblMinPressureValue.Height) / 2
            Frm.LblMinPressureValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' Only in mode 2 does the min-pressure row get a Top and its own slot. In other modes
            ' XPosition is not advanced, so the serial-number row moves up directly under start
            ' pressure.
            If DevicePara(ParaNames.Mode).Value = 2 Then

                XPosition = XPosition + YPosition + TextDY

                Frm.PnlMinPressure.Top = XPosition

                If DevicePara(ParaNames.Mode).Value = 2 Then
                    Frm.LblMinPressureValue.Text = DevicePara(ParaNames.FlexLevel).Value / DevicePara(ParaNames.FlexLevel).Convert & " " & DevicePara(ParaNames.FlexLevel).Unit
                End If

            End If

            '****Serial Number ******************
            XPosition = XPosition + YPosition + TextDY

            Frm.PnlSN.Left = FieldDX
            Frm.PnlSN.Top = XPosition
            Frm.PnlSN.Width = TextDX * 0.65
            Frm.PnlSN.Height = TextDY
            Frm.PnlSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSN.AutoSize = True
            Frm.LblSN.Left = 0.02 * TextDX
            Frm.LblSN.Top = (TextDY - Frm.LblSN.Height) / 2
            Frm.LblSN.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            Frm.LblSN.Text = PRFrmMain.PatLng(26)

            ' The serial number shown below is cut to at most its first 16 characters.
            Frm.LblSNValue.AutoSize = True
            Frm.LblSNValue.Left = 0.45 * TextDX
            Frm.LblSNValue.Top = (TextDY - Frm.LblSNValue.Height) / 2
            Frm.LblSNValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            '----------------------------------------------------------
            Frm.LblSNValue.Text = Left(CStr(DevicePara(ParaNames.SerialNumber).Value), 16)


            '----------------------------------------------------------

            '****SVersion******************
            XPosition = XPosition + YPosition + TextDY

            Frm.PnlSVersion.Left = FieldDX
            Frm.PnlSVersion.Top = XPosition
            Frm.PnlSVersion.Width = TextDX * 0.65
            Frm.PnlSVersion.Height = TextDY
            Frm.PnlSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersion.AutoSize = True
            Frm.LblSVersion.Text = PRFrmMain.PatLng(27)
            Frm.LblSVersion.Left = 0.02 * TextDX
            Frm.LblSVersion.Top = (TextDY - Frm.LblSVersion.Height) / 2
            Frm.LblSVersion.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            Frm.LblSVersionValue.AutoSize = True
            Frm.LblSVersionValue.Left = 0.45 * TextDX
            Frm.LblSVersionValue.Top = (TextDY - Frm.LblSVersionValue.Height) / 2
            Frm.LblSVersionValue.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

            ' The version is shown as its integer part, a dot, and the fractional part scaled to
            ' thousandths and zero-padded. For example, 2.015 gives "2.015" and 3.1 gives "3.100";
            ' "000" rounds, so 2.0149 also gives "2.015".
            Frm.LblSVersionValue.Text = CStr(Int(PrSWVersion)) & "." & Format(1000 * (PrSWVersion - Int(PrSWVersion)), "000")

            ' The three areas are made visible only after every position is set, and IsInitialized
            ' is then set True so later calls skip the bar rebuild.
            Frm.PnlCharacter.Visible = True
            Frm.PnlDisplay.Visible = True
            Frm.PnlPatient.Visible = True
            Frm.IsInitialized = True

        Catch ex As Exception
            ' Exceptions are caught and reported only when Debugvar is set. Otherwise the layout
            ' stops at the failing step with no message, and controls already placed keep their
            ' new values.
            If Debugvar Then ErrorMessage("DesignView(FrmPatient), " + ex.ToString, "AutoTREND")
        End Try

    End Function

End Class
