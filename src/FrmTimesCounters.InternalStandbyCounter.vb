' Handles edits to the standby cycle and to the standby and blower running-time counters. Each
' value that differs from the device's saved value is shown in red, and matching values are shown
' in black. Every handler turns its control's value into device units and passes it to
' prDeviceHandle.SaveParaChanges, which holds the pending change. In service mode 2 the counters
' are editable text boxes; otherwise they are labels with an "h" suffix. Errors are caught and
' reported only when Debugvar is True.
Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

    Private Sub CboIStandbyD_SelectedIndexChanged(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles CboIStandbyD.SelectedIndexChanged

        Try
            Dim valSng As Object

            ' The combo index maps linearly onto the parameter range as index * VStep + Min. For
            ' example, index 3 with VStep 5 and Min 10 gives 25.
            valSng = CboIStandbyD.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.StandByCycle).VStep + prDeviceHandle.DevicePara(ParaNames.StandByCycle).Min

            If valSng <> prDeviceHandle.DevicePara(ParaNames.StandByCycle).Saved Then
                CboIStandbyD.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboIStandbyD.ForeColor = Color.Black
            End If
            ' The raw combo index, not the computed value, is what gets passed on here.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByCycle, CboIStandbyD.SelectedIndex)

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("CboIStandbyD_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

    Private Sub BtnIStandby_Click(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles BtnIStandby.Click

        Try
            Dim valLng As Long
            ' Reset always writes zero hours.
            valLng = 0
            ' In service mode 2, setting TxtIStandby.Text raises TxtIStandby_TextChanged, which
            ' runs its own comparison and save before this handler continues.
            If ServiceMode = 2 Then
                TxtIStandby.Text = Format(valLng, "0.0")
            Else
                LblIStandbyValue.Text = Format(valLng, "0.0") + " h"
            End If

            ' Zero times Convert is zero, so the counter turns red whenever the saved value is
            ' nonzero.
            If (valLng * prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Convert) <> prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved Then
                TxtIStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                LblIStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtIStandby.ForeColor = Color.Black
                LblIStandbyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByRealTime, valLng)

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("BtnIStandby_Click, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

    Private Sub TxtIStandby_TextChanged(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles TxtIStandby.TextChanged

        Try
            Dim valLng As Long
            Dim valSngcal As Single
            Dim valSngmaxcal As Single
            Dim valSng As Single

            ' An empty box is skipped so CSng does not fail while the user clears it; LostFocus
            ' later puts "0" back.
            If Len(TxtIStandby.Text) = 0 Then Exit Sub
            ' CSng parses with the current culture, so a comma typed as the decimal separator
            ' depends on regional settings.
            valSng = CSng(TxtIStandby.Text)
            ' The saved value counts as unchanged if it lies within the shown hours ±0.05,
            ' converted, plus one unit of slack. For example, 2.0 h with Convert 60 gives a window
            ' of 116.06 to 124.
            valSngmaxcal = CSng((valSng + 0.05) * prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Convert + 1)
            valSngcal = CSng((valSng - 0.049) * prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Convert - 1)
            If prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved < valSngcal Or _
               prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved > valSngmaxcal Then
                LblIStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                TxtIStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                ' The string is multiplied late-bound, and assigning the result to a Long rounds
                ' it to whole device units.
                valLng = TxtIStandby.Text * prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.StandByRealTime, valLng)
            Else
                LblIStandbyValue.ForeColor = Color.Black : TxtIStandby.ForeColor = Color.Black
                ' Inside the tolerance, the exact saved value is resubmitted, so rounding the
                ' display to one decimal creates no spurious change.
                valLng = prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.StandByRealTime, valLng)
            End If

        Catch ex As Exception
            LblIStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            TxtIStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            ' Unparseable text such as "1,2,3" raises InvalidCastException. The saved value is
            ' then resubmitted while the red colour flags the bad input.
            If TypeOf ex Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.StandByRealTime, CLng(prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved))
            End If
            If Debugvar = True Then ErrorMessage("TxtIStandby_TextChanged, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

    Private Sub TxtIStandby_KeyPress(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIStandby.KeyPress

        Try
            ' Only digits, comma and backspace are accepted; any other key beeps and is discarded.
            If InStr("1234567890," & vbBack, CStr(e.KeyChar)) = 0 Then
                Beep()
                e.Handled = True
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("TxtIStandby_KeyPress, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

    Private Sub TxtIStandby_LostFocus(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles TxtIStandby.LostFocus

        Try
            ' Writing "0" raises TextChanged, which then saves zero hours if the saved counter is
            ' nonzero.
            If Len(TxtIStandby.Text) = 0 Then
                TxtIStandby.Text = "0"
            End If

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("TxtIStandby_LostFocus, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors BtnIStandby_Click for the blower running-time counter.
    ''' </summary>
    Private Sub BtnIBlowerR_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles BtnIBlowerR.Click

        Try
            Dim valLng As Long
            valLng = 0
            If ServiceMode = 2 Then
                TxtIBlowerR.Text = Format(valLng, "0.0")
            Else
                LblIBlowerRValue.Text = Format(valLng, "0.0") + " h"
            End If

            If (valLng * prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Convert) <> prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved Then
                TxtIBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                LblIBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtIBlowerR.ForeColor = Color.Black
                LblIBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerRealTime, valLng)

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("BtnIBlowerR_Click, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Sub

End Class
