' Range-checks the patient weight, height and two blood pressure boxes when each loses focus,
' using one shared tooltip. Each handler parses its box, converts pounds or inches to metric when
' that radio button is checked, and compares the result with its limits. Out-of-range input is
' reselected with a tooltip giving the allowed range, while in-range input clears that tooltip.
' The weight and height handlers then recompute BMI from the stored patient parameters, not from
' the typed text. Exceptions, including failed parsing, show a message only when Debugvar is set.
Option Strict Off
Option Explicit On

Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One ToolTip serves all four boxes, and each handler sets text only for its own box.
    ''' </summary>
    Private AToolTip As New System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Checked against the weight text to decide whether the entry is rewritten to one decimal
    ''' place.
    ''' </summary>
    Private decimalChar As Char

    ''' <summary>
    ''' Shows BMI to one decimal place, or is blank when the stored weight or height is zero.
    ''' </summary>
    Friend WithEvents LblBMIValue As System.Windows.Forms.Label
    Friend WithEvents TxtMin As System.Windows.Forms.TextBox
    Friend WithEvents TxtMax As System.Windows.Forms.TextBox

    Private Sub TxtWeight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim temp As Double, temp1 As Single, temp2 As Single, bmi As Double

        Try

            AToolTip.ShowAlways = False

            ' An empty box leaves the tooltip and BMI label unchanged.
            If TxtWeight.Text = "" Then Exit Sub

            ' Only text that contains decimalChar is rewritten, for example "72.26" becomes
            ' "72.3", so whole numbers stay as typed. CDbl throws on non-numeric text, and the
            ' Catch below handles it.
            If InStr(TxtWeight.Text, decimalChar) > 0 Then
                temp = CDbl(TxtWeight.Text)
                TxtWeight.Text = Format(temp, "0.0")
            Else
                temp = CDbl(TxtWeight.Text)
            End If

            ' For example, 150 lb × 0.45359237 gives 68.04 kg, so the range test below always
            ' works in kilograms.
            If RBtnLb.Checked = True Then temp = temp * 0.45359237 'lbs entered --> calc kg

            AToolTip.SetToolTip(TxtWeight, "")

            ' The limits are fixed at 0 to 6553.4 kg, and 14447.7 lb in the pound tooltip is about
            ' the same upper limit. The kilogram tooltip is built from the parameter's Min and Max
            ' divided by Convert.
            If temp > (6553.4) Or temp < (0) Then
                ' Selecting all the text and refocusing the box lets the user type over the bad
                ' value at once.
                TxtWeight.SelectionStart = 0
                TxtWeight.SelectionLength = Len(TxtWeight.Text)
                TxtWeight.Select()
                If RBtnLb.Checked = True Then
                    AToolTip.SetToolTip(TxtWeight, Format(0, "0.0") + "-" + Format(14447.7, "0.0") & " lb")
                Else
                    AToolTip.SetToolTip(TxtWeight, prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Min / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Convert & "-" & prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Max / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Convert & " kg")
                End If
            Else

                ' Only this box's tooltip is cleared; the other boxes keep theirs.
                AToolTip.SetToolTip(TxtWeight, "")

                ' Uses the stored Value of each parameter divided by its Convert factor. For
                ' example, 70 kg and 175 cm give 70 / 1.75 ^ 2 = 22.86, shown as "22.9", because ^
                ' binds tighter than /.
                If prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Value <> 0 And prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Value <> 0 Then
                    temp1 = prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Value / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Convert
                    ' Dividing by Convert gives centimetres, and dividing by 100 gives metres.
                    temp2 = prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Value / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Convert / 100
                    bmi = temp1 / temp2 ^ 2
                    LblBMIValue.Text = Format(bmi, "0.0")
                Else
                    LblBMIValue.Text = ""
                End If


            End If

        Catch excep As System.Exception
            ' After any exception the box keeps its text and gets no range tooltip.
            If Debugvar = True Then ErrorMessage("TxtWeight_LostFocus, " & excep.ToString, "FrmPatient")
        End Try

    End Sub

    Private Sub TxtHeight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim temp As Double, temp1 As Single, temp2 As Single, bmi As Double

        Try

            AToolTip.ShowAlways = False

            If TxtHeight.Text = "" Then Exit Sub

            temp = CDbl(TxtHeight.Text)

            ' For example, 70 in × 2.54 gives 177.8 cm, which passes the 1 to 254 cm test. 254 cm
            ' equals the 100 in shown in the inch tooltip.
            If RBtnIn.Checked = True Then temp = temp * 2.54

            AToolTip.SetToolTip(TxtHeight, "")

            If temp > (254) Or temp < (1) Then
                TxtHeight.SelectionStart = 0
                TxtHeight.SelectionLength = Len(TxtHeight.Text)
                TxtHeight.Select()
                If RBtnIn.Checked = True Then
                    AToolTip.SetToolTip(TxtHeight, "1-100 in")
                Else
                    AToolTip.SetToolTip(TxtHeight, prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Min / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Convert & "-" & prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Max / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Convert & " cm")
                End If
            Else
                AToolTip.SetToolTip(TxtHeight, "")

                ' Same BMI calculation as in the weight handler, so either box refreshes the
                ' label.
                If prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Value <> 0 And prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Value <> 0 Then
                    temp1 = prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Value / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Weight).Convert
                    temp2 = prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Value / prDeviceHandle.PatientPara(Deklarationen.PatientNames.Height).Convert / 100
                    bmi = temp1 / temp2 ^ 2
                    LblBMIValue.Text = Format(bmi, "0.0")
                Else
                    LblBMIValue.Text = ""
                End If

            End If


        Catch excep As System.Exception
            If Debugvar = True Then ErrorMessage("TxtHeight_LostFocus, " & excep.ToString, "FrmPatient")
        End Try

    End Sub

    Private Sub TxtMin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim temp As Long

        Try

            ' Unlike the weight and height handlers, an empty box exits before ShowAlways is
            ' changed.
            If TxtMin.Text = "" Then Exit Sub

            AToolTip.ShowAlways = False

            ' CLng rounds decimals, for example "80.6" becomes 81, and throws on non-numeric text.
            temp = CLng(TxtMin.Text)

            AToolTip.SetToolTip(TxtMin, "")

            ' The upper bound comes from the diastolic parameter's Max and the lower bound is
            ' fixed at 1. The tooltip instead shows that parameter's Min and a fixed 999.
            If temp > (prDeviceHandle.PatientPara(Deklarationen.PatientNames.BPdias).Max) Or temp < (1) Then
                TxtMin.SelectionStart = 0
                TxtMin.SelectionLength = Len(TxtMin.Text)
                TxtMin.Select()
                AToolTip.SetToolTip(TxtMin, prDeviceHandle.PatientPara(Deklarationen.PatientNames.BPdias).Min & "-999 mmHg")
            Else

                AToolTip.SetToolTip(TxtMin, "")

            End If

        Catch excep As System.Exception
            If Debugvar = True Then ErrorMessage("TxtMin_LostFocus, " & excep.ToString, "FrmPatient")
        End Try

    End Sub

    Private Sub TxtMax_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim temp As Long

        Try

            If TxtMax.Text = "" Then Exit Sub

            AToolTip.ShowAlways = False

            temp = CLng(TxtMax.Text)

            AToolTip.SetToolTip(TxtMax, "")

            ' Same check as TxtMin, but against the systolic parameter's Max.
            If temp > (prDeviceHandle.PatientPara(Deklarationen.PatientNames.BPsys).Max) Or temp < (1) Then
                TxtMax.SelectionStart = 0
                TxtMax.SelectionLength = Len(TxtMax.Text)
                TxtMax.Select()
                AToolTip.SetToolTip(TxtMax, prDeviceHandle.PatientPara(Deklarationen.PatientNames.BPsys).Min & "-999 mmHg")
            Else

                AToolTip.SetToolTip(TxtMax, "")

            End If


        Catch excep As System.Exception
            If Debugvar = True Then ErrorMessage("TxtMax_LostFocus, " & excep.ToString, "FrmPatient")
        End Try

    End Sub

End Class
