' Resets the device's time counters to zero from the times-and-counters form. TherapyDeleteClicked
' zeroes filter, standby, blower and therapy hours; DeleteRSCounters zeroes the standby and blower
' real-time counters. For each counter, the code shows zero on a label and colours the label red
' or black. It then records the zero through SaveParaChanges. Both methods catch any exception and
' pass it to ErrorMessage instead of rethrowing it.
Imports System.Math
Imports System.IO.Ports
Imports log4net
Imports System.Text

Partial Public Class MonoLevel
    Inherits ObdeRa.Device


#Region "Methoden"

#Region "Filter hours delete, StandByT delete, BlowerRun hours delete, TherapyT delete"

    ''' <summary>
    ''' 	0x15: Filter Time: "0" --> FilterTime in mono, in Yasmin 0x82.
    ''' </summary>
    Public Overridable Function TherapyDeleteClicked()
        Dim DeleteValue As Long

        Try
            DeleteValue = 0
            prFrmTimesCounters.LblFilterAgeValue.Text = Format(DeleteValue, "0.0") & " h"
            ' DeleteValue is 0, so the product is 0 whatever Convert holds, and the label turns
            ' red exactly when the stored FilterTime is nonzero. For example, Saved 1234 gives red
            ' and Saved 0 gives black.
            If DeleteValue * prDeviceHandle.DevicePara(ParaNames.FilterTime).Convert <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
            End If
            ' The colour check runs before this save, so it compares against the Saved value read
            ' before the reset.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, DeleteValue)

            '0x80: Standby Time: "0", Standby --> 0x59 in mono, in Yasmin 0x81.
            DeleteValue = 0
            ' The "0.0" format makes each of these four labels read "0.0 h".
            prFrmTimesCounters.LblStandbyValue.Text = Format(DeleteValue, "0.0") & " h"
            If DeleteValue * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, DeleteValue)

            '0x81: Blower Time: "0", Blowerun --> 0x5c in mono, in Yasmin 0x8a.
            DeleteValue = 0
            prFrmTimesCounters.LblBlowerRValue.Text = Format(DeleteValue, "0.0") & " h"
            ' Same rule as the filter counter: red marks a blower time whose Saved value is not
            ' already zero.
            If DeleteValue * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, DeleteValue)

            '0x90: Therapy Time: "0", TherapyTime	--> TherapyAbstand in mono, in Yasmin 0x93.
            DeleteValue = 0
            prFrmTimesCounters.LblTherapyValue.Text = Format(DeleteValue, "0.0") & " h" 'anzeigen
            If DeleteValue * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.Color.Black
            End If
            ' Therapy is the last of the four counters, so it is saved only if no earlier step
            ' threw.
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, DeleteValue)


        Catch ex As Exception
            ' Any exception skips the remaining counters, leaving those already handled changed,
            ' and is always reported.
            ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Function

    Public Overridable Function DeleteRSCounters()
        Dim DeleteValue As Long
        Try
            DeleteValue = 0
            ' Only the label text depends on ServiceMode; when it is not 2, the old text stays,
            ' but the colours below are still recalculated and both zeros are still saved.
            If ServiceMode = 2 Then 'load only activ in service mode, otherwise we overload the conection
                ' CStr gives "0 h" here, without the decimal place that TherapyDeleteClicked
                ' shows.
                prFrmTimesCounters.LblIStandbyValue.Text = CStr(DeleteValue) & " h"
                prFrmTimesCounters.LblIBlowerRValue.Text = CStr(DeleteValue) & " h"
            End If
            If (DeleteValue * prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Convert) <> prDeviceHandle.DevicePara(ParaNames.StandByRealTime).Saved Then
                prFrmTimesCounters.LblIStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblIStandbyValue.ForeColor = System.Drawing.Color.Black
            End If

            If (DeleteValue * prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Convert) <> prDeviceHandle.DevicePara(ParaNames.BlowerRealTime).Saved Then
                prFrmTimesCounters.LblIBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblIBlowerRValue.ForeColor = System.Drawing.Color.Black
            End If
            ' Standby is saved before blower, so an exception in the first save leaves
            ' BlowerRealTime unchanged.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByRealTime, DeleteValue)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerRealTime, DeleteValue)
        Catch ex As Exception
            ErrorMessage("BtnSCDelete_Click, " & ex.ToString, "MonoLevel")
        End Try
    End Function

#End Region


#End Region

End Class
