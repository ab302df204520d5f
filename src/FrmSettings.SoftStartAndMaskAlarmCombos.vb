' Handles changes to four parameter combo boxes on the settings form: soft start time, mask test
' time, mask alarm delay and mask alarm pressure difference. Each handler turns the selected index
' into a parameter value with index times VStep plus Min, and compares that value with the
' parameter's Saved value. The combo text turns to the COLOR_RED color when the two differ and
' back to black when they match. The handler then passes the raw index to SaveParaChanges and
' invalidates PicDrawCanvas so it is redrawn. Every handler exits while IsInitialized is false, so
' changes made while the form is being filled in are not recorded.
Imports System.Runtime.InteropServices

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Properties"

#End Region

#Region "Additional Parameters"
    Private Sub CboSTime_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboSTime.SelectedIndexChanged
        Try
            If Not IsInitialized Then Exit Sub

            'Calculate current value
            Dim BigType As Integer
            Dim currentValue, savedValue As Object
            ' Index to value: with VStep 5 and Min 10, index 3 gives 3 * 5 + 10 = 25. Index 0
            ' always gives Min.
            currentValue = CboSTime.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SoftStartTime).VStep + prDeviceHandle.DevicePara(ParaNames.SoftStartTime).Min
            savedValue = prDeviceHandle.DevicePara(ParaNames.SoftStartTime).Saved
            ' The color compares the selection with the Saved value rather than the previous
            ' selection, so going back to the saved choice clears the red marking.
            If currentValue <> savedValue Then
                CboSTime.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                CboSTime.ForeColor = Color.Black
            End If

            ' The index is stored, not currentValue, so SaveParaChanges has to apply the same step
            ' and minimum conversion itself.
            prDeviceHandle.SaveParaChanges(ParaNames.SoftStartTime, CboSTime.SelectedIndex)
            PicDrawCanvas.Invalidate()

            BigType = GetDeviceBigType() 'True=HPS
            ' A non-zero device type from GetDeviceBigType combined with index 0, the minimum soft
            ' start time, also records SoftStartState as 0.
            If BigType <> 0 AndAlso _
               CboSTime.SelectedIndex = 0 Then
                prDeviceHandle.SaveParaChanges(ParaNames.SoftStartState, 0L)
            End If

        Catch ex As Exception
            ' Errors are swallowed. They are reported only when Debugvar is True, and otherwise
            ' the change is silently dropped.
            If Debugvar = True Then ErrorMessage("CboSTime_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub CboMaskTest_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboMaskTest.SelectedIndexChanged
        Try
            If Not IsInitialized Then Exit Sub

            'Calculate current value
            Dim currentValue, savedValue As Object
            currentValue = CboMaskTest.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MaskTestTime).VStep + prDeviceHandle.DevicePara(ParaNames.MaskTestTime).Min
            savedValue = prDeviceHandle.DevicePara(ParaNames.MaskTestTime).Saved
            If currentValue <> savedValue Then
                CboMaskTest.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                CboMaskTest.ForeColor = Color.Black
            End If

            ' Unlike the soft start handler, this one has no linked state parameter and no device
            ' type check.
            prDeviceHandle.SaveParaChanges(ParaNames.MaskTestTime, CboMaskTest.SelectedIndex)
            PicDrawCanvas.Invalidate()
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("CboMaskTest_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub CboAlarmDelay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAlarmDelay.SelectedIndexChanged
        Try
            If Not IsInitialized Then Exit Sub

            ' While the mask alarm's current Value is 0, a changed delay is ignored. It is neither
            ' colored nor saved, so the combo can show a selection that SaveParaChanges never
            ' received.
            If prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then Exit Sub

            'Calculate current value
            Dim currentValue, savedValue As Object
            currentValue = CboAlarmDelay.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MaskAlarmTime).VStep + prDeviceHandle.DevicePara(ParaNames.MaskAlarmTime).Min
            savedValue = prDeviceHandle.DevicePara(ParaNames.MaskAlarmTime).Saved
            If currentValue <> savedValue Then
                CboAlarmDelay.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                CboAlarmDelay.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.MaskAlarmTime, CboAlarmDelay.SelectedIndex)
            PicDrawCanvas.Invalidate()

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("CboAlarmDelay_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub CboPressDiff_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboPressDiff.SelectedIndexChanged
        Try
            If Not IsInitialized Then Exit Sub

            ' Uses the same MaskAlarmState gate as the alarm delay handler, so the pressure
            ' difference is only recorded while the mask alarm state is non-zero.
            If prDeviceHandle.DevicePara(ParaNames.MaskAlarmState).Value = 0 Then Exit Sub

            'Calculate current value
            Dim currentValue, savedValue As Object
            ' Same index times VStep plus Min conversion, using the MaskAlarmPress step and
            ' minimum.
            currentValue = CboPressDiff.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MaskAlarmPress).VStep + prDeviceHandle.DevicePara(ParaNames.MaskAlarmPress).Min
            savedValue = prDeviceHandle.DevicePara(ParaNames.MaskAlarmPress).Saved
            If currentValue <> savedValue Then
                CboPressDiff.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                CboPressDiff.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.MaskAlarmPress, CboPressDiff.SelectedIndex)
            PicDrawCanvas.Invalidate()

        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("CboPressDiff_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub



#End Region


End Class
