' Handles user edits of the blower time, therapy time and standby fields, and the button that
' sends the PC clock to the device. The two time fields share one pattern. Key presses are limited
' to digits, comma and backspace, and empty text becomes 0 when focus leaves. Each text change
' compares the typed value, scaled by the parameter's Convert factor, with the device's Saved
' value within a tolerance band. A value outside the band turns red and is staged with
' SaveParaChanges. A value inside the band turns black and the saved value is staged again.
' Deletes and the clock write are passed to prDeviceHandle, which holds the parameter data.
Imports System.Windows.Forms

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

#Region " User Panel - Set Date and Time "

    ''' <summary>
    ''' When focus leaves, empty text is replaced by the integer 0, which VB turns into the string
    ''' "0", so the field is never left blank.
    ''' </summary>
    Private Sub TxtStandby_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtStandby.LostFocus
        Try
            If Len(TxtStandby.Text) = 0 Then TxtStandby.Text = 0
        Catch ex As Exception : If Debugvar Then ErrorMessage("TxtStandby_LostFocus, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

    ''' <summary>
    ''' Deleting the blower counter is left entirely to prDeviceHandle; no field on the form is
    ''' reset here.
    ''' </summary>
    Private Sub BtnBlowerRDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBlowerRDelete.Click
        prDeviceHandle.BlowerDeleteClicked()
    End Sub

    Private Sub TxtBlowerR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBlowerR.TextChanged
        Dim fValue As Single
        Dim dwVal As Long
        Dim fTemp As Single
        Try

            ' Empty text is skipped and not staged, so clearing the box leaves the last staged
            ' value until LostFocus writes 0.
            If Len(TxtBlowerR.Text) = 0 Then Exit Sub

            ' If CSng cannot parse the text, such as a lone comma, the Catch turns the field red
            ' and stages the saved value again.
            fValue = CSng(TxtBlowerR.Text)
            ' The band is a little wider than the typed value, in device units. Example: text "2"
            ' with Convert 10 gives an upper bound of 2.05*10+1 = 21.5 and a lower bound of
            ' 1.951*10-1 = 18.51. A Saved value of 20 lies inside; 25 lies outside.
            fTemp = (fValue + 0.05) * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert + 1
            fValue = (fValue - 0.049) * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert - 1

            ' Saved is compared in device units, so an out-of-band result means the typed value
            ' differs from what the device currently holds.
            If prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved < fValue Or _
               prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved > fTemp Then
                LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                TxtBlowerR.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)

                ' The text string is multiplied by Convert, and the result is rounded when it is
                ' stored in the Long. In the example above, "2" stages 20.
                dwVal = TxtBlowerR.Text * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, dwVal)
            Else
                LblBlowerRValue.ForeColor = Color.Black
                TxtBlowerR.ForeColor = Color.Black
                ' Inside the band the device's own Saved value is staged again, so the latest
                ' SaveParaChanges call for this parameter carries the saved value.
                dwVal = prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, dwVal)
            End If

        Catch ex As Exception
            LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            ' Only a failed conversion stages the saved value again. Other exceptions only color
            ' the field red and are logged when Debugvar is set.
            If TypeOf ex Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, CLng(prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved))
            End If
            If Debugvar Then ErrorMessage("TxtBlowerR_TextChanged, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub

    Private Sub TxtBlowerR_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtBlowerR.KeyPress
        Try

            ' Chr(8) is backspace. Any other key beeps, and setting Handled keeps the character
            ' out of the box. Pasted text is not filtered here.
            If InStr("1234567890," & Chr(8), CStr(e.KeyChar)) = 0 Then
                Beep()
                e.Handled = True
            End If

        Catch ex As Exception : If Debugvar Then ErrorMessage("TxtBlowerR_KeyPress, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub

    Private Sub TxtBlowerR_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBlowerR.LostFocus
        Try
            ' Setting Text raises TextChanged again, so a field left empty is then evaluated and
            ' staged as 0.
            If Len(TxtBlowerR.Text) = 0 Then TxtBlowerR.Text = 0
        Catch ex As Exception : If Debugvar Then ErrorMessage("TxtBlowerR_LostFocus, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub


    ''' <summary>
    ''' Deleting the therapy counter is likewise left entirely to prDeviceHandle.
    ''' </summary>
    Private Sub BtnTherapyDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTherapyDelete.Click
        prDeviceHandle.TherapyDeleteClicked()
    End Sub

    Private Sub TxtTherapy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtTherapy.TextChanged
        Dim fValue As Single
        Dim dwVal As Long
        Dim fTemp As Single
        Try

            If Len(TxtTherapy.Text) = 0 Then Exit Sub

            fValue = CSng(TxtTherapy.Text)
            ' Same tolerance band as the blower field, using the TherapyTime Convert factor.
            fTemp = (fValue + 0.05) * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert + 1
            fValue = (fValue - 0.049) * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert - 1

            If prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved < fValue Or _
               prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved > fTemp Then
                LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                TxtTherapy.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)

                ' The text is scaled and rounded to a Long exactly as for the blower time.
                dwVal = TxtTherapy.Text * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, dwVal)
            Else
                LblTherapyValue.ForeColor = Color.Black
                TxtTherapy.ForeColor = Color.Black
                dwVal = prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, dwVal)
            End If

        Catch ex As Exception
            LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            TxtTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            If TypeOf ex Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, CLng(prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved))
            End If
            If Debugvar Then ErrorMessage("TxtTherapy_TextChanged, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub


    Private Sub TxtTherapy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtTherapy.KeyPress
        Try

            ' Same filter as the blower field: digits, comma and backspace only.
            If InStr("1234567890," & Chr(8), CStr(e.KeyChar)) = 0 Then
                Beep()
                e.Handled = True
            End If

        Catch ex As Exception : If Debugvar Then ErrorMessage("TxtTherapy_KeyPress, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub

    Private Sub TxtTherapy_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtTherapy.LostFocus
        Try

            ' Setting Text here fires TxtTherapy_TextChanged, which stages 0 for a field left
            ' blank.
            If Len(TxtTherapy.Text) = 0 Then TxtTherapy.Text = 0

        Catch ex As Exception : If Debugvar Then ErrorMessage("TxtTherapy_LostFocus, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub


    Private Sub BtnSendPCTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSendPCTime.Click

        Try
            ' TimerNow is stopped while the device clock is written and the pickers are reset. It
            ' starts again when this handler ends, also if writing the clock failed.
            Me.TimerNow.Enabled = False
            ' The second counter is cleared and the manual-change flag set before the device
            ' write, so they hold these values even if the write throws.
            m_totalSecondCounter = 0
            m_TimeWasManuallyChanged = True

            ' Unlike the other handlers, a failure here is always reported, not only under
            ' Debugvar. The pickers are then not updated.
            prDeviceHandle.WriteDateTimeNow()

            ' The pickers are set only after a successful write, so they show the PC time that was
            ' just sent.
            Me.m_TimePicker.Value = Now()
            Me.m_DatePicker.Value = Now()
            Me.m_DatePicker.startUserPainting()

        Catch ex As Exception : ErrorMessage("BtnSendPCTime_Click, " & ex.ToString, "FrmTimesCounters")
        Finally
            Me.TimerNow.Enabled = True
        End Try
    End Sub

#End Region
End Class
