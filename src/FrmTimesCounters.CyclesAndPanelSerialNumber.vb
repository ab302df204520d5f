' Edits the standby cycle, blower cycle and panel serial number parameters of the current device,
' and sends the serial number to it. Each edit is compared with the parameter's Saved value. The
' control turns red when they differ and black when they match, and the change is recorded through
' prDeviceHandle.SaveParaChanges. The blower box filters keystrokes and checks its range on losing
' focus. The send button engages the port, shows a progress view and disables the main form; its
' Finally block undoes all three. The range tooltip is created on first use and disposed when the
' form closes.
Option Strict Off
Option Explicit On

Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.gui

Partial Public Class FrmTimesCounters
	Inherits System.Windows.Forms.Form

#Region "See also Classes"

#End Region

#Region "Member Variables"

	''' <summary>
	''' Created on the first LostFocus of TxtBlowerD and disposed and cleared in the FormClosed
	''' handler, so it is never created more than once per form instance.
	''' </summary>
	Private m_BlowerTip As System.Windows.Forms.ToolTip

#End Region

#Region "Form Events"

#Region "ComboBox"

	Private Sub CboStandByD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboStandByD.SelectedIndexChanged
		Try
			' ****************************************************************************************
			' Prevent splib 'Changed by User' Marking during AutoSearchDevices
			' ****************************************************************************************
			If ServiceMode = 0 Then Exit Sub
			With CboStandByD
                ' The list index maps to a value as Min + index * VStep; for example, with Min 10,
                ' VStep 5 and index 3 the value is 25. Under Option Strict Off the comparison with
                ' Saved is late-bound.
                Dim t_Val As Object = .SelectedIndex * prDeviceHandle.DevicePara(ParaNames.StandByCycle).VStep + prDeviceHandle.DevicePara(ParaNames.StandByCycle).Min
				If t_Val <> prDeviceHandle.DevicePara(ParaNames.StandByCycle).Saved Then
					CboStandByD.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
				Else
					CboStandByD.ForeColor = System.Drawing.Color.Black
				End If
				' SaveParaChanges receives the selected index here, not t_Val.
				prDeviceHandle.SaveParaChanges(ParaNames.StandByCycle, .SelectedIndex)
			End With
		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboStandByD_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try
	End Sub

	Private Sub TxtBlowerD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBlowerD.TextChanged
		Try
			' ****************************************************************************************
			' Prevent splib 'Changed by User' Marking during AutoSearchDevices
			' ****************************************************************************************
			If ServiceMode = 0 Then Exit Sub
			' An empty box is skipped, so clearing the text neither recolors nor saves.
			' Non-numeric text makes CLng throw, and the Catch only reports it when Debugvar is
			' set.
			If TxtBlowerD.Text <> "" Then
				Dim temp_Val As String = TxtBlowerD.Text
				If temp_Val <> prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Saved Then
					TxtBlowerD.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
				Else
					TxtBlowerD.ForeColor = System.Drawing.Color.Black
				End If
				prDeviceHandle.SaveParaChanges(ParaNames.BlowerCycle, CLng(TxtBlowerD.Text))
			End If
		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboBlowerD_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try
	End Sub

