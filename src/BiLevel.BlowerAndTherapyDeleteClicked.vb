' Both functions reset the four time counters (filter age, standby, blower and therapy) to zero in
' the same way. For each counter they write the zero to its label on prFrmTimesCounters, mark the
' label red or black depending on the stored value, and then hand the zero to
' prDeviceHandle.SaveParaChanges. The colour test reads DevicePara(...).Saved before
' SaveParaChanges runs for that counter, so a maintainer reordering the steps would change what
' the test compares against. The two functions do identical work and differ only in the text of
' their error message.
Imports System.Text
Imports Tools
Imports FormatLibrary

Partial Public Class BiLevel
    Inherits Device

    ''' <summary>
    ''' All four counters are handled in one Try block. If any step throws, the remaining counters
    ''' are skipped, while the labels and saves done before the failure stay as they are.
    ''' </summary>
    Public Overridable Function BlowerDeleteClicked()
        Try
            Dim TimeHrs As Int64 = 0
            ' With TimeHrs at 0, Format gives "0.0", so the label reads "0.0 h". Format follows
            ' the current culture, so a culture using a comma as decimal separator shows "0,0 h".
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
            End If
            ' This call receives the unscaled hours value; only the colour comparison above
            ' multiplies by Convert.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, TimeHrs)

            ' TimeHrs is set to 0 again before each counter, so every block starts from the same
            ' value even if an earlier block is edited.
            TimeHrs = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, TimeHrs)

            TimeHrs = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, TimeHrs)

            TimeHrs = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, TimeHrs)
        Catch ex As Exception
            ' Exceptions are caught and only reported when Debugvar is set; otherwise the failure
            ' is silent and the caller sees no error.
            If Debugvar Then ErrorMessage("BtnBlowerRDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Function

    ''' <summary>
    ''' Despite its name, this clears the same four counters as BlowerDeleteClicked, including the
    ''' filter, standby and blower times, not only the therapy time.
    ''' </summary>
    Public Overridable Function TherapyDeleteClicked()
        Try
            Dim TimeHrs As Int64 = 0
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, TimeHrs)

            TimeHrs = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, TimeHrs)

            TimeHrs = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, TimeHrs)

            TimeHrs = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(TimeHrs, "0.0") & " h"
            'Zeit speichern
            If ((TimeHrs * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert) <> (prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved)) Then 'Wert wurde seit dem letzten Speichern geändert
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.Color.Black
            End If
            ' The therapy counter is the last one processed, so it is the only reset that is
            ' skipped by a failure in any of the three earlier blocks.
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, TimeHrs)
        Catch ex As Exception
            ' The message text names the therapy button, which is the only thing that tells this
            ' error apart from the one in BlowerDeleteClicked.
            If Debugvar Then ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Function
End Class
