' Handles the delete buttons on the times-and-counters form by zeroing four hour counters: filter
' age, standby, blower and therapy. Each counter goes through the same three steps: show "0.0 h"
' in its label, colour the label by comparing the new value with the saved parameter, then pass
' zero to SaveParaChanges on the shared device handle. The two public methods run the same
' sequence in the same order. They differ only in the tag written to the error message or log.
#Region "Imports"
Imports System.Text
Imports AbenchLinkInterface
Imports ObdeRa.Ventile
Imports ObdeRa.MonoLevelSamplePorts
Imports ObdeRa.Tourniquet
Imports ObdeRa.Classes
Imports ObdeRa.DialogBoxen
Imports ObdeRa.Pumpen
Imports log4net


#End Region

Partial Public Class MonoLevel
    Inherits Device

#Region "FrmTimesCounters"

    ''' <summary>
    ''' Declared without a return type and never returns a value, so callers receive Nothing. All
    ''' four counters are reset, not only the standby one.
    ''' </summary>
    Public Overridable Function SBDeleteClicked()
        Try

            ' The value is in the label's units. It is multiplied by each parameter's Convert
            ' factor before being compared with the saved value.
            Dim Time As Long = 0
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(Time, "0.0") & " h"
            ' Red marks a value that differs from the saved one. Because Time is 0, the product is
            ' 0 for any Convert factor, so a saved 0 gives black and a saved 5 gives red. The
            ' colour is set before SaveParaChanges runs, so it reflects the saved value as it was
            ' before this reset.
            If Time * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, Time)
            ' Setting Time again lets each counter block stand on its own if one block is changed
            ' or moved.
            Time = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format(Time, "0.0") & " h"
            ' Same colour rule as the filter counter, checked against the StandByTime parameter.
            If Time * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, Time)
            Time = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(Time, "0.0") & " h"
            ' Same colour rule, checked against the BlowerTime parameter.
            If Time * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, Time)
            Time = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(Time, "0.0") & " h"
            ' Therapy is handled last, so an exception in any earlier block leaves it unchanged.
            If Time * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, Time)

        Catch ex As Exception
            ' An exception stops the remaining counters: those above stay changed, those below
            ' keep their old values. Without Debugvar nothing is shown; the error is logged.
            If Debugvar Then ErrorMessage("BtnSBDelete_Click, " + ex.ToString, "FrmTimesCounters") Else log.Error("BtnSBDelete_Click, FrmTimesCounters", ex)
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type, so callers receive Nothing. Despite its name it resets all
    ''' four counters, not only the blower one, using the same steps and order as SBDeleteClicked.
    ''' </summary>
    Public Overridable Function BlowerDeleteClicked()
        Try

            Dim Time As Long = 0
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(Time, "0.0") & " h"
            If Time * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, Time)
            Time = 0
            prFrmTimesCounters.LblStandbyValue.Text = Format(Time, "0.0") & " h"
            If Time * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, Time)
            Time = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(Time, "0.0") & " h"
            If Time * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, Time)
            Time = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(Time, "0.0") & " h"
            If Time * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED) Else prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.Color.Black
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, Time)

        Catch ex As Exception
            ' Partial-failure behaviour matches SBDeleteClicked. The different tag lets log
            ' entries show which button failed.
            If Debugvar Then ErrorMessage("BtnBlowerRDelete_Click, " + ex.ToString, "FrmTimesCounters") Else log.Error("BtnBlowerRDelete_Click, FrmTimesCounters", ex)
        End Try
    End Function

#End Region

End Class