#End Region

	Private Sub TxtBlowerD_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBlowerD.LostFocus
		If m_BlowerTip Is Nothing Then m_BlowerTip = New ToolTip
		Dim myTip As System.Windows.Forms.ToolTip = m_BlowerTip
		Dim NewValue As Double
		Try
			myTip.ShowAlways = False
			If TxtBlowerD.Text = "" Then Exit Sub

			' Non-numeric text throws here and leaves the tooltip and text unchanged.
			NewValue = CDbl(TxtBlowerD.Text)

			' Clears any earlier range hint before the value is checked again.
			myTip.SetToolTip(TxtBlowerD, "")
			If Not prDeviceHandle.isValueInRange(TxtBlowerD.Text, ParaNames.BlowerCycle) Then
				' The hint shows the range in display units by dividing Min and Max by Convert;
				' for example, Min 0, Max 36000 and Convert 3600 give "0-10 h".
				myTip.SetToolTip(TxtBlowerD, prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Min / prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Convert & "-" & prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Max / prDeviceHandle.devicePara(ParaNames.BlowerCycle).Convert & " h")
				' Restoring the saved text raises TextChanged again, which turns the box black and
				' records the saved value.
				TxtBlowerD.Text = prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Saved
			Else
				myTip.RemoveAll()
			End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("TxtHeight_LostFocus, " & ex.ToString, "FrmPatient")
        End Try
	End Sub

	Private Sub FrmTimesCounters_BlowerTipFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		If m_BlowerTip IsNot Nothing Then
			m_BlowerTip.Dispose()
			m_BlowerTip = Nothing
		End If
	End Sub

	Private Sub TxtBlowerD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtBlowerD.KeyPress
		Try
			' Keystroke filtering is delegated to allowNumbers, which is given the BlowerCycle
			' parameter.
			gui.ViewUtils.allowNumbers(e, TxtBlowerD, ParaNames.BlowerCycle)
		Catch ex As Exception
			If Debugvar Then ErrorMessage("TxtBlowerD_KeyPress, " & ex.ToString, "FrmTimesCounter")
		End Try
	End Sub

	Private Sub TxtSNPnl_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSNPnl.TextChanged
		Dim i As Long
		Dim s As String
		Dim s_init As String

		Try
			' Builds s_init as the first 16 characters of the saved serial number, padded with
			' spaces. A saved value "AB12" gives "AB12" followed by 12 spaces; a 20-character
			' value is cut to 16.
			For i = 0 To 15
				If Len(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved) > i Then
					s_init = Strings.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved, i + 1)
				Else
					s_init &= " "
				End If
			Next i

			s = TxtSNPnl.Text
			' Pads the typed text to at least 16 characters; longer text is kept whole.
			For i = 0 To 15
				If Len(s) <= i Then s &= " "
			Next i

			' Trimming both sides means trailing padding alone never counts as a change.
			If Not (Trim(s) = Trim(s_init)) Then
				TxtSNPnl.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
				m_SerialnumberWasChanged = True
			Else
				TxtSNPnl.ForeColor = Color.Black
				m_SerialnumberWasChanged = False
			End If

			' The padded text is followed by the last 16 characters of the current Value, so that
			' trailing block is carried along unchanged.
			prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, s & Strings.Right(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16))
		Catch ex As Exception
			If Debugvar Then ErrorMessage("TxtSNPnl_TextChanged, " & ex.ToString, "FrmTimesCounters")
		End Try
	End Sub

	Private Sub TxtSNPnl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSNPnl.KeyPress
		Try
			' Only printable ASCII (32 to 126) and backspace (8) reach the box; any other key
			' beeps and is discarded.
			If (e.KeyChar < Chr(32) Or e.KeyChar > Chr(126)) And e.KeyChar <> Chr(8) Then
				Beep()
				e.Handled = True
			End If
		Catch ex As Exception
			If Debugvar Then ErrorMessage("TxtSNPnl_KeyPress, " & ex.ToString, "FrmTimesCounters")
		End Try
	End Sub

	Private Sub BtnSNPnl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSNPnl.Click
		Dim i As Long
		Dim fMain As FrmMain = CType(MdiParent, FrmMain)
		Dim portEngaged As Boolean = False

		Try
            If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then Exit Sub
			' Sending is refused while realtime requests run on the port.
			If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
				MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
				Exit Sub
			End If

			' When offline, the user may start an automatic device search, but the send is
			' abandoned either way.
			If Not Online Then
				If MsgBox(PRFrmMain.IniLng(7) & vbNewLine & PRFrmMain.IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
					PRFrmMain.MnuASearch_Click(sender, e)
				End If
				Exit Sub
			End If

			Dim tmp As String = TxtSNPnl.Text
			For i = 0 To 15
				If Len(tmp) <= i Then tmp &= " "
			Next i
			' ****************************************************************************************
			' Notice: prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value contains some
			' reserved 16 digits in the protocol that must not be changed, because these 16 digits
			' are required within the data processing.
			' Therefore the serial number has to be left alligned to the first 16 digits in the field.
			' ****************************************************************************************
			' ****************************************************************************************
			' It will be asumed that the serial number of the ci220 version holds max 8 digits 
			' This is unclear, but was done in the earlier form versions.
			' ****************************************************************************************
            Dim reservedSerialNumberData As String = ""
            ' For non-CI devices the last 16 characters of Value are appended. For CI devices
            ' nothing is appended and, because tmp is already padded to at least 16, it is always
            ' cut to exactly 8 characters.
            If Not devicelog.DeviceModel.getInstance().CurrentDevice.IsCIProtocoll Then
				reservedSerialNumberData = Strings.Right(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16)
			Else
				If tmp.Length > 8 Then
					tmp = tmp.Remove(8, tmp.Length - 8)
				End If
			End If
			prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, tmp + reservedSerialNumberData)

			' portEngaged is set right after engaging so the Finally block disengages if anything
			' below throws. It is cleared after the normal disengage so the port is not released
			' twice.
			DeviceModel.getInstance().PortCommunication.engageCurPort()
			portEngaged = True
			Dim titleInfo As String = ResourceTools.getResourceString(fMain.IniLng, 36, "Data Export")
			Dim messageInfo As String = ResourceTools.getResourceString(fMain.IniLng, 37, "Sending Parameters")
			Dim cancelButtonText As String = ResourceTools.getResourceString(fMain.BtnLng, 3, "Cancel")
			fMain.TryToInitProgressView(titleInfo, messageInfo, 12, cancelButtonText, True)
			fMain.TryToShowProgressView()
			' The main form stays disabled for the whole transfer and is re-enabled only in
			' Finally.
			fMain.Enabled = False
			prDeviceHandle.SendSerialNumber()
			' After the send, the box turns black because the device now holds the entered value.
			TxtSNPnl.ForeColor = Color.Black
			fMain.catchParameterChangedStatus()
			DeviceModel.getInstance().PortCommunication.disengageCurPort()
			portEngaged = False
			If m_SerialnumberWasChanged Then
				' The validity warning is shown only when the text was edited and ServiceMode is
				' not 0. Language 4 selects the German text.
				If Not RCIParameterDefinition.isSerialNumberValid(TxtSNPnl.Text) And Not ServiceMode = 0 Then
					If PRFrmMain.CurrentLanguage = 4 Then 'German
						MsgBox("Hinweis!" & Chr(&HD) & Chr(&HA) & "Fehlerhafte Seriennummer!", MsgBoxStyle.OkOnly, ProgName)
					Else
						MsgBox("Note!" & Chr(&HD) & Chr(&HA) & "Incorrect serial number!", MsgBoxStyle.OkOnly, ProgName)
					End If
				End If
				' Clearing the flag stops the same edit from warning again on the next send.
				m_SerialnumberWasChanged = False
			End If
		Catch ex As Exception
			' Unlike the other handlers here, this one logs every error, not only when Debugvar is
			' set.
			log.Error("error in Method BtnSNPnl_Click", ex)
		Finally
			If portEngaged Then DeviceModel.getInstance().PortCommunication.disengageCurPort()
			' The progress view is closed and the main form re-enabled on every path, including
			' the early exits above.
			fMain.TryToCloseProgressView()
			fMain.Enabled = True
		End Try
	End Sub

#End Region
End Class
