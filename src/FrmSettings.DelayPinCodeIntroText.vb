' Handles the settings form's edits of the delay or menu-scroll choice, the PIN code and the
' two-line intro text. Each edit colours its control red when the new value differs from the
' device parameter's Saved value, black otherwise, and then hands the value to
' prDeviceHandle.SaveParaChanges. GetDeviceBigType picks which parameter and encoding the delay
' combo and PIN box use. The intro combo fills both text boxes, whose TextChanged handlers build
' and store the combined text. IntroReadOnly, set by the combo, makes the key handlers refuse
' typing.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Tools
Imports Tools.Util

Partial Public Class FrmSettings
	Inherits System.Windows.Forms.Form
	
	
	' ======================================================================================================
	' File........: FrmSettings.vb
	' Description.: Einstellungen
	'
	' !!!Attention!!!!Quick Option scroll menu 2007-04-13
	''======================================================================================
	
	Private Sub CboDelay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDelay.SelectedIndexChanged
		Try
			' Device's type name is used below to tell MonoLevel types apart in the non-listed
			' device types.
			Dim Device As System.Type = prDeviceHandle.GetType
			Select Case GetDeviceBigType()
				Case 0, _
					 3, _
					 4, _
					 5, _
					 6, _
					 7, _
					 11, _
					 12, _
					 13, _
					 14, _
					 15
					' When AutoState is 0 the handler leaves without recolouring or saving
					' anything.
					If prDeviceHandle.DevicePara(ParaNames.AutoState).Value = 0 Then Exit Sub
					' The index is scaled to the parameter's value before comparing. For example,
					' with Min 5 and VStep 5, index 2 means 15. The save below still passes the
					' raw index.
					If CboDelay.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AutoTime).VStep + prDeviceHandle.DevicePara(ParaNames.AutoTime).Min <> prDeviceHandle.DevicePara(ParaNames.AutoTime).Saved Then
						CboDelay.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
					Else
						CboDelay.ForeColor = System.Drawing.Color.Black
					End If
					prDeviceHandle.SaveParaChanges(ParaNames.AutoTime, CboDelay.SelectedIndex)
				Case Else
					' For these types the combo order is inverted: index 0 stores 1 and index 1
					' stores 0. MonoLevel types store the index unchanged.
					If Device.IsClass And Not Device.Name Like "MonoLevel*" Then
						If 1 - CboDelay.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.MenuScroll).Saved Then
							CboDelay.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
						Else
							CboDelay.ForeColor = System.Drawing.Color.Black
						End If
						prDeviceHandle.SaveParaChanges(ParaNames.MenuScroll, 1 - CboDelay.SelectedIndex)
					Else
						If CboDelay.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.MenuScroll).Saved Then
							CboDelay.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
						Else
							CboDelay.ForeColor = System.Drawing.Color.Black
						End If
						prDeviceHandle.SaveParaChanges(ParaNames.MenuScroll, CboDelay.SelectedIndex)
					End If
			End Select
		Catch ex As System.Exception
			If Debugvar Then ErrorMessage("CboDelay_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
		End Try
	End Sub
	
	Private Sub TxtPINCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPINCode.TextChanged
		Try
			Select Case GetDeviceBigType()
				Case 0, _
					 3, _
					 4, _
					 5, _
					 6, _
					 7, _
					 11, _
					 12, _
					 13, _
					 14, _
					 15
					' An empty box is skipped. CLng throws on non-digit or oversized text, such as
					' pasted input, and the Catch then discards the edit.
					If TxtPINCode.Text <> "" Then
						Dim PinCode As Long
						PinCode = CLng(TxtPINCode.Text)
						' Pin Code setzen und auf Änderung überprüfen
						If PinCode <> prDeviceHandle.DevicePara(ParaNames.PinCode).Saved Then
							TxtPINCode.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
						Else
							TxtPINCode.ForeColor = System.Drawing.Color.Black
						End If
						prDeviceHandle.SaveParaChanges(ParaNames.PinCode, PinCode)
					End If
				Case Else
					' For the other device types the PIN is kept as text of at most four
					' characters and compared with Saved as text.
					If Len(TxtPINCode.Text) <= 4 And Len(TxtPINCode.Text) >= 0 Then
						If TxtPINCode.Text <> prDeviceHandle.DevicePara(ParaNames.PinCode).Saved Then
							TxtPINCode.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
						Else
							TxtPINCode.ForeColor = System.Drawing.Color.Black
						End If
						prDeviceHandle.SaveParaChanges(ParaNames.PinCode, TxtPINCode.Text)
					End If
			End Select
		Catch ex As System.Exception
			If Debugvar Then ErrorMessage("TxtPINCode_TextChanged, " & ex.ToString, "FrmSettins.vb")
		End Try
	End Sub
	
	Private Sub TxtPINCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPINCode.KeyPress
		Try
			' InStr gives 0 when the typed character is neither a digit nor backspace. Marking it
			' handled drops the character after the beep.
			If InStr("1234567890" & Chr(Keys.Back), e.KeyChar) = 0 Then
				Beep()
				e.Handled = True
			End If
		Catch ex As System.Exception
			If Debugvar Then ErrorMessage("TxtPINCode_KeyPress, " & ex.ToString, "FrmSettins.vb")
		End Try
	End Sub
	
	Private Sub CboIntroText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboIntroText.SelectedIndexChanged
		Try
			' Before IsInitialized is set, selection changes leave the text boxes alone.
			If Not IsInitialized Then Exit Sub
			' Setting each box's Text fires its TextChanged handler, which saves the intro text.
			' The first handler still sees the old second line; the second handler then saves both
			' new lines. Every preset line is 16 characters.
			Select Case CboIntroText.SelectedIndex
				Case 0
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = "  SOMNOTEC Ltd. "
					IntroReadOnly = True
				Case 1
					TxtIntro1.Text = "  SLEEP WELL!   "
					TxtIntro2.Text = "  SOMNOTEC Ltd. "
					IntroReadOnly = True
				Case 2
					TxtIntro1.Text = "   BreathCo     "
					TxtIntro2.Text = " Atmen Sie auf. "
					IntroReadOnly = True
				Case 3
					TxtIntro1.Text = "  Buona Notte!  "
					TxtIntro2.Text = " OSSIVITA NORD  "
					IntroReadOnly = True
				Case 4
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = "oxy home service"
					IntroReadOnly = True
				Case 5
					TxtIntro1.Text = "BERGMED wuenscht"
					TxtIntro2.Text = "  guten Schlaf  "
					IntroReadOnly = True
				Case 6
					TxtIntro1.Text = "  Welterusten   "
					TxtIntro2.Text = "Zorgpunt Thuis  "
					IntroReadOnly = True
				Case 7
					TxtIntro1.Text = "OXYLIFE WENST U "
					TxtIntro2.Text = "  GOEDE NACHT   "
					IntroReadOnly = True
				Case 8
					TxtIntro1.Text = "OXYLIFE SOUHAITE"
					TxtIntro2.Text = " UNE BONNE NUIT "
					IntroReadOnly = True
				Case 9
					TxtIntro1.Text = "   Durma Bem    "
					TxtIntro2.Text = "    SOMNOTEC    "
					IntroReadOnly = True
				Case 10
					TxtIntro1.Text = "Que duerma bien "
					TxtIntro2.Text = "    SOMNOTEC    "
					IntroReadOnly = True
				Case 11
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = "      K&M       "
					IntroReadOnly = True
				Case 12
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = " Ihr Morav Team "
					IntroReadOnly = True
				Case 13
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = "     respira    "
					IntroReadOnly = True
				Case 14
					TxtIntro1.Text = "SCHLAFEN SIE GUT"
					TxtIntro2.Text = " luftwerk KG!   "
					IntroReadOnly = True
				Case 15
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = "   mit Kramm!   "
					IntroReadOnly = True
				Case 16
					TxtIntro1.Text = "Schlafen Sie gut"
					TxtIntro2.Text = "  mit OXYLIFE!  "
					IntroReadOnly = True
				Case 17
					TxtIntro1.Text = "   SLEEP WELL!  "
					TxtIntro2.Text = "    AIRSTAR     "
					IntroReadOnly = True
				' Index 18 keeps the current text and only unlocks typing.
				Case 18 'Userdefined
					IntroReadOnly = False
			End Select
		Catch ex As System.Exception
			If Debugvar Then ErrorMessage("CboIntroText_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
		End Try
	End Sub
	
	Private Sub TxtIntro1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtIntro1.TextChanged
		Try
			Dim strString As String
			If Not IsInitialized Then Exit Sub
			IntroInfo(0) = TxtIntro1.Text
			IntroInfo(1) = TxtIntro2.Text
			' Precondition: each box holds at most 16 characters, as a longer line never reaches
			' 16. For example, "ABC" gains 13 spaces, so strString is always 32 characters.
			While Len(IntroInfo(0)) <> 16 'Senior! Anzeigefehler !!!
				IntroInfo(0) = IntroInfo(0) & " "
			End While
			While Len(IntroInfo(1)) <> 16
				IntroInfo(1) = IntroInfo(1) & " "
			End While
			strString = IntroInfo(0) & IntroInfo(1)
			' The colour of both boxes follows the combined string, so editing either line marks
			' both.
			If strString <> prDeviceHandle.DevicePara(ParaNames.IntroText).Saved Then
				TxtIntro1.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
				TxtIntro2.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
			Else
				TxtIntro1.ForeColor = System.Drawing.Color.Black
				TxtIntro2.ForeColor = System.Drawing.Color.Black
			End If
			prDeviceHandle.SaveParaChanges(ParaNames.IntroText, strString)
		Catch ex As System.Exception
			If Debugvar Then ErrorMessage("TxtIntro1_TextChanged, " & ex.ToString, "FrmSettins.vb")
		End Try
	End Sub
	
	''' <summary>
	''' True detaches both TextChanged handlers so the boxes can be filled without recolouring or
	''' saving. False re-attaches them. Calls must pair True then False, because the Handles clauses
	''' already subscribe once and a lone False would make each handler run twice.
	''' </summary>
	Public Sub setIntroTextBoxesToIdle(ByVal shouldBeIdle As Boolean)
		If shouldBeIdle Then
			RemoveHandler Me.TxtIntro1.TextChanged, AddressOf TxtIntro1_TextChanged
			RemoveHandler Me.TxtIntro2.TextChanged, AddressOf TxtIntro2_TextChanged
		Else
			AddHandler Me.TxtIntro1.TextChanged, AddressOf TxtIntro1_TextChanged
			AddHandler Me.TxtIntro2.TextChanged, AddressOf TxtIntro2_TextChanged
		End If
	End Sub
	
	''' <summary>
	''' Same steps as TxtIntro1_TextChanged, so that editing either line stores the full
	''' 32-character string.
	''' </summary>
	Private Sub TxtIntro2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtIntro2.TextChanged
		Try
			Dim strString As String
			If Not IsInitialized Then Exit Sub
			IntroInfo(0) = TxtIntro1.Text
			IntroInfo(1) = TxtIntro2.Text
			While Len(IntroInfo(0)) <> 16 'Senior! Anzeigefehler !!!!
				IntroInfo(0) = IntroInfo(0) & " "
			End While
			While Len(IntroInfo(1)) <> 16
				IntroInfo(1) = IntroInfo(1) & " "
			End While
			strString = IntroInfo(0) & IntroInfo(1)
			If strString <> prDeviceHandle.DevicePara(ParaNames.IntroText).Saved Then
				TxtIntro1.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
				TxtIntro2.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
			Else
				TxtIntro1.ForeColor = System.Drawing.Color.Black
				TxtIntro2.ForeColor = System.Drawing.Color.Black
			End If
			prDeviceHandle.SaveParaChanges(ParaNames.IntroText, strString)
		Catch ex As System.Exception
			If Debugvar Then ErrorMessage("TxtIntro2_TextChanged, " & ex.ToString, "FrmSettins.vb")
		End Try
	End Sub
	
	''' <summary>
	''' While a preset is selected, every typed character, backspace included, is discarded.
	''' </summary>
	Private Sub TxtIntro1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIntro1.KeyPress
		If IntroReadOnly Then e.Handled = True
	End Sub
	
	''' <summary>
	''' Mirrors TxtIntro1_KeyPress for the second line.
	''' </summary>
	Private Sub TxtIntro2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIntro2.KeyPress
		If IntroReadOnly Then e.Handled = True
	End Sub
End Class
