' These handlers keep a slumber dropdown and two service-interval text boxes in step with device
' parameters held by prDeviceHandle. Each change compares the entry with the parameter's Saved
' value, turns the control red when they differ or black when they match, then passes a value to
' SaveParaChanges. The text boxes accept only digits, comma and backspace from the keyboard, and
' refill an emptied box with 0 when focus leaves, which raises TextChanged again. The delete
' button works only in service modes 1 and 2. Exceptions are reported through ErrorMessage only
' when Debugvar is True.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form


    Private Sub CboSlumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboSlumber.SelectedIndexChanged

        Try
            ' Selections made before IsInitialized is set are ignored, so nothing is colored or
            ' queued.
            If Not IsInitialized Then Exit Sub
            ' The index is mapped to a parameter value as index * VStep + Min; for example, index
            ' 3 with VStep 5 and Min 5 gives 20, which is then compared with Saved.
            If CboSlumber.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AlarmClockSlumber).VStep + prDeviceHandle.DevicePara(ParaNames.AlarmClockSlumber).Min <> prDeviceHandle.DevicePara(ParaNames.AlarmClockSlumber).Saved Then
                CboSlumber.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboSlumber.ForeColor = Color.Black
            End If
            ' SaveParaChanges receives the unscaled selected index, whether or not the selection
            ' matches Saved.
            prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockSlumber, CboSlumber.SelectedIndex)
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("CboSlumber_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try

    End Sub

#Region "Service Counter"
    Private Sub BtnSCDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSCDelete.Click
        ' In any other ServiceMode the click does nothing.
        If ServiceMode = 2 Or ServiceMode = 1 Then
            prDeviceHandle.DeleteRSCounters()
        End If
    End Sub

    Private Sub TxtSStandby_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSStandby.TextChanged
        Try
            Dim lSValue As Single
            Dim lSValueL As Long
            Dim lSTotalValue As Single

            If Len(TxtSStandby.Text) = 0 Then Exit Sub
            ' Text that CSng cannot parse throws into the Catch, which turns the field red and
            ' queues the saved value again.
            lSValue = CSng(TxtSStandby.Text)
            ' The entry is in display units, and Convert scales it to stored units. The value
            ' counts as unchanged if Saved falls between (v-0.049)*Convert-1 and
            ' (v+0.05)*Convert+1. For example, entering 2.5 with Convert 10 gives a window of
            ' 23.51 to 26.5, so a Saved value of 25 stays black and a Saved value of 30 turns red.
            lSTotalValue = (lSValue + 0.05) * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert + 1
            lSValue = (lSValue - 0.049) * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert - 1
            If (prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved < lSValue _
            Or prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved > lSTotalValue) Then
                LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                ' The text is converted implicitly, and the product is rounded to a whole Long
                ' before it is queued; 2.5 with Convert 10 queues 25.
                lSValueL = TxtSStandby.Text * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, lSValueL)
            Else
                LblSStandbyValue.ForeColor = Color.Black
                TxtSStandby.ForeColor = Color.Black
                ' Inside the window, Saved itself is queued rather than the rounded entry, so the
                ' value sent equals the stored one.
                lSValueL = prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, lSValueL)
            End If
        Catch ex As Exception
            ' Any failure colors both controls red. Exceptions other than a failed cast leave the
            ' queued value as it was.
            LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            If TypeOf ex Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, CLng(prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved))
            End If
            If Debugvar = True Then
                ErrorMessage("TxtSStandby_TextChanged, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSStandby_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSStandby.KeyPress
        Try
            ' Chr(Keys.Back) is the backspace character, and the comma serves as the decimal
            ' separator. Every other key, including period and minus, beeps and is swallowed by
            ' setting e.Handled. Pasted text is not filtered here, which is why TextChanged must
            ' handle parse failures.
            If InStr("1234567890," & Chr(Keys.Back), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("TxtSStandby_KeyPress, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSStandby_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSStandby.LostFocus
        Try
            ' Assigning 0 stores "0" and raises TextChanged, which compares 0 against Saved.
            If Len(TxtSStandby.Text) = 0 Then TxtSStandby.Text = 0
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("TxtSStandby_LostFocus, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSBlowerR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSBlowerR.TextChanged
        Try
            Dim lSValue As Single
            Dim lSValueL As Long
            Dim lSTotalValue As Single

            If Len(TxtSBlowerR.Text) = 0 Then Exit Sub
            ' The blower box uses the same tolerance window and coloring as the standby box,
            ' applied to BlowerServiceTime.
            lSValue = CSng(TxtSBlowerR.Text)
            lSTotalValue = (lSValue + 0.05) * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert + 1
            lSValue = (lSValue - 0.049) * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert - 1
            If (prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved < lSValue _
            Or prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved > lSTotalValue) Then
                LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                ' The typed text times Convert is rounded to a Long and queued as the new blower
                ' value.
                lSValueL = TxtSBlowerR.Text * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, lSValueL)
            Else
                LblSBlowerRValue.ForeColor = Color.Black
                TxtSBlowerR.ForeColor = Color.Black
                lSValueL = prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, lSValueL)
            End If
        Catch ex As Exception
            LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            ' Only a failed parse re-queues the stored blower value.
            If TypeOf ex Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, CLng(prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved))
            End If
            If Debugvar = True Then
                ErrorMessage("TxtSBlowerR_TextChanged, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSBlowerR_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSBlowerR.KeyPress
        Try
            ' The blower box uses the same keystroke filter as the standby box.
            If InStr("1234567890," & Chr(Keys.Back), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("TxtSBlowerR_KeyPress, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSBlowerR_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSBlowerR.LostFocus
        Try
            ' An empty blower box becomes "0" when it loses focus, which re-runs the TextChanged
            ' comparison.
            If Len(TxtSBlowerR.Text) = 0 Then TxtSBlowerR.Text = 0
        Catch ex As Exception
            If Debugvar = True Then
                ErrorMessage("TxtSBlowerR_LostFocus, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

#End Region

End Class
