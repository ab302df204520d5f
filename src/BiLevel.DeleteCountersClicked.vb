Option Strict Off
Option Explicit On
Partial Public Class BiLevel
    Inherits Device

    ''' <summary>
    ''' Resets the filter, standby, blower and therapy counters to zero, in that order, showing and
    ''' storing each one before moving to the next.
    ''' </summary>
    Public Overridable Function FADeleteClicked()
        Dim d As Long
        Try
            'The Filter or Bacterial Filter has just been cleared.
            'So, this changes some parameters changed, the Standby Time, and the Alarm Filter counter.


            'So set the Filter.
            'The First Entry Filter Counters and Labels
            d = 0
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(d, "0.0") & " h"
            ' The zero is scaled by Convert before it is compared with Saved, so the label turns
            ' red whenever the device holds a nonzero value. For example, Saved 1250 gives red and
            ' Saved 0 gives black.
            If d * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If
            ' Gets the unscaled d, while the comparison above used d times Convert. The colour is
            ' set from Saved as it was before this call.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, d)



            'So set the Stand By.
            'The First Entry Stand By Counters and Labels
            d = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, d)


            'So set the Blower.
            'The First Entry Blower Counters and Labels
            d = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, d)

            'So set the Therapy.
            'The First Entry Therapy Counters and Labels
            d = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, d)
        Catch ex As Exception
            ' Any exception stops the remaining counters, so those above it are already zeroed and
            ' stored and those below are untouched. The error is shown only when Debugvar is True.
            If Debugvar = True Then ErrorMessage("FADeleteClicked, " & ex.ToString, "AutoCPAP")
        End Try
    End Function
    ''' <summary>
    ''' Resets the same four counters with the same steps and order as FADeleteClicked. Only the
    ''' error text differs.
    ''' </summary>
    Public Overridable Function SBDeleteClicked()
        Dim d As Long
        Try
            'The Filter or Bacterial Filter has just been cleared.
            'So, this changes some parameters changed, the Standby Time, and the Alarm Filter counter.


            'So set the Filter.
            'The First Entry Filter Counters and Labels
            d = 0
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, d)



            'So set the Stand By.
            'The First Entry Stand By Counters and Labels
            d = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, d)
            'So set the Blower.
            'The First Entry Blower Counters and Labels
            d = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, d)

            'So set the Therapy.
            'The First Entry Therapy Counters and Labels
            d = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(d, "0.0") & " h"
            If d * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, d)
        Catch ex As Exception
            ' Any exception is swallowed here as well. A failure partway leaves the counters
            ' before it stored at zero and the rest unchanged, and the error is shown only when
            ' Debugvar is True.
            If Debugvar = True Then ErrorMessage("BtnSBDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Function
End Class
