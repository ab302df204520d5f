' Prepares this device's end check. EndcheckSendParameters fills the ParaSend buffer from the Ini
' and Write parameters and writes it to the device as block 16. DesignViewEndcheck sizes and
' places the controls of prFrmEndcheck relative to PRFrmMain, then copies the six checkbox states
' into EndcheckOptions. ReturnTherapyRunningState reads realtime data and splits one status value
' into bits to decide whether therapy is running. All three methods catch exceptions and report
' them through ErrorMessage only when Debugvar is set.
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports Tools
Imports FormatLibrary

Partial Public Class MELODY2
	Inherits ObdeRa.BiLevel

	''' <summary>
	''' Returns True only when WriteData reports 0. A non-zero result is shown to the user as an
	''' error code with localized text and gives False, as does any exception.
	''' </summary>
	Public Overrides Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
		Dim returncode As Boolean

		Try
			returncode = True

			'Inhalt von Ini- und Wr-Parametern nach ParaSend übertragen:
			'Hinweis: Autoparameter natürlich nicht, die werden im Automode neu gesendet!
			IniParaSend(Bound)
			WriteParaSend()

			'Turbine nur an machen, wenn Endcheck
			If TurbineOff = True Then
				' This runs after both copies, so the zero is what sits in the buffer that
				' WriteData sends for block 16.
				ParaSend(15) = 0
			End If

			'Inhalt von ParaSend in block senden und warten, wo block geschrieben wurde:
			Dim result As Long = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
			If result <> 0 Then
				MsgBox(PRFrmMain.IniLng(4) & CStr(result) & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
				returncode = False
			End If
		Catch ex As System.Exception
			returncode = False
			If Debugvar = True Then
				ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
			End If
		End Try

		Return returncode
	End Function

	''' <summary>
	''' Puts prFrmEndcheck at 70% of the main form's height and 80% of its width, centered over it.
	''' The spacing unit y is one tenth of the form height. PnlBase is made visible and
	''' IsInitialized is set only at the very end, so an exception skips both.
	''' </summary>
	Public Overrides Sub DesignViewEndcheck()

		Try
			With prFrmEndcheck
				'Setzen der Standardeigenschaften
				.Height = (PRFrmMain.Height * 0.7)
				.Width = (PRFrmMain.Width * 0.8)
				.Left = (PRFrmMain.Width - .Width) / 2
				.Top = (PRFrmMain.Height - .Height) / 2
				Dim y As Integer = (0.1 * .Height)

				'Basis-Panel:
				With .PnlBase
					.BorderStyle = BorderStyle.FixedSingle
					.BackColor = PRFrmMain.BackColor
					.Top = 0
					.Left = 0
					.Height = prFrmEndcheck.Height
					.Width = prFrmEndcheck.Width
				End With

				'Headline-Panel:
				With .PnlHeadline
					.BorderStyle = BorderStyle.None
					.Top = 0.5 * y
					.Left = y
					.BackColor = PRFrmMain.BackColor
				End With
				With .LblHeadline
					.BackColor = PRFrmMain.BackColor
					.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
					.Top = 0
					.Left = 0
					.AutoSize = True
					.Text = PRFrmMain.ServiceLng(47)
				End With
				.PnlHeadline.Width = .LblHeadline.Width
				.PnlHeadline.Height = .LblHeadline.Height

				'Items-Panel:
				Dim pnlitemsheigth As Integer
				Dim pnlitemswidth As Integer
				With .PnlItems
					.BackColor = PRFrmMain.BackColor
					.BorderStyle = BorderStyle.Fixed3D
					.Top = 1.5 * y
					.Left = y
					.Width = prFrmEndcheck.Width - 2 * y
					.Height = prFrmEndcheck.Height - 3 * y
					' The items panel holds five rows of height h plus the intro row of 1.5h,
					' which is 6.5h in total. For example, a main form 1000 high gives a form
					' height of 700 and y=70. PnlItems is then 700-210=490 high, and h=490/6.5-14,
					' about 61.
					pnlitemsheigth = (.Height / 6.5) - 0.2 * y
					pnlitemswidth = .Width - y
				End With
				'PNLFACTORY
				With .PnlFactory
					.Height = pnlitemsheigth
					.Width = pnlitemswidth
					.Top = 0.17 * y
					.Left = 0.5 * y
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
				End With
				' Lbltest serves only as a measuring probe. Its Width is read after each Text
				' change, and maxwidth keeps the widest checkbox caption.
				.Lbltest.Text = PRFrmMain.ServiceLng(8)
				Dim maxwidth As Integer = .Lbltest.Width
				With .ChkFactory
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
					.Top = (pnlitemsheigth - .Height) / 2
					.Left = 0.2 * y
					.Text = PRFrmMain.ServiceLng(8)
				End With

				'PNLMEMORY
				With .PnlMemory
					.Height = pnlitemsheigth
					.Width = pnlitemswidth
					' Row k (from 1) starts at 0.17*y*k + h*(k-1), which leaves a gap of 0.17y
					' above each row. With y=70 and h=61, row 2 starts near 85.
					.Top = 0.17 * y * 2 + pnlitemsheigth
					.Left = 0.5 * y
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
				End With
				.Lbltest.Text = PRFrmMain.MnuLng(13)
				If maxwidth < .Lbltest.Width Then
					maxwidth = .Lbltest.Width
				End If
				With .ChkMemory
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
					.Top = (pnlitemsheigth - .Height) / 2
					.Left = 0.2 * y
					.Text = PRFrmMain.MnuLng(13)
				End With

				'PNLCOUNTER
				With .PnlCounter
					.Height = pnlitemsheigth
					.Width = pnlitemswidth
					.Top = 0.17 * y * 3 + pnlitemsheigth * 2
					.Left = 0.5 * y
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
				End With
				.Lbltest.Text = PRFrmMain.IniLng(48)
				If maxwidth < .Lbltest.Width Then
					maxwidth = .Lbltest.Width
				End If
				With .ChkCounter
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
					.Top = (pnlitemsheigth - .Height) / 2
					.Left = 0.2 * y
					.Text = PRFrmMain.IniLng(48)
				End With

				'PNLLANGUAGE
				With .PnlLanguage
					.Height = pnlitemsheigth
					.Width = pnlitemswidth
					.Top = 0.17 * y * 4 + pnlitemsheigth * 3
					.Left = 0.5 * y
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
				End With
				.Lbltest.Text = PRFrmMain.DeviceLng(10)
				If maxwidth < .Lbltest.Width Then
					maxwidth = .Lbltest.Width
				End If
				With .ChkLanguage
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
					.Top = (pnlitemsheigth - .Height) / 2
					.Left = 0.2 * y
					.Text = PRFrmMain.DeviceLng(10)
				End With

				' This fixed sample string sets the width of CboLanguage. The serial and intro
				' text boxes and CboIntroText reuse that width, so the right-hand input column
				' lines up.
				.Lbltest.Text = "QUATENO GMBH        "
				With .CboLanguage
					.Top = (pnlitemsheigth - .Height) / 2
					.Width = prFrmEndcheck.Lbltest.Width
					.Left = pnlitemswidth - 0.2 * y - .Width
				End With

				'PNLSERIAL
				With .PnlSerial
					.Height = pnlitemsheigth
					.Width = pnlitemswidth
					.Top = 0.17 * y * 5 + pnlitemsheigth * 4
					.Left = 0.5 * y
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
				End With
				.Lbltest.Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
				If maxwidth < .Lbltest.Width Then
					maxwidth = .Lbltest.Width
				End If
				With .ChkSerial
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
					.Top = (pnlitemsheigth - .Height) / 2
					.Left = 0.2 * y
					.Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
				End With
				.TxtSerial1.Height = .CboLanguage.Height
				.TxtSerial2.Height = .CboLanguage.Height
				.TxtSerial1.Top = (pnlitemsheigth - .TxtSerial1.Height) / 2
				.TxtSerial2.Top = (pnlitemsheigth - .TxtSerial2.Height) / 2
				.LblSeparate.Top = (pnlitemsheigth - .LblSeparate.Height) / 2
				.TxtSerial1.Width = .CboLanguage.Width
				.TxtSerial2.Width = .CboLanguage.Width
				.TxtSerial2.Left = pnlitemswidth - 0.2 * y - .TxtSerial2.Width
				.TxtSerial1.Left = .TxtSerial2.Left - 0.3 * y - .TxtSerial1.Width
				' The gap between the two serial boxes is 0.3y. Subtracting half that gap and half
				' the label width from TxtSerial2.Left puts the separator's center at the middle
				' of the gap.
				.LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 _
					- .LblSeparate.Width / 2
				.LblSeparate.BackColor = ColorTranslator.FromOle(COLOR_PANEL)


				'PNLINTRO
				With .PnlIntro
					' The intro row is 1.5 rows high, so it can hold two stacked inputs on the
					' right.
					.Height = pnlitemsheigth * 1.5
					.Width = pnlitemswidth
					.Top = 0.17 * y * 6 + pnlitemsheigth * 5
					.Left = 0.5 * y
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
				End With
				.Lbltest.Text = PRFrmMain.DeviceLng(17)
				If maxwidth < .Lbltest.Width Then
					maxwidth = .Lbltest.Width
				End If
				With .ChkIntro
					.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
					.Top = (pnlitemsheigth * 1.5 - .Height) / 2
					.Left = 0.2 * y
					.Text = PRFrmMain.DeviceLng(17)
				End With
				With .CboIntroText
					' This centers a block two combo heights tall in the 1.5-row panel. TxtIntro1
					' shares this top, and TxtIntro2 starts at the panel's midpoint, below it.
					.Top = (pnlitemsheigth * 1.5 - .Height * 2) / 2
					.Width = prFrmEndcheck.CboLanguage.Width
					.Left = pnlitemswidth - 0.2 * y - .Width
				End With
				With .TxtIntro1
					.Height = prFrmEndcheck.CboIntroText.Height
					.Top = (pnlitemsheigth * 1.5 - prFrmEndcheck.CboIntroText.Height * 2) / 2
					.Width = prFrmEndcheck.CboLanguage.Width
					.Left = prFrmEndcheck.TxtSerial1.Left
				End With
				With .TxtIntro2
					.Height = prFrmEndcheck.CboIntroText.Height
					.Top = pnlitemsheigth * 1.5 / 2
					.Width = prFrmEndcheck.CboLanguage.Width
					.Left = prFrmEndcheck.TxtSerial1.Left
				End With


				' Every checkbox gets the widest measured caption plus 0.3y, so all six captions
				' end in one column.
				.ChkFactory.Width = maxwidth + 0.3 * y
				.ChkMemory.Width = maxwidth + 0.3 * y
				.ChkCounter.Width = maxwidth + 0.3 * y
				.ChkLanguage.Width = maxwidth + 0.3 * y
				.ChkSerial.Width = maxwidth + 0.3 * y
				.ChkIntro.Width = maxwidth + 0.3 * y
				Dim maxwidthbuttons As Integer
				.Lbltest.Text = PRFrmMain.MnuLng(2)
				maxwidthbuttons = .Lbltest.Width
				.Lbltest.Text = PRFrmMain.BtnLng(0)
				If maxwidthbuttons < .Lbltest.Width Then
					maxwidthbuttons = .Lbltest.Width
				End If
				' Both buttons are three times the wider of their two captions. Their height is
				' 0.5y, or the combo height if that is larger, so they are never shorter than the
				' input fields.
				.BtnClose.Width = maxwidthbuttons * 3
				.BtnSend.Width = maxwidthbuttons * 3
				If 0.5 * y > prFrmEndcheck.CboLanguage.Height Then
					.BtnClose.Height = 0.5 * y
					.BtnSend.Height = 0.5 * y
				Else
					.BtnClose.Height = .CboLanguage.Height
					.BtnSend.Height = .CboLanguage.Height
				End If
				.BtnClose.Text = PRFrmMain.MnuLng(2)
				.BtnSend.Text = PRFrmMain.BtnLng(0)
				' The buttons sit on either side of the form's center, each 0.2y away, which
				' leaves a 0.4y gap between them.
				.BtnClose.Left = (.Width / 2) - .BtnClose.Width - 0.2 * y
				.BtnSend.Left = .Width / 2 + 0.2 * y


				EndcheckUpdateDisplayData()

				' The options are read from the checkboxes only after EndcheckUpdateDisplayData
				' has run, so they match the boxes as they stand at that point.
				If .ChkFactory.Checked = True Then
					.EndcheckOptions(EndcheckSteps.Para) = True
				Else
					.EndcheckOptions(EndcheckSteps.Para) = False
				End If
				If .ChkMemory.Checked = True Then
					.EndcheckOptions(EndcheckSteps.Memory) = True
				Else
					.EndcheckOptions(EndcheckSteps.Memory) = False
				End If
				If .ChkCounter.Checked = True Then
					.EndcheckOptions(EndcheckSteps.TimeCounters) = True
				Else
					.EndcheckOptions(EndcheckSteps.TimeCounters) = False
				End If
				If .ChkLanguage.Checked = True Then
					.EndcheckOptions(EndcheckSteps.Language) = True
				Else
					.EndcheckOptions(EndcheckSteps.Language) = False
				End If
				If .ChkSerial.Checked = True Then
					.EndcheckOptions(EndcheckSteps.SerialNumber) = True
				Else
					.EndcheckOptions(EndcheckSteps.SerialNumber) = False
				End If
				If .ChkIntro.Checked = True Then
					.EndcheckOptions(EndcheckSteps.IntroText) = True
				Else
					.EndcheckOptions(EndcheckSteps.IntroText) = False
				End If

				.PnlBase.Visible = True
				.IsInitialized = True
			End With
		Catch ex As System.Exception
			If Debugvar = True Then
				ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
			End If
		End Try
	End Sub

	'''<summary>Anlauftest auch für Melody2</summary>
	Public Overrides Function ReturnTherapyRunningState() As Integer
		' Returns 1 when any of bits 2 to 5 of the status value is set, otherwise 0. It returns 2
		' when the realtime read fails or an exception occurs.
		Dim returncode As Integer
		Dim data(7) As Byte
		Dim index As Integer


		Try
			returncode = 0


			If GetRealtimeDataRCI() = True Then
				' The software version decides which CurrentValues entry holds the status bits:
				' index 2 from 1.502 upward, index 1 below that.
				If PrSWVersion >= 1.502 Then
					'version 1.509
					For index = 0 To 7
						' Each pass stores the lowest bit, then halves the value, so data(0) to
						' data(7) hold bits 0 to 7. For example, 20 gives data(2)=1 and data(4)=1.
						' The loop writes back into CurrentValues, so afterwards the entry holds
						' the original divided by 256.
						data(index) = CurrentValues(2) Mod 2
						CurrentValues(2) = CurrentValues(2) \ 2
					Next index
				Else
					'version <=1.502
					For index = 0 To 7
						data(index) = CurrentValues(1) Mod 2
						CurrentValues(1) = CurrentValues(1) \ 2
					Next index
				End If

				' With 20 this branch yields 1. With 3 only bits 0 and 1 are set, so the ElseIf
				' gives 0.
				If data(2) = 1 Or data(3) = 1 Or data(4) = 1 Or data(5) = 1 Then
					returncode = 1
				ElseIf data(4) = 0 Then
					returncode = 0
				End If
			Else
				' A failed realtime read shows a message box and returns 2 at once, skipping the
				' bit decoding.
				MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
				Return 2
			End If
		Catch ex As System.Exception
			returncode = 2
			If Debugvar = True Then
				ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
			End If
		End Try

		Return returncode
	End Function

End Class
