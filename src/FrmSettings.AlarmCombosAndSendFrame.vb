' Combo-box handlers for alarm and safety settings turn each selected index into a parameter value
' (index times VStep plus Min). Each compares that value with the parameter's Saved value, turns
' the combo red when they differ and black otherwise, and passes the raw index to
' prDeviceHandle.SaveParaChanges. Form resize re-runs prDeviceHandle.DesignView. Showing the form,
' or a parameter change, refreshes the send-button frame. Every handler catches its exceptions and
' writes them to log, so a failing event leaves the form running.
Imports log4net
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Eventhandler der Steuerelemente"


#Region "SetButtonToRedFrame zur Änderungsanzeige"

    ''' <summary>
    ''' This handler is Public, so other code can call it with a different ComboBox as sender. A
    ''' sender that is not a ComboBox makes CType throw, and the Catch logs it.
    ''' </summary>
    Public Sub CboSafetyFrequency_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboSafetyFrequency.SelectedIndexChanged

        Try

            Dim combo As ComboBox = CType(sender, ComboBox)


            ' If another combo whose Tag equals the parameter's Name raises the event, its index
            ' is copied into CboSafetyFrequency. That copy raises this handler again with
            ' CboSafetyFrequency as sender. Both sides of And are always evaluated.
            If Not sender Is CboSafetyFrequency And prDeviceHandle.DevicePara(ParaNames.SafetyFrequency).Name = Convert.ToString(combo.Tag) Then
                CboSafetyFrequency.SelectedIndex = combo.SelectedIndex
            End If

            ' Example: index 3, VStep 5, Min 10 gives 3*5+10 = 25. If Saved is 25 the text goes
            ' black, otherwise red.
            If (CboSafetyFrequency.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SafetyFrequency).VStep + prDeviceHandle.DevicePara(ParaNames.SafetyFrequency).Min <> prDeviceHandle.DevicePara(ParaNames.SafetyFrequency).Saved) Then
                CboSafetyFrequency.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboSafetyFrequency.ForeColor = Color.Black
            End If
            ' The index is passed, not the computed value. SaveParaChanges is called even when the
            ' value equals Saved.
            prDeviceHandle.SaveParaChanges(ParaNames.SafetyFrequency, CboSafetyFrequency.SelectedIndex)

        Catch ex As Exception
            Const errmsg As String = "error in Eventhandler :  CboSafetyFrequency_SelectedIndexChanged"
            log.ErrorFormat(errmsg & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub CboAlarmAirOutlet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        CboAlarmAirOutlet.SelectedIndexChanged

        Try
            ' The same index-to-value test as the safety frequency handler, applied to the
            ' AlarmAirOutlet parameter.
            If CboAlarmAirOutlet.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AlarmAirOutlet).VStep + _
                prDeviceHandle.DevicePara(ParaNames.AlarmAirOutlet).Min <> prDeviceHandle.DevicePara(ParaNames.AlarmAirOutlet).Saved Then
                Me.CboAlarmAirOutlet.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                Me.CboAlarmAirOutlet.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.AlarmAirOutlet, CboAlarmAirOutlet.SelectedIndex)

        Catch ex As Exception
            Const errmsg As String = "error in Eventhandler :  CboAlarmAirOutlet_SelectedIndexChanged"
            log.ErrorFormat(errmsg & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub CboLMinVolume_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        CboLMinVolume.SelectedIndexChanged

        Try
            ' The low minute volume alarm combo maps to the AlarmLowMinuteVolume parameter.
            If CboLMinVolume.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AlarmLowMinuteVolume).VStep + _
                prDeviceHandle.DevicePara(ParaNames.AlarmLowMinuteVolume).Min <> prDeviceHandle.DevicePara(ParaNames.AlarmLowMinuteVolume).Saved Then
                Me.CboLMinVolume.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                Me.CboLMinVolume.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.AlarmLowMinuteVolume, CboLMinVolume.SelectedIndex)

        Catch ex As Exception
            Const errmsg As String = "error in Eventhandler :  CboLMinVolume_SelectedIndexChanged"
            log.ErrorFormat(errmsg & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub CboAlarmApnea_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        CboAlarmApnea.SelectedIndexChanged

        Try
            If CboAlarmApnea.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AlarmApnea).VStep + _
                prDeviceHandle.DevicePara(ParaNames.AlarmApnea).Min <> prDeviceHandle.DevicePara(ParaNames.AlarmApnea).Saved Then
                Me.CboAlarmApnea.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                Me.CboAlarmApnea.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.AlarmApnea, CboAlarmApnea.SelectedIndex)

        Catch ex As Exception
            Const errmsg As String = "error in Eventhandler :  CboAlarmApnea_SelectedIndexChanged"
            log.ErrorFormat(errmsg & ex.ToString, ex.StackTrace)
        End Try

    End Sub

#End Region


#End Region


    ''' <summary>
    ''' The layout is redrawn on every resize, as long as both the device handle and the form
    ''' reference exist.
    ''' </summary>
    Private Sub FrmSettings_SizeChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.SizeChanged

        ' Not short-circuiting: both checks run, and both references must be set before DesignView
        ' is called.
        If Not prDeviceHandle Is Nothing And Not prFrmSettings Is Nothing Then
            prDeviceHandle.DesignView(prFrmSettings)
        End If

    End Sub

    Private Sub FrmSettings_VisibleChanged(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then changeSendButtonFrame()
    End Sub

    Public Sub changeSendButtonFrame(ByVal curParameter As Device.Parameter)
        Try
            ' A red frame is shown only when the parameter is marked Changed (1) and its Form
            ' field is 0. Any other case falls back to the parameterless overload to recompute the
            ' frame.
            If curParameter.Changed = 1 And curParameter.Form = 0 Then
                SetButtonToRedFrame()
            Else
                changeSendButtonFrame()
            End If

        Catch ex As Exception
            Const errmsg As String = "Error in method :  changeSendButtonFrame(:Device.Parameter)"
            log.ErrorFormat(errmsg & ex.ToString, ex.StackTrace)
        End Try
    End Sub

End Class
