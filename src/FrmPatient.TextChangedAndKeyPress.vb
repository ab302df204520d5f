' Handles typing in the patient form's text boxes. KeyPress handlers filter keystrokes.
' TextChanged handlers parse the text, convert it to device units, and mark the box red when the
' value differs from the parameter's Saved value and black when it matches. Each value is then
' passed to prDeviceHandle.SaveParaChanges under a fixed numeric code. The birthday box is checked
' only when it loses focus. Because the key filters block most bad characters first, the later
' CSng/CLng parsing usually succeeds, and any parse error is caught.
Option Strict Off
Option Explicit On
Imports Tools
Imports log4net

Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form


#Region " Eventhandler controls"

    ''' <summary>
    ''' Saves weight under code 264 on every edit, so the pending value always follows the box
    ''' contents.
    ''' </summary>
    Private Sub TxtWeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lValue As Long
        Try
            'check if entry empty
            If Len(TxtWeight.Text) = 0 Then
                ' Empty text clears the BMI label and saves 0 under the same code, and the colour
                ' is left as it was.
                LblBMIValue.Text = ""
                lValue = 0
                Call prDeviceHandle.SaveParaChanges(264, lValue)
                Exit Sub
            End If
            'check for leading decimal separator
            If InStr(TxtWeight.Text, decimalChar) = 1 Then
                ' Prepending "0" turns a leading separator into a parseable number. Setting Text
                ' raises TextChanged again, so the handler runs once more on the fixed text before
                ' this call continues.
                TxtWeight.Text = "0" & TxtWeight.Text
                TxtWeight.SelectionStart = Len(TxtWeight.Text)
            End If

            'convert to kg if lb is checked
            Dim sngCentiMeter As Single = CSng(TxtWeight.Text)
            ' The pound factor 0.45359237 gives kilograms, and the result is then scaled by the
            ' parameter's Convert factor and rounded to even. For example, 150 lb gives about
            ' 68.04 kg; with a Convert of 10 that is 680.39, stored as 680.
            If RBtnLb.Checked Then
                'convert lb to kg, round and convert to TRENDset-Units
                lValue = Math.Round(sngCentiMeter * 0.45359237 * prDeviceHandle.PatientPara(PatientNames.Weight).Convert)
            Else
                'round and convert into TRENDset units
                lValue = Math.Round(sngCentiMeter * prDeviceHandle.PatientPara(PatientNames.Weight).Convert)
            End If
            'indicate changes
            If lValue <> prDeviceHandle.PatientPara(PatientNames.Weight).Saved Then
                ' A red colour marks an unsaved change, and typing the saved value back turns the
                ' box black again.
                TxtWeight.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtWeight.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(264, lValue)
        Catch excpt As Exception
            ' A parse failure, such as text holding only a separator, skips the save entirely and
            ' is reported only when Debugvar is set.
            If Debugvar Then ErrorMessage("TxtWeight_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    ''' <summary>
    ''' Height is parsed as a whole number, which the digits-only key filter normally guarantees.
    ''' </summary>
    Private Sub TxtHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lValue As Long
        Try
            If Len(TxtHeight.Text) = 0 Then
                LblBMIValue.Text = ""
                lValue = 0
                Call prDeviceHandle.SaveParaChanges(265, lValue)
                Exit Sub
            End If
            'convert to cm if inch is checked
            lValue = CLng(TxtHeight.Text)
            ' Only inch entries get the 2.54 factor and the Convert scaling. For example, 70 in
            ' gives 177.8, which with a Convert of 10 becomes 1778. Centimetre entries are
            ' compared and saved exactly as typed.
            If RBtnIn.Checked Then
                lValue = Math.Round(lValue * 2.54 * prDeviceHandle.PatientPara(PatientNames.Height).Convert)
            End If
            'indicate changes
            If lValue <> prDeviceHandle.PatientPara(PatientNames.Height).Saved Then
                TxtHeight.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtHeight.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(265, lValue)
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtHeight_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    ''' <summary>
    ''' Code 267 pairs with the BPdias parameter for both the saved-value comparison and the save,
    ''' and an empty box saves 0.
    ''' </summary>
    Private Sub TxtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lValue As Long
        Try
            If Len(TxtMin.Text) = 0 Then
                lValue = 0
                Call prDeviceHandle.SaveParaChanges(267, lValue)
                Exit Sub
            End If
            lValue = CLng(TxtMin.Text)
            'indicate changes
            If lValue <> prDeviceHandle.PatientPara(PatientNames.BPdias).Saved Then
                TxtMin.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtMin.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(267, lValue)
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtMin_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub
    ''' <summary>
    ''' Code 266 pairs with the BPsys parameter in the same way.
    ''' </summary>
    Private Sub TxtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lValue As Long
        Try
            If Len(TxtMax.Text) = 0 Then
                lValue = 0
                Call prDeviceHandle.SaveParaChanges(266, lValue)
                Exit Sub
            End If

            lValue = CLng(TxtMax.Text)
            'indicate changes
            If lValue <> prDeviceHandle.PatientPara(PatientNames.BPsys).Saved Then
                TxtMax.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtMax.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(266, lValue)
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtMax_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub
    ''' <summary>
    ''' Text fields save the string as it is, empty included, so there is no empty-input branch.
    ''' </summary>
    Private Sub TxtInsurance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sValue As String
        Try
            sValue = TxtInsurance.Text

            'indicate changes
            If sValue <> prDeviceHandle.PatientPara(PatientNames.Insurance).Saved Then
                TxtInsurance.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtInsurance.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(269, sValue)
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtInsurance_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub
    Private Sub TxtGP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sValue As String
        Try
            sValue = TxtGP.Text

            'indicate changes
            If sValue <> prDeviceHandle.PatientPara(PatientNames.Physician).Saved Then
                TxtGP.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtGP.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(270, sValue)
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtGP_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    Private Sub TxtComment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iMaxLines As Integer = 35
        Dim sValue As String
        Dim iNumLines As Integer
        Try
            'limit textbox to 35 lines
            iNumLines = TxtComment.Lines.Length
            ' When a 36th line appears, the lines beyond index 34 are dropped and the caret is
            ' moved to the end so the box scrolls to the last kept line. Writing the lines back
            ' raises TextChanged again, and that second run finds 35 lines or fewer.
            If iNumLines > iMaxLines Then
                ReDim Preserve TxtComment.Lines(iMaxLines - 1)
                TxtComment.SelectionStart = Len(TxtComment.Text)
                TxtComment.ScrollToCaret()
            End If
            sValue = TxtComment.Text
            'indicate changes
            If sValue <> prDeviceHandle.PatientPara(PatientNames.Comment).Saved Then
                TxtComment.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtComment.ForeColor = Color.Black
            End If
            'save changes
            Call prDeviceHandle.SaveParaChanges(271, sValue)
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtComment_TextChanged, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

#End Region

#Region " Eventhandler field"


    ''' <summary>
    ''' Only digits and backspace (Chr(8)) pass. Setting Handled to True discards any other key
    ''' after the beep.
    ''' </summary>
    Private Sub TxtMin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If InStr("1234567890" & Chr(8), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtMin_KeyPress, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    Private Sub TxtMax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If InStr("1234567890" & Chr(8), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtMax_KeyPress, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    Private Sub TxtHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If InStr("1234567890" & Chr(8), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtHeight_KeyPress, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    ''' <summary>
    ''' The separator in decimalChar is accepted only while the text contains none yet, which keeps
    ''' at most one separator for CSng to parse.
    ''' </summary>
    Private Sub TxtWeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            If InStr("1234567890" & Chr(8), e.KeyChar) = 0 Then
                If InStr(decimalChar, e.KeyChar) Then
                    'prevent multiple decimal separators
                    If InStr(TxtWeight.Text, decimalChar) Then
                        Beep()
                        e.Handled = True
                    End If
                Else
                    Beep()
                    e.Handled = True
                End If
            End If
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtWeight_KeyPress, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub
    Private Sub TxtBirthday_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            ' Letters, umlauts and the separators . / - and space are allowed, so dates can be
            ' typed in several written forms. Whether the result is a real date is checked on
            ' focus loss.
            If InStr("1234567890./- ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyzäüöÄÖÜ" & Chr(8), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch excpt As Exception
            If Debugvar Then ErrorMessage("TxtBirthday_KeyPress, " & excpt.ToString, "FrmPatient")
        End Try
    End Sub

    Private Sub TxtBirthday_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dtValue As DateTime, dValue As DateTime
        Dim iCorrectedYear As Integer
        Try
            ' ShowAlways is turned off, so the range tooltip appears only while the form is
            ' active.
            AToolTip.ShowAlways = False
            ' For invalid text, the text is selected in full and Select puts focus back on the
            ' box. The tooltip then shows the accepted range, from year 100 to year 9999,
            ' formatted by the current culture.
            If TxtBirthday.Text <> "" And Not IsDate(TxtBirthday.Text) Then
                TxtBirthday.SelectionStart = 0
                TxtBirthday.SelectionLength = Len(TxtBirthday.Text)
                TxtBirthday.Select()

                AToolTip.SetToolTip(TxtBirthday, CStr(DateSerial(100, 1, 1)) & " - " & CStr(DateSerial(9999, 12, 31)))
            Else
                AToolTip.SetToolTip(TxtBirthday, "")

                ' Len of a non-empty string converts to True under Option Strict Off.
                If Len(TxtBirthday.Text) Then
                    dtValue = Convert.ToDateTime(TxtBirthday.Text)
                    ' A date later than today's midnight moves back 100 years, so a year two ahead
                    ' of today becomes 98 years ago. If that year has no such day, as with the
                    ' 29th of February, DateSerial rolls it forward.
                    If dtValue.Ticks > Date.Today.Ticks Then
                        iCorrectedYear = dtValue.Year - 100
                        dValue = DateSerial(iCorrectedYear, dtValue.Month, dtValue.Day)
                        dtValue = dValue
                    End If

                    ' Rewriting the text in short-date form keeps the display the same as the
                    ' saved DateTime.
                    TxtBirthday.Text = dtValue.ToShortDateString
                    Call prDeviceHandle.SaveParaChanges(263, dtValue)
                Else
                    ' A cleared birthday saves 0L under the same code 263.
                    Call prDeviceHandle.SaveParaChanges(263, 0L)
                End If
            End If
        Catch ex As Exception
            ' Unlike the other handlers, errors here are always written to the log4net logger,
            ' whatever Debugvar is set to.
            log.Error("error in Eventhandler TxtBirthday_LostFocus", ex)
        End Try
    End Sub

#End Region
End Class
