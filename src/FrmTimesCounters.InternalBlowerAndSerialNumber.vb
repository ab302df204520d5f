' Handles edits to the internal blower real-time value and the two-part serial number, staging
' each edit through prDeviceHandle.SaveParaChanges. The blower text is scaled by the parameter's
' Convert factor into a tolerance window and compared with the saved raw value. A saved value
' outside the window turns the box red and stages the typed value; otherwise the saved value is
' staged again. The serial number is handled as a 16-character assembly part followed by a
' 16-character controller part. Each box pads its text to 16 characters, compares it with its half
' of the saved value, and stages it joined with the other half of the current Value.
Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

    Private Sub TxtIBlowerR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtIBlowerR.TextChanged
        Dim l_tmp_sng As Single
        Dim l_tmp_lng As Long
        Dim l_tmp_sng_ON As Single
        Try
            ' An empty box exits without staging, so whatever was staged before stays in place
            ' until the text is filled again.
            If Len(TxtIBlowerR.Text) = 0 Then
                Exit Sub
            End If
            ' CSng throws InvalidCastException on text it cannot read, which the Catch below turns
            ' into restaging the saved value.
            l_tmp_sng = CSng(TxtIBlowerR.Text)

            'convert Analog Value to Data
            l_tmp_sng_ON = (l_tmp_sng + 0.05) * prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Convert + 1
            ' l_tmp_sng is reused for the lower bound. With text 2.0 and Convert 100, the window
            ' runs from (2.0-0.049)*100-1 = 194.1 to (2.0+0.05)*100+1 = 206.
            l_tmp_sng = (l_tmp_sng - 0.049) * prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Convert - 1

            'check boundaries
            If prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved < l_tmp_sng Or prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved > l_tmp_sng_ON Then
                ' With Saved 150 against the window 194.1..206, both controls turn red and 2.0*100
                ' = 200 is staged, rounded on assignment to Long.
                LblIBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                TxtIBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                l_tmp_lng = TxtIBlowerR.Text * prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerRealTime, l_tmp_lng)
            Else
                ' A saved value inside the window is kept as it is, so a displayed value that only
                ' differs by rounding does not change the device parameter.
                LblIBlowerRValue.ForeColor = Color.Black
                TxtIBlowerR.ForeColor = Color.Black
                l_tmp_lng = prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerRealTime, l_tmp_lng)
            End If
        Catch excep As Exception
            ' Every exception marks the entry red, but only a cast failure restages the saved
            ' value.
            LblIBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            TxtIBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            If TypeOf excep Is InvalidCastException Then
                ' Unreadable text stages the saved value again, so no earlier entry is sent.
                prDeviceHandle.SaveParaChanges(ParaNames.BlowerRealTime, CLng(prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved))
            End If
            ' Any other exception is only reported when Debugvar is set.
            If Debugvar Then
                Call ErrorMessage("TxtIBlowerR_TextChanged, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtIBlowerR_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIBlowerR.KeyPress
        Try
            ' Only digits, comma and backspace can be typed. CSng parses with the current culture.
            ' Text it cannot read throws, the exception is caught, and the saved value is staged.
            If InStr("1234567890," & Chr(8), CStr(e.KeyChar)) = 0 Then
                ' Setting Handled keeps the rejected key out of the box.
                Beep()
                e.Handled = True
            End If
        Catch excep As Exception
            If Debugvar Then
                Call ErrorMessage("TxtIBlowerR_KeyPress, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtIBlowerR_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtIBlowerR.LostFocus
        Try
            If Len(TxtIBlowerR.Text) = 0 Then
                ' Writing "0" raises TextChanged again, which stages either the saved value or 0,
                ' depending on whether Saved lies in the window around 0.
                TxtIBlowerR.Text = "0"
            End If
        Catch excep As Exception
            If Debugvar Then
                Call ErrorMessage("TxtIBlowerR_LostFocus, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSN.TextChanged
        Dim l_sn_aktuell, t_insgesamt As String
        Dim i As Long
        Try
            ' Builds the first 16 characters of Saved, padded with spaces: a 10-character Saved
            ' gives Left(Saved,10) plus 6 spaces.
            For i = 0 To 15
                If Len(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved) > i Then
                    t_insgesamt = Strings.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved, i + 1)
                Else
                    t_insgesamt = t_insgesamt & " "
                End If
            Next i
            l_sn_aktuell = TxtSN.Text
            ' Pads the typed text to at least 16 characters so it lines up with the assembly half
            ' of the combined value.
            For i = 0 To 15
                If Len(l_sn_aktuell) <= i Then
                    l_sn_aktuell = l_sn_aktuell & " "
                End If
            Next i
            ' Trim on both sides means leading or trailing spaces never count as a change.
            If Trim(l_sn_aktuell) <> Trim(t_insgesamt) Then
                TxtSN.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                ' Only this handler sets m_SerialnumberWasChanged; the controller box leaves it
                ' untouched.
                Me.m_SerialnumberWasChanged = True
            Else
                TxtSN.ForeColor = Color.Black
                Me.m_SerialnumberWasChanged = False
            End If
            'only the assembleys serialnumber, not the controllers will be converted
            prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, l_sn_aktuell & Strings.Right(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16))
        Catch excep As Exception
            If Debugvar Then
                Call ErrorMessage("TxtSN_TextChanged, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtSN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSN.KeyPress
        Try
            ' Keys below space or above tilde are beeped and swallowed, except backspace.
            If (e.KeyChar < " " Or e.KeyChar > "~") And e.KeyChar <> Chr(8) Then
                Beep()
                e.Handled = True
            End If
        Catch excep As Exception
            If Debugvar Then
                Call ErrorMessage("TxtSN_KeyPress, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtController_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtController.TextChanged
        Dim l_sn_aktuell, t_insgesamt As String
        Dim i As Long
        Try
            ' Collects characters 17 to 32 of Saved, padded: a 20-character Saved gives
            ' Mid(Saved,17,4) plus 12 spaces.
            For i = 16 To 31
                If Len(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved) > i Then
                    t_insgesamt = Mid(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved, 17, i - 15)
                Else
                    t_insgesamt = t_insgesamt & " "
                End If
            Next i
            l_sn_aktuell = TxtController.Text
            For i = 0 To 15
                If Len(l_sn_aktuell) <= i Then
                    l_sn_aktuell = l_sn_aktuell & " "
                End If
            Next i
            If Trim(l_sn_aktuell) <> Trim(t_insgesamt) Then
                TxtController.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtController.ForeColor = Color.Black
            End If
            ' The first 16 characters of the current Value keep the assembly half while the padded
            ' controller text replaces the rest.
            prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, Strings.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16) & l_sn_aktuell)
        Catch excep As Exception
            If Debugvar Then
                Call ErrorMessage("TxtController_TextChanged, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtController_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtController.KeyPress
        Try
            If (e.KeyChar < " " Or e.KeyChar > "~") And e.KeyChar <> Chr(8) Then
                Beep()
                e.Handled = True
            End If
        Catch excep As Exception
            If Debugvar Then
                Call ErrorMessage("TxtController_KeyPress, " & excep.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

End Class
