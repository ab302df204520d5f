' Resets the device's usage counters to zero: filter age, standby, blower and therapy time, plus
' the service standby and service blower counters as a pair. Each method writes the zero into a
' control on prFrmTimesCounters: the editable text box when ServiceMode is 2, otherwise the
' read-only label. It then colors the controls red if zero differs from the parameter's Saved
' value, or black if it matches. Last, it passes the zero to prDeviceHandle.SaveParaChanges, so
' the color check runs before the change is recorded. Exceptions are caught and shown only when
' Debugvar is set; the last two methods also log them.
Partial Public Class PointCPAP
    Inherits MonoLevel

    Public Overrides Function FADeleteClicked()
        Try
            Dim f_long As Long = 0
            ' A ServiceMode of 2 shows the value as editable text. Any other mode shows it in the
            ' label formatted as "0.0 h".
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtFilterAge.Text = f_long
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format(f_long, "0.0") & " h"
            End If

            ' The zero is scaled by a fixed 60, not by the parameter's Convert factor, before it
            ' is compared with Saved. Because 0 * 60 is 0, the label turns red whenever Saved is
            ' nonzero. Only the label's color is set here, not the text box's.
            If f_long * 60 <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If
            ' The raw unscaled zero is what gets passed on as the pending change.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, f_long)
        Catch Exp As Exception
            If Debugvar Then ErrorMessage("FADeleteClicked, " & Exp.ToString, "AutoCPAP")
        End Try
    End Function

    Public Overrides Function SBDeleteClicked()
        Try
            Dim f_long As Long = 0
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtStandby.Text = f_long
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format(f_long, "0.0") & " h"
            End If

            ' Zero times any Convert factor is still 0, so the controls turn red exactly when
            ' Saved is nonzero. For example, Saved 1200 gives red and Saved 0 gives black. Both
            ' the text box and the label are recolored, whichever one is showing.
            If f_long * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, f_long)
        Catch Exp As Exception
            If Debugvar Then ErrorMessage("BtnSBDelete_Click, " & Exp.ToString, "FrmTimesCounters")
        End Try
    End Function

    Public Overrides Function BlowerDeleteClicked()
        Try
            Dim f_long As Long = 0
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtBlowerR.Text = f_long
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(f_long, "0.0") & " h"
            End If
            ' Same rule as the standby counter: red means the stored blower time is not already
            ' zero.
            If f_long * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, f_long)
        Catch Exp As Exception
            If Debugvar Then ErrorMessage("BtnBlowerRDelete_Click, " & Exp.ToString, "FrmTimesCounters")
        End Try
    End Function

    Public Overrides Function TherapyDeleteClicked()
        Try
            Dim f_long As Long = 0
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtTherapy.Text = f_long
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(f_long, "0.0") & " h"
            End If

            ' Red when the stored therapy time is nonzero, black when it is already zero.
            If f_long * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, f_long)
        Catch Exp As Exception
            If Debugvar Then ErrorMessage("BtnTherapyDelete_Click, " & Exp.ToString, "FrmTimesCounters")
            ' Unlike the filter, standby and blower resets, this failure is also logged whether or
            ' not Debugvar is set.
            log.Error("error in Method TherapyDeleteClicked", Exp)
        End Try
    End Function

    Public Overrides Function DeleteRSCounters()
        Try
            Dim f_long As Long = 0
            ' Only modes 2 and 1 update any text, and other modes leave the displayed values
            ' unchanged. Mode 1 writes a plain "0 h" without the "0.0" formatting used elsewhere.
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtSStandby.Text = f_long
                prFrmTimesCounters.TxtSBlowerR.Text = f_long
            ElseIf ServiceMode = 1 Then
                prFrmTimesCounters.LblSStandbyValue.Text = f_long & " h"
                prFrmTimesCounters.LblSBlowerRValue.Text = f_long & " h"
            End If

            ' Each service counter is compared with its own Saved value, so one can show red while
            ' the other shows black.
            If f_long * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Color.Black
            End If

            If f_long * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Color.Black
            End If
            ' Both service counters are saved only after both color checks. An exception in either
            ' check skips both saves.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, f_long)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, f_long)
        Catch Exp As Exception
            If Debugvar Then ErrorMessage("BtnSCDelete_Click, " & Exp.ToString, "FrmTimesCounters")
            log.Error("error in Method DeleteRSCounters", Exp)
        End Try
    End Function
End Class
