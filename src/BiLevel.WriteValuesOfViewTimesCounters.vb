' Fills a times-and-counters form from the device parameter table, writes the PC clock into the
' device's date and time parameters, and maps the mode parameter to a display label.
' WriteValuesOfView fills each combo box from a parameter's Min, Max and VStep the first time the
' form is shown. On every call it selects the current Value by reversing that same formula, so the
' list and the index must come from the same parameter range. ServiceMode decides which controls
' are set. WriteDateTimeNow passes each clock field to prDeviceHandle.SaveParaChanges, and
' getModeLabel returns "" for any mode it does not know.
Partial Public Class BiLevel
	Inherits ObdeRa.Device

#Region "Methoden"

	''' <summary>
	''' Copies parameter values into the controls of Frm and changes no device parameter. Any
	''' exception is reported through ErrorMessage and the remaining steps are skipped.
	''' </summary>
	Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)

		Dim Cnt As Long
		Dim ColorOfWrittenValue As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.DarkGoldenrod)
		Dim StrFormat As New System.Drawing.StringFormat

		Dim X1 As Integer
		Dim Y1 As Integer
		Dim Wid As Integer
		Dim Hei As Integer
		Dim Pnt As System.Drawing.Point

		Dim ColorX As System.Drawing.Color
		Dim GraphicsA As System.Drawing.Graphics

		Dim FillingLevel As Long
		Dim ByteA As Long

		Dim DateTimeNow As Date

		Dim OverAll As Long
		Dim OverAllMax As Long

		Try

			' The lists are built only while the form reports that it is not initialized. This
			' method never sets that flag, so later calls only refresh the selections and labels.
			If Not Frm.IsInitialized Then
				Frm.CboFilterD.Items.Clear()
				Cnt = 0
				' One entry is added for each step from Min up to and including Max, and each is
				' divided by Convert for display. For example, with Min 100, VStep 50, Max 300 and
				' Convert 10, the entries are 10, 15, 20, 25 and 30 h.
				Do While Cnt * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min <= DevicePara(ParaNames.FilterCycle).Max
					Frm.CboFilterD.Items.Add((Cnt * DevicePara(ParaNames.FilterCycle).VStep + DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).Convert & " h")
					Cnt = Cnt + 1
				Loop
				Frm.CboBlowerD.Items.Clear()
				Cnt = 0
				Do While Cnt * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min <= DevicePara(ParaNames.BlowerCycle).Max
					Frm.CboBlowerD.Items.Add((Cnt * DevicePara(ParaNames.BlowerCycle).VStep + DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).Convert & " h")
					Cnt = Cnt + 1
				Loop
				Frm.CboStandByD.Items.Clear()
				Cnt = 0
				Do While Cnt * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min <= DevicePara(ParaNames.StandByCycle).Max
					Frm.CboStandByD.Items.Add((Cnt * DevicePara(ParaNames.StandByCycle).VStep + DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).Convert & " h")
					Cnt = Cnt + 1
				Loop

				With Frm.CboSlumber
					.Items.Clear()
					Cnt = 0
					Do While Cnt * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min <= DevicePara(ParaNames.AlarmClockSlumber).Max
						' The zero step gets the text DeviceLng(19) instead of a number, so the
						' list has the same number of entries as the other steps.
						If Cnt * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							.Items.Add(Cnt * DevicePara(ParaNames.AlarmClockSlumber).VStep + DevicePara(ParaNames.AlarmClockSlumber).Min & " " & DevicePara(ParaNames.AlarmClockSlumber).Unit)
						End If
						Cnt = Cnt + 1
					Loop
				End With

			End If

			Frm.CboFilterD.ForeColor = System.Drawing.Color.Black
			' The index reverses the list formula. With Min 100 and VStep 50, a Value of 200 gives
			' (200-100)/50 = 2, the third entry. The Double result is rounded to an Integer. A
			' value outside the list throws, and the Catch handles it.
			Frm.CboFilterD.SelectedIndex = (DevicePara(ParaNames.FilterCycle).Value - DevicePara(ParaNames.FilterCycle).Min) / DevicePara(ParaNames.FilterCycle).VStep
			' The user-mode label shows the cycle as whole hours, after division by Convert.
			If ServiceMode = devicedef.ServiceModeCode.USER Then Frm.LblFilterDValue.Text = Format(DevicePara(ParaNames.FilterCycle).Value / DevicePara(ParaNames.FilterCycle).Convert, "0") & " h"

			Frm.CboBlowerD.ForeColor = System.Drawing.Color.Black
			Frm.TxtBlowerD.ForeColor = System.Drawing.Color.Black
			Frm.CboBlowerD.SelectedIndex = (DevicePara(ParaNames.BlowerCycle).Value - DevicePara(ParaNames.BlowerCycle).Min) / DevicePara(ParaNames.BlowerCycle).VStep
			' The text box shows the raw Value without Convert, unlike the combo box and the
			' label.
			Frm.TxtBlowerD.Text = CStr(DevicePara(ParaNames.BlowerCycle).Value)
			If ServiceMode = devicedef.ServiceModeCode.USER Then Frm.LblBlowerDValue.Text = Format(DevicePara(ParaNames.BlowerCycle).Value / DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h"

			' The standby cycle combo box is selected only outside user mode.
			If Not ServiceMode = devicedef.ServiceModeCode.USER Then
				Frm.CboStandByD.ForeColor = System.Drawing.Color.Black
				Frm.CboStandByD.SelectedIndex = (DevicePara(ParaNames.StandByCycle).Value - DevicePara(ParaNames.StandByCycle).Min) / DevicePara(ParaNames.StandByCycle).VStep
			End If

			If (ServiceMode = devicedef.ServiceModeCode.SERVICE) Or (ServiceMode = devicedef.ServiceModeCode.INTERNAL) Then
				' The filter age is shown with one decimal in every mode, after division by
				' Convert.
				Frm.LblFilterAgeValue.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
				Frm.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
			Else
				Frm.LblFilterAgeValue.Text = Format(DevicePara(ParaNames.FilterTime).Value / DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h"
				Frm.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
			End If

			If ServiceMode = devicedef.ServiceModeCode.USER Then
				Frm.LblStandbyValue.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
				Frm.LblStandbyValue.ForeColor = System.Drawing.Color.Black
			Else
				Frm.LblStandbyValue.Text = Format(DevicePara(ParaNames.StandByTime).Value / DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h"
				Frm.LblStandbyValue.ForeColor = System.Drawing.Color.Black
			End If
			If ServiceMode = devicedef.ServiceModeCode.USER Then
				Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
				Frm.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
			Else
				Frm.LblBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerTime).Value / DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h"
				Frm.LblBlowerRValue.ForeColor = System.Drawing.Color.Black
			End If

			If ServiceMode = devicedef.ServiceModeCode.USER Then
				Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
				Frm.LblTherapyValue.ForeColor = System.Drawing.Color.Black
			Else
				Frm.LblTherapyValue.Text = Format(DevicePara(ParaNames.TherapyTime).Value / DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h"
				Frm.LblTherapyValue.ForeColor = System.Drawing.Color.Black
			End If

			With Frm.ChkActiveAlarm
				.ForeColor = System.Drawing.Color.Black
				' Any nonzero AlarmClockState counts as an active alarm.
				If DevicePara(ParaNames.AlarmClockState).Value = 0 Then
					.Checked = False
				Else
					.Checked = True
				End If
			End With

			With Frm.DTPAlarm
				.ForeColor = System.Drawing.Color.Black
				' TimeSerial returns the time of day on the Date type's base day, year 1.
				DateTimeNow = TimeSerial(DevicePara(ParaNames.AlarmClockHour).Value, DevicePara(ParaNames.AlarmClockMinute).Value, 0)
				' Adding 1999 years moves the value to year 2000, which is inside the range a
				' DateTimePicker accepts.
				DateTimeNow = DateAdd(DateInterval.Year, 1999, DateTimeNow)
				.Value = DateTimeNow
				' The picker is enabled only while the checkbox that was just set is checked.
				If Frm.ChkActiveAlarm.Checked Then
					.Enabled = True
				Else
					.Enabled = False
				End If
			End With

			With Frm.CboSlumber
				.ForeColor = System.Drawing.Color.Black
				' The snooze index uses the same (Value - Min) / VStep reversal as the other combo
				' boxes, and zero maps to the DeviceLng(19) entry.
				.SelectedIndex = (DevicePara(ParaNames.AlarmClockSlumber).Value - DevicePara(ParaNames.AlarmClockSlumber).Min) / DevicePara(ParaNames.AlarmClockSlumber).VStep
				If Frm.ChkActiveAlarm.Checked Then
					.Enabled = True
				Else
					.Enabled = False
				End If
			End With

			' The two real-time counters are written only in SERVICE or INTERNAL mode, and their
			' labels are left unchanged in other modes.
			If (ServiceMode = devicedef.ServiceModeCode.SERVICE) Or (ServiceMode = devicedef.ServiceModeCode.INTERNAL) Then
				Frm.LblIStandbyValue.Text = Format(DevicePara(ParaNames.StandByRealTime).Value / DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h"
				Frm.LblIStandbyValue.ForeColor = System.Drawing.Color.Black
				Frm.LblIBlowerRValue.Text = Format(DevicePara(ParaNames.BlowerRealTime).Value / DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h"
				Frm.LblIBlowerRValue.ForeColor = System.Drawing.Color.Black
			End If
			If ServiceMode = devicedef.ServiceModeCode.SERVICE Then
				Dim b As Boolean = False
				' Only the first 16 characters of the stored serial number are checked, with
				' spaces trimmed.
				Dim sn As String = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))

				b = devicedef.RCIParameterDefinition.isSerialNumberValid(sn)
				' The serial number text box is filled only when validation fails, so a valid
				' number leaves it unchanged.
				If Not b Then
					Frm.TxtSNPnl.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
				End If
			End If

			' The numeric parameter is converted to Boolean, so any nonzero value checks the box.
			Frm.ChkMenuActive.Checked = DevicePara(ParaNames.MenuTypeChangeBlocked).Value
			Frm.ChkMenuActive.ForeColor = System.Drawing.Color.Black

		Catch ex As Exception
			' Errors are shown. Controls after the failing step keep their old values.
			ErrorMessage("WriteValuesOfView(FrmTimesCounters), " & ex.ToString, "AutoTREND")

		End Try

	End Function


	''' <summary>
	''' Takes Now once, so all six fields come from the same moment, and passes each field to
	''' SaveParaChanges as a Long.
	''' </summary>
	Public Overridable Function WriteDateTimeNow()

		Dim dtNow As Date = Now
		prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))
		prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))
		' Only two year digits are stored. For example, 2024 Mod 100 = 24.
		prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))
		' Weekday returns 1 for Sunday under the default setting, so subtracting 1 stores 0 to 6
		' with Sunday as 0.
		prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow) - 1))
		prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))
		prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))

	End Function


	''' <summary>
	''' Compares the Mode parameter with the Value of each of the three known device modes and
	''' returns that mode's DisplayValue.
	''' </summary>
	Protected Overrides Function getModeLabel() As String
		Try
			Select Case DevicePara(ParaNames.Mode).Value
				Case devicedef.DeviceMode.BIPAPS.Value
					Return devicedef.DeviceMode.BIPAPS.DisplayValue
				Case devicedef.DeviceMode.BIPAPST.Value
					Return devicedef.DeviceMode.BIPAPST.DisplayValue
				Case devicedef.DeviceMode.BIPAPT.Value
					Return devicedef.DeviceMode.BIPAPT.DisplayValue
				Case Else
					Return ""
			End Select
		Catch ex As Exception
			' The error is reported only when Debugvar is set. The function then ends without a
			' Return and gives Nothing.
			If Debugvar Then ErrorMessage("error in getting mode label: " & ex.Message, "BiLevel.vb")
		End Try
	End Function
#End Region
End Class

''' <summary>
''' Creates BiLevelS device class like BiLevel
''' </summary>
''' <seealso cref="ObdeRa.BiLevel"/>
Public Class BiLevelS
	Inherits ObdeRa.BiLevel

End Class
