' Lets the user change device parameters for the alarm, menu lock and resistance oscillation, and
' lays out the menu and serial number panels relative to the form size. Each change handler
' records a new value with prDeviceHandle.saveParaChanges. It colours its control red when that
' value differs from the parameter's Saved value and black when it matches. Handlers that can fire
' while the form is being filled return early until IsInitialized is set. Resizing hands the whole
' redraw to prDeviceHandle.DesignView, and showing the form enables or disables serial number and
' controller inputs by device group.
Imports log4net

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

    'Deviceinfos initialisieren und auf Settingsfeld ausgeben
    'Logger instance for this class


#Region "private Sub for alarm start/-stoping"
    ''' <summary>
    ''' Toggles AlarmClockState: 0 becomes 1, and any other value, not just 1, becomes 0. The Select
    ''' therefore always finds a matching case. State 1 shows the on texts with panel colours and
    ''' enabled alarm inputs, and state 0 greys them out and disables the inputs.
    ''' </summary>
    Private Sub BtnSlumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSlumber.Click
        Try
            Dim newState As Long
            newState = prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Value

            If (newState = 0) Then
                newState = 1
            Else
                newState = 0
            End If

            ' The new value is recorded before it is compared with Saved, so the red colour marks
            ' a value that is waiting to be sent and does not yet match what was read from the
            ' device.
            prDeviceHandle.SaveParaChanges(ParaNames.AlarmClockState, newState) ' Als Send-Parameter merken
            'Anzeige Slumbersaved mit slumber
            If newState <> prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Saved Then
                LblSlumberOnOff.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                LblSlumberOnOff.ForeColor = Color.Black
            End If
            Select Case newState
                Case 1
                    LblSlumberOnOff.Text = PRFrmMain.DeviceLng(18)
                    BtnSlumber.Text = PRFrmMain.DeviceLng(19)
                    PnlAlarmPara.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    LblAlarmTime.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    LblSlumber.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                    DTPAlarm.Enabled = True
                    CboSlumber.Enabled = True
                Case 0
                    LblSlumberOnOff.Text = PRFrmMain.DeviceLng(19)
                    BtnSlumber.Text = PRFrmMain.DeviceLng(18)
                    PnlAlarmPara.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblAlarmTime.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSlumber.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    DTPAlarm.Enabled = False
                    CboSlumber.Enabled = False
            End Select
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("BtnSlumber_Click, " & ex.ToString, "FrmSettins.vb")
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' ChkMenuActive and ChkInternMenuActive write the same parameter, MenuTypeChangeBlocked, so
    ''' the last box changed decides the value that gets sent.
    ''' </summary>
    Private Sub ChkMenuActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkMenuActive.CheckedChanged
        Try
            ' layoutMenuActive assigns Checked from the device value, which raises this event.
            ' While IsInitialized is False the guard keeps that programmatic change from being
            ' recorded as a user edit.
            If Not IsInitialized Then Exit Sub
            'Anzeige für Unterschied zwischen gesendetetn und gelesenem wert an/aus
            If ChkMenuActive.Checked = prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Saved Then
                ChkMenuActive.ForeColor = Color.Black
            Else
                ChkMenuActive.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            End If
            prDeviceHandle.saveParaChanges(ParaNames.MenuTypeChangeBlocked, ChkMenuActive.Checked) ' Als Send-Parameter merken
            'werte nach alles zurück schreiben
            If prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Value Then
                prDeviceHandle.saveParaChanges(ParaNames.MenuType, 1)
            End If
            ' Clears the settings form's initialized flag after every accepted change.
            prFrmSettings.IsInitialized = False
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("ChkMenuActive_CheckedChanged, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Sub

    Private Sub ChkInternMenuActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkInternMenuActive.CheckedChanged
        Try
            If Not IsInitialized Then Exit Sub
            'Anzeige für Unterschied zwischen gesendetetn und gelesenem wert an/aus
            If ChkInternMenuActive.Checked = prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Saved Then
                ChkInternMenuActive.ForeColor = Color.Black
            Else
                ChkInternMenuActive.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            End If
            prDeviceHandle.saveParaChanges(ParaNames.MenuTypeChangeBlocked, ChkInternMenuActive.Checked) ' Als Send-Parameter merken
            'werte nach alles zurück schreiben
            If prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Value Then
                prDeviceHandle.saveParaChanges(ParaNames.MenuType, 1)
            End If
            prFrmSettings.IsInitialized = False
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("ChkInternMenuActive_CheckedChanged, " & ex.ToString, "FrmTimesCounters")
            log.ErrorFormat("Error in eventhandler  ChkInternMenuActive_CheckedChanged " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub ChkResistanceOscillation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkResistanceOscillation.CheckedChanged
        Try
            If Not IsInitialized Then Exit Sub
            ' The checkbox is inverted relative to the parameter. Checked gives newVal False,
            ' which is stored as 0, and unchecked gives 1.
            Dim newVal As Boolean = Not ChkResistanceOscillation.Checked
            'Anzeige für Unterschied zwischen gesendetetn und gelesenem wert an/aus
            If Convert.ToByte(newVal) = prDeviceHandle.DevicePara(ParaNames.ResistanceOscillation).Saved Then
                ChkResistanceOscillation.ForeColor = Color.Black
            Else
                ChkResistanceOscillation.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            End If
            prDeviceHandle.saveParaChanges(ParaNames.ResistanceOscillation, Convert.ToInt32(newVal)) ' Als Send-Parameter merken
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("ChkResistanceOscillation_CheckedChanged, " & ex.ToString, "FrmTimesCounters")
            log.ErrorFormat("Error in eventhandler  ChkResistanceOscillation_CheckedChanged " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes come from fractions of the form dimensions. For maxX = 1000 and maxY = 800, the panel
    ''' is 450 wide, 80 high and 40 from the left. Fractional results are rounded when they are
    ''' assigned to the integer size properties.
    ''' </summary>
    Sub layoutMenuActive(ByVal maxX As Integer, ByVal maxY As Integer, ByVal top_side As Integer, ByVal row_width As Integer, ByVal row_height As Integer)

        With Me.PnlMenu
            .Visible = True
            .BorderStyle = BorderStyle.Fixed3D
            .Width = maxX * 0.45
            .Height = maxY * 0.1
            .Top = top_side
            .Left = maxX * 0.04
            .Parent = Me
        End With

        'Überschrift Pnl
        With Me.LblMenuActive
            .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
            .BackColor = PRFrmMain.BackColor
            .AutoSize = True
            .Text = PRFrmMain.ServiceLng(51)
            .Left = 0.0282 * maxX
            .Top = 0.0005 * maxY
        End With

        With Me.PnlMenuActive
            .Left = 0.02 * PnlMenu.Width
            .Top = 0.04 * maxY
            .Width = row_width
            .Height = row_height
            .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            .Visible = True
        End With

        With Me.ChkMenuActive
            .Text = PRFrmMain.ServiceLng(52)
            .Width = row_width * 0.35
            .Left = 0.02 * row_width
            ' Centres the box vertically in its row. A row 30 high holding a control 20 high gives
            ' Top = 5.
            .Top = (row_height - .Height) / 2
            .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            ' This line raises ChkMenuActive_CheckedChanged when the value differs from the
            ' current state, and that handler does nothing until IsInitialized is set.
            .Checked = prDeviceHandle.DevicePara(ParaNames.MenuTypeChangeBlocked).Value
        End With

    End Sub

    ''' <summary>
    ''' Builds the serial number panel only when the check on the first 16 characters fails. When
    ''' the check passes, the panel is simply hidden.
    ''' </summary>
    Sub layoutSerialPanel(ByVal maxX As Integer, ByVal maxY As Integer, ByVal top_side As Integer, ByVal row_width As Integer, ByVal row_height As Integer)
        Dim valid As Boolean = False
        Dim TempString As String = Trim(Strings.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16)) 'String aus 16 Zeichen langem Byte Array aus Viewer Text erzeugen
        ' valid is set to the opposite of the check result. A serial number that passes the check
        ' gives valid = False, which hides the panel.
        If ObdeRa.devicedef.RCIParameterDefinition.isSerialNumberValid(TempString) Then 'Wenn Seriennummer geht
            valid = False
        Else 'Wenn Seriennummer nicht geht
            valid = True
        End If

        If valid Then
            'Panel Seriennummer
            With Me.PnlSNSerivce
                .BorderStyle = BorderStyle.Fixed3D
                .Width = maxX * 0.45
                .Height = maxY * 0.1
                .Top = top_side
                .Left = maxX * 0.52
                .Parent = Me
            End With

            'Überschrift Pnl
            With Me.LblSNService
                .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                .BackColor = PRFrmMain.BackColor
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(29)
                .Left = 0.0282 * maxX
                .Top = 0.0005 * maxY
            End With

            'Zeile im Panel Seriennummer
            With Me.PnlServicePnl
                .Left = 0.02 * PnlSNSerivce.Width
                .Top = 0.04 * maxY
                .Width = row_width
                .Height = row_height
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                .Visible = True
            End With

            With Me.LblSNPnl
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(29)
                .Left = 0.02 * row_width
                .Top = (row_height - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End With

            With Me.TxtSNPnl
                .Width = row_width * 0.2
                ' Places the text box just after the label. For row_width = 400 and a label 60
                ' wide, Left = 8 + 66 = 74.
                .Left = 0.02 * row_width + 1.1 * LblSNPnl.Width
                .Top = (row_height - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                ' Shows the same trimmed 16-character value that was checked above.
                .Text = Trim(Strings.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16))
            End With

            With Me.BtnSNPnl
                .Text = PRFrmMain.BtnLng(0)
                .Height = row_height * 0.8
                .Width = row_width * 0.3
                ' The button starts at 65% of the row and is 30% of the row wide, so it ends at
                ' 95% of the row width.
                .Left = 0.65 * row_width
                .Top = (row_height - .Height) / 2
                .BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            End With

            Me.PnlSNSerivce.Visible = True
        Else
            Me.PnlSNSerivce.Visible = False
        End If
    End Sub

    Private Sub FrmTimesCounters_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        'bei jedr Änderung der Größe wird die View neu gezeichnet
        If prDeviceHandle IsNot Nothing And prFrmTimesCounters IsNot Nothing Then prDeviceHandle.DesignView(prFrmTimesCounters)
    End Sub

    Private Sub FrmTimesCounters_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The checks are nested so that OnlineState and DataSource are read only when a current
        ' device exists. The inputs are changed only for an online device.
        If (devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing) Then
            If (devicelog.DeviceModel.getInstance.CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE) Then
                ' CPAP devices enable the DTA panel and the serial number and controller fields,
                ' while PDB and SD_Device disable them. Any other group leaves them as they are.
                Select Case devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID
                    Case devicedef.DeviceGroupId.CPAP
                        Me.PnlDTA.Enabled = True
                        Me.TxtSN.Enabled = True
                        Me.TxtController.Enabled = True
                    Case devicedef.DeviceGroupId.PDB, _
                         devicedef.DeviceGroupId.SD_Device
                        Me.PnlDTA.Enabled = False
                        Me.TxtSN.Enabled = False
                        Me.TxtController.Enabled = False
                End Select
            End If
        End If
    End Sub

    Private Sub FrmSettings_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the form is hidden, so changeSendButtonFrame is called
        ' only when the form becomes visible.
        If Me.Visible Then changeSendButtonFrame()
    End Sub

End Class
