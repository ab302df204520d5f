' Fills a times-and-counters form from the device parameter table in Device.DevicePara. On the
' form's first fill it builds each combo box's choice list by stepping from a parameter's Min to
' its Max by VStep, so item index i stands for the value Min + i*VStep. Every later call reuses
' those lists and only selects the item that matches the current Value. ServiceMode then decides,
' value by value, whether it goes to a label with an " h" suffix, to a text box without one, or
' nowhere, and which service fields are touched at all. Any exception ends the fill at that step
' and is reported through ErrorMessage.
Option Strict Off
Option Explicit On

Imports System.Timers
Imports System.Text
Imports ObdeRa.StatusMessages
Imports ObdeRa.devicedef
Imports System.Math


Partial Public Class FlexTREND1700
	Inherits ObdeRa.Device
	
	''' <summary>
	''' No return type is declared and no value is ever assigned, so under Option Strict Off it
	''' returns an Object that is Nothing. The same setting lets the Double results of "/" below be
	''' assigned to SelectedIndex, which converts them to Integer.
	''' </summary>
	Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmTimesCounters)
		Try
			' Lists are built only while IsInitialized is False. This method never sets that flag,
			' so while it stays False every call clears and rebuilds all lists before the
			' selections below are made.
			If Not Frm.IsInitialized Then
				Dim i As Integer
				Frm.CboFilterD.Items.Clear()                                         'Display Filterwechsel-Intervall
				i = 0
				' Each pass adds Min + i*VStep divided by Convert, and the <= test includes Max
				' itself. For example, Min 100, VStep 100, Max 300 and Convert 100 give "1 h", "2
				' h" and "3 h" at indexes 0 to 2.
				Do While i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min <= Device.DevicePara(ParaNames.FilterCycle).Max
					Frm.CboFilterD.Items.Add((i * Device.DevicePara(ParaNames.FilterCycle).VStep + Device.DevicePara(ParaNames.FilterCycle).Min) _
											/ Device.DevicePara(ParaNames.FilterCycle).Convert & " h")
					i += 1
				Loop
				Frm.CboBlowerD.Items.Clear()                                         'Display maxLaufzeit
				i = 0
				' Same stepping as the filter list; the item order must stay in step with the
				' (Value - Min)/VStep index used when the selection is set below.
				Do While i * Device.DevicePara(ParaNames.BlowerCycle).VStep + Device.DevicePara(ParaNames.BlowerCycle).Min <= Device.DevicePara(ParaNames.BlowerCycle).Max
					Frm.CboBlowerD.Items.Add((i * Device.DevicePara(ParaNames.BlowerCycle).VStep + Device.DevicePara(ParaNames.BlowerCycle).Min) _
											 / Device.DevicePara(ParaNames.BlowerCycle).Convert & " h")
					i += 1
				Loop
				With Frm.CboSlumber
					.Items.Clear()                                                  'Display wecker-Schlummer
					i = 0
					Do While i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min _
												<= Device.DevicePara(ParaNames.AlarmClockSlumber).Max
						' A step value of zero is shown as the text DeviceLng(19) instead of a
						' number, but it still takes its slot, so indexes stay aligned with
						' values.
						If i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							' Unlike the other lists, the snooze entries show the raw step value
							' with its Unit and are not divided by Convert.
							.Items.Add((i * Device.DevicePara(ParaNames.AlarmClockSlumber).VStep + Device.DevicePara(ParaNames.AlarmClockSlumber).Min _
										) & " " & Device.DevicePara(ParaNames.AlarmClockSlumber).Unit)
						End If
						i += 1
					Loop
				End With
				With Frm.CboDIntro
					.Items.Clear()                                                  'Display intro display
					i = 0
					Do While i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min _
													<= Device.DevicePara(ParaNames.DisplayIntro).Max
						If i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							.Items.Add((i * Device.DevicePara(ParaNames.DisplayIntro).VStep + Device.DevicePara(ParaNames.DisplayIntro).Min _
										) / Device.DevicePara(ParaNames.DisplayIntro).Convert & " " & Device.DevicePara(ParaNames.DisplayIntro).Unit)
						End If
						i += 1
					Loop
				End With

				With Frm.CboDSVersion
					.Items.Clear()                                                  'Display SW Version
					i = 0
					Do While i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min _
							<= Device.DevicePara(ParaNames.DisplaySWVersion).Max
						If i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							.Items.Add((i * Device.DevicePara(ParaNames.DisplaySWVersion).VStep + Device.DevicePara(ParaNames.DisplaySWVersion).Min _
										) / Device.DevicePara(ParaNames.DisplaySWVersion).Convert & " " & Device.DevicePara(ParaNames.DisplaySWVersion).Unit)
						End If
						i += 1
					Loop
				End With

				With Frm.CboDTherapy
					.Items.Clear()                                                  'Display Therapie display
					i = 0
					Do While i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min _
											<= Device.DevicePara(ParaNames.DisplayTherapy).Max
						If i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							.Items.Add((i * Device.DevicePara(ParaNames.DisplayTherapy).VStep + Device.DevicePara(ParaNames.DisplayTherapy).Min _
										) / Device.DevicePara(ParaNames.DisplayTherapy).Convert & " " & Device.DevicePara(ParaNames.DisplayTherapy).Unit)
						End If
						i += 1
					Loop
				End With
				With Frm.CboMC
					.Items.Clear()                                                  'Display MicroClimate
					i = 0
					Do While i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min _
									<= Device.DevicePara(ParaNames.EEPROMStorage).Max
						If i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							.Items.Add((i * Device.DevicePara(ParaNames.EEPROMStorage).VStep + Device.DevicePara(ParaNames.EEPROMStorage).Min _
										) / Device.DevicePara(ParaNames.EEPROMStorage).Convert & " " & Device.DevicePara(ParaNames.EEPROMStorage).Unit)
						End If
						i += 1
					Loop
				End With
				With Frm.CboPCancel
					.Items.Clear()                                                  'Display P abbruch
					i = 0
					Do While i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min _
									<= Device.DevicePara(ParaNames.DisplayParameter).Max
						If i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min = 0 Then
							.Items.Add(PRFrmMain.DeviceLng(19))
						Else
							.Items.Add((i * Device.DevicePara(ParaNames.DisplayParameter).VStep + Device.DevicePara(ParaNames.DisplayParameter).Min _
										) / Device.DevicePara(ParaNames.DisplayParameter).Convert & " " & Device.DevicePara(ParaNames.DisplayParameter).Unit)
						End If
						i += 1
					Loop
				End With
				'Display Standby-Zeit
				With Frm.CboIStandbyD
					.Items.Clear()
					i = 0
					' The standby list has no zero replacement, so a zero step appears as a number
					' with its unit.
					Do While i * Device.DevicePara(ParaNames.StandByCycle).VStep + Device.DevicePara(ParaNames.StandByCycle).Min _
									<= Device.DevicePara(ParaNames.StandByCycle).Max
						.Items.Add((i * Device.DevicePara(ParaNames.StandByCycle).VStep + Device.DevicePara(ParaNames.StandByCycle).Min _
									) / Device.DevicePara(ParaNames.StandByCycle).Convert & " " & Device.DevicePara(ParaNames.StandByCycle).Unit)
						i += 1
					Loop
				End With
			End If

			' (Value - Min)/VStep inverts the list formula: with Min 100, VStep 100 and Value 200
			' the index is 1, the "2 h" item. A Value that is not a whole step is rounded when
			' converted to Integer. A Value outside Min..Max gives an index the combo rejects,
			' which throws and skips every later step.
			Frm.CboFilterD.SelectedIndex = (Device.DevicePara(ParaNames.FilterCycle).Value - Device.DevicePara(ParaNames.FilterCycle).Min) / Device.DevicePara(ParaNames.FilterCycle).VStep
			Frm.CboFilterD.ForeColor = Color.Black
			' The configured interval label is written only in ServiceMode 0; in other modes only
			' the combo shows it. Format "0" rounds to whole hours, so Value 127 with Convert 10
			' shows "13 h".
			If ServiceMode = 0 Then
				Frm.LblFilterDValue.Text = CStr(Format(Device.DevicePara(ParaNames.FilterCycle).Value / Device.DevicePara(ParaNames.FilterCycle).Convert, "0") & " h")
				Frm.LblFilterDValue.ForeColor = Color.Black
			End If


			Frm.CboBlowerD.SelectedIndex = (Device.DevicePara(ParaNames.BlowerCycle).Value - Device.DevicePara(ParaNames.BlowerCycle).Min) / Device.DevicePara(ParaNames.BlowerCycle).VStep
			Frm.CboBlowerD.ForeColor = Color.Black
			If ServiceMode = 0 Then
				Frm.LblBlowerDValue.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerCycle).Value / Device.DevicePara(ParaNames.BlowerCycle).Convert, "0") & " h")
				Frm.LblBlowerDValue.ForeColor = Color.Black
			End If

			' ServiceMode 2 writes a bare one-decimal number into a text box; every other mode
			' writes the label with " h".
			If ServiceMode = 2 Then
				Frm.TxtFilterAge.Text = CStr(Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0"))
				Frm.TxtFilterAge.ForeColor = Color.Black
			Else
				Frm.LblFilterAgeValue.Text = CStr(Format(Device.DevicePara(ParaNames.FilterTime).Value / Device.DevicePara(ParaNames.FilterTime).Convert, "0.0") & " h")
				Frm.LblFilterAgeValue.ForeColor = Color.Black
			End If

			' Modes 0 and 1 both fill the label; any other mode fills the text box without a unit.
			If ServiceMode = 0 Then
				With Frm.LblStandbyValue
					.Text = CStr(Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h")
					.ForeColor = Color.Black
				End With
			ElseIf ServiceMode = 1 Then
				Frm.LblStandbyValue.Text = CStr(Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0") & " h")
				Frm.LblStandbyValue.ForeColor = Color.Black
			Else
				With Frm.TxtStandby
					.Text = CStr(Format(Device.DevicePara(ParaNames.StandByTime).Value / Device.DevicePara(ParaNames.StandByTime).Convert, "0.0"))
					.ForeColor = Color.Black
				End With
			End If
			If ServiceMode = 0 Then
				Frm.LblBlowerRValue.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h")
				Frm.LblBlowerRValue.ForeColor = Color.Black
			ElseIf ServiceMode = 1 Then
				Frm.LblBlowerRValue.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0") & " h")
				Frm.LblBlowerRValue.ForeColor = Color.Black
			Else
				Frm.TxtBlowerR.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerTime).Value / Device.DevicePara(ParaNames.BlowerTime).Convert, "0.0"))
				Frm.TxtBlowerR.ForeColor = Color.Black
			End If
			' Therapy time is written only for modes 0, 1 and 2; any other mode leaves both
			' controls untouched.
			If ServiceMode = 0 Then
				Frm.LblTherapyValue.Text = CStr(Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h")
				Frm.LblTherapyValue.ForeColor = Color.Black
			ElseIf ServiceMode = 1 Then
				Frm.LblTherapyValue.Text = CStr(Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0") & " h")
				Frm.LblTherapyValue.ForeColor = Color.Black
			ElseIf ServiceMode = 2 Then
				Frm.TxtTherapy.Text = CStr(Format(Device.DevicePara(ParaNames.TherapyTime).Value / Device.DevicePara(ParaNames.TherapyTime).Convert, "0.0"))
				Frm.TxtTherapy.ForeColor = Color.Black
			End If
			' TimeSerial puts the time on 1 January of year 1; for hour 7 and minute 30, adding
			' 1999 years gives 07:30 on 1 January 2000, and only the time of day carries the
			' alarm.
			Dim tmpDate As Date = TimeSerial(Device.DevicePara(ParaNames.AlarmClockHour).Value, Device.DevicePara(ParaNames.AlarmClockMinute).Value, 0)
			tmpDate = DateAdd(DateInterval.Year, 1999, tmpDate)
			Frm.DTPAlarm.Value = tmpDate
			' The enabled state follows the check box as it already stands. This method reads
			' ChkActiveAlarm but never sets its Checked value, only its colour.
			If Frm.ChkActiveAlarm.Checked = True Then
				Frm.DTPAlarm.Enabled = True
			Else
				Frm.DTPAlarm.Enabled = False
			End If
			Frm.ChkActiveAlarm.ForeColor = Color.Black

			' Same index rule as the list built above; this selection is refreshed in every
			' ServiceMode.
			Frm.CboSlumber.SelectedIndex = (Device.DevicePara(ParaNames.AlarmClockSlumber).Value - Device.DevicePara(ParaNames.AlarmClockSlumber).Min) _
												/ Device.DevicePara(ParaNames.AlarmClockSlumber).VStep
			Frm.CboSlumber.ForeColor = Color.Black
			If Frm.ChkActiveAlarm.Checked = True Then
				Frm.CboSlumber.Enabled = True
			Else
				Frm.CboSlumber.Enabled = False
			End If

			' Mode 1 shows the service and real times as labels. Every other mode, 0 included,
			' writes them to text boxes and also selects the display-option and standby combos, so
			' those selections are not refreshed in mode 1.
			If ServiceMode = 1 Then
				Frm.LblSStandbyValue.Text = CStr(Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0") & " h")
				Frm.LblSStandbyValue.ForeColor = Color.Black
				Frm.LblSBlowerRValue.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0") & " h")
				Frm.LblSBlowerRValue.ForeColor = Color.Black

				Frm.LblIStandbyValue.Text = CStr(Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0") & " h")
				Frm.LblIStandbyValue.ForeColor = Color.Black
				Frm.LblIBlowerRValue.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0") & " h")
				Frm.LblIBlowerRValue.ForeColor = Color.Black
			Else
				Frm.TxtSStandby.Text = CStr(Format(Device.DevicePara(ParaNames.StandByServiceTime).Value / Device.DevicePara(ParaNames.StandByServiceTime).Convert, "0.0"))
				Frm.TxtSStandby.ForeColor = Color.Black
				Frm.TxtSBlowerR.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerServiceTime).Value / Device.DevicePara(ParaNames.BlowerServiceTime).Convert, "0.0"))
				Frm.TxtSBlowerR.ForeColor = Color.Black

				Frm.CboDIntro.SelectedIndex = (Device.DevicePara(ParaNames.DisplayIntro).Value - Device.DevicePara(ParaNames.DisplayIntro).Min) _
														/ Device.DevicePara(ParaNames.DisplayIntro).VStep
				Frm.CboDIntro.ForeColor = Color.Black
				Frm.CboDSVersion.SelectedIndex = (Device.DevicePara(ParaNames.DisplaySWVersion).Value - Device.DevicePara(ParaNames.DisplaySWVersion).Min) _
										/ Device.DevicePara(ParaNames.DisplaySWVersion).VStep
				Frm.CboDSVersion.ForeColor = Color.Black
				Frm.CboDTherapy.SelectedIndex = (Device.DevicePara(ParaNames.DisplayTherapy).Value - Device.DevicePara(ParaNames.DisplayTherapy).Min) _
											/ Device.DevicePara(ParaNames.DisplayTherapy).VStep
				Frm.CboDTherapy.ForeColor = Color.Black
				Frm.CboMC.SelectedIndex = (Device.DevicePara(ParaNames.EEPROMStorage).Value - Device.DevicePara(ParaNames.EEPROMStorage).Min) _
													/ Device.DevicePara(ParaNames.EEPROMStorage).VStep
				Frm.CboMC.ForeColor = Color.Black

				Frm.CboPCancel.SelectedIndex = (Device.DevicePara(ParaNames.DisplayParameter).Value - Device.DevicePara(ParaNames.DisplayParameter).Min) _
																	/ Device.DevicePara(ParaNames.DisplayParameter).VStep
				Frm.CboPCancel.ForeColor = Color.Black
				'Standby-Zeit
				Frm.CboIStandbyD.SelectedIndex = (Device.DevicePara(ParaNames.StandByCycle).Value - Device.DevicePara(ParaNames.StandByCycle).Min) _
																				/ Device.DevicePara(ParaNames.StandByCycle).VStep
				Frm.CboIStandbyD.ForeColor = Color.Black

				Frm.TxtIStandby.Text = CStr(Format(Device.DevicePara(ParaNames.StandByRealTime).Value / Device.DevicePara(ParaNames.StandByRealTime).Convert, "0.0"))
				Frm.TxtIStandby.ForeColor = Color.Black
				Frm.TxtIBlowerR.Text = CStr(Format(Device.DevicePara(ParaNames.BlowerRealTime).Value / Device.DevicePara(ParaNames.BlowerRealTime).Convert, "0.0"))
				Frm.TxtIBlowerR.ForeColor = Color.Black

				' Left and Right each take up to 16 characters of the same string. A 32-character
				' value splits into a serial half and a controller half. A value of 16 characters
				' or fewer appears whole in both boxes, and characters past the 32nd appear in
				' neither.
				Frm.TxtSN.Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
				Frm.TxtSN.ForeColor = Color.Black
				Frm.TxtController.Text = Trim(Right(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
				Frm.TxtController.ForeColor = Color.Black

			End If
			If ServiceMode = 1 Then
                Dim wrongSN As Boolean = False
                Dim SerialNumberToCheck As String = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
				' The panel box is filled only when isSerialNumberValid returns False for the
				' first 16 characters; otherwise it keeps its previous text.
				wrongSN = devicedef.RCIParameterDefinition.isSerialNumberValid(SerialNumberToCheck)
				If wrongSN = False Then
					Frm.TxtSNPnl.Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 16))
					Frm.TxtSNPnl.ForeColor = Color.Black
				End If
			End If
			' CBool maps any nonzero parameter value to checked and zero to unchecked; this runs
			' in every mode.
			Frm.ChkMenuActive.Checked = CBool(Device.DevicePara(ParaNames.MenuTypeChangeBlocked).Value)
            Frm.ChkMenuActive.ForeColor = Color.Black

        Catch ex As Exception
			' The exception is shown, and the form keeps whatever was written before the failing
			' step.
			ErrorMessage("WriteValuesOfForm(FrmTimesCounters), " & ex.ToString, "AutoTREND")
		End Try
	End Function
	
End Class
