' Runs the end check on the connected device and refreshes the end-check form. DoEndcheck reads
' the option checkboxes on Deklarationen.prFrmEndcheck and either only clears the device memory or
' builds a full parameter set. That set gets factory defaults, zeroed counters, language, serial
' and intro choices plus a clock stamp, and is sent through the shared PortCommunication. It then
' reads the parameters back and compares them with a snapshot taken before sending.
' EndcheckUpdateDisplayData fills that same form from Device.DevicePara, so it reflects the values
' DoEndcheck left behind. Both work on shared state in Deklarationen and Device rather than on
' arguments.
Option Explicit On 

Imports System.Windows.Forms
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class MonoLevel
    Inherits ObdeRa.Device


    ' Beschreibung: Endcheck-Daten senden.
    ' übernimmt: -
    ' liefert:   -

    Public Overridable Function DoEndcheck() As Boolean

        ' Returns True after a completed run (memory-only or full). It returns False when no
        ' option is ticked, when sending fails and after any exception; the main and end-check
        ' forms are re-enabled on each of the last two paths.
        Try
            ' lokale Variablen
            Dim intN As Integer '                                       ' Schleifenzähler
            Dim intSentRead As Integer '                                ' Rückgabewert vom Senden bzw. Lesen
            Dim intYear As Integer '                                    ' Variablen zum Datum kodieren
            Dim bytTemp() As Byte '                                     ' temporäres Array zur Bearbeitung von Teilarrays
            Dim intI As Integer '                                       ' In Schleife verwendeter Zähler
            Dim objTempData() As Object '                               ' temporäres Array zu alten Parametern von Callypso
            Dim bolMisMatched As Boolean '                              ' Flag zur Abweichung der Parameter
            Dim bolError As Boolean '                                   ' Flag kein Fehler bisher
            Dim bolReadEndcheck As Boolean '                            ' Endcheckparameter lesen
            Dim bolWrite As Boolean '                                   ' Endcheckparameter schreiben
            ' These flags record whether the serial number or mode was changed and confirmed by
            ' the read-back, and are passed to updateCurrentDeviceData.
            Dim bolSerialNoChanged As Boolean = False
            Dim bolModeChanged As Boolean = False
            Dim ProgBarText As String, CancelText As String, Info As String
            Dim ProgMax As Integer
            Dim ProgUseStartStop As Boolean

            DoEndcheck = False
            bolWrite = False
            bolReadEndcheck = False
            ' The Memory option alone selects the write-only path; any other ticked option selects
            ' the full read path and cancels bolWrite. Example: Memory plus Para ticked gives
            ' bolReadEndcheck = True and bolWrite = False.
            With Deklarationen.prFrmEndcheck
                For intN = 0 To UBound(.EndcheckOptions)
                    If intN = EndcheckSteps.Memory And .EndcheckOptions(intN) = True Then
                        bolWrite = True
                    ElseIf .EndcheckOptions(intN) = True Then
                        bolReadEndcheck = True
                    End If
                Next intN
                If bolReadEndcheck Then
                    bolWrite = False
                End If
            End With
            ' With no option ticked nothing is touched and the result stays False.
            If Not bolReadEndcheck And Not bolWrite Then
                Exit Function
            End If

            ' Both forms are locked so the user cannot start other actions while the device is
            ' busy.
            Deklarationen.PRFrmMain.Enabled = False
            Deklarationen.prFrmEndcheck.Enabled = False
            If bolWrite Then
                Deklarationen.prDeviceHandle.DeleteMemory()
            ElseIf Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True Then
                Deklarationen.prDeviceHandle.DeleteMemory()
                System.Threading.Thread.Sleep(8000)
            End If
            If bolReadEndcheck Then
                ' Parameter an Dosis senden:
                ProgBarText = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 36, "Data export")
                Info = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 37, "Sending Parameters")
                CancelText = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.BtnLng, 3, "Cancel")
                ' The progress view is set up for five steps without start/stop control.
                ProgMax = 5
                ProgUseStartStop = False
                Deklarationen.PRFrmMain.TryToInitProgressView(ProgBarText, Info, ProgMax, CancelText, ProgUseStartStop)
                Deklarationen.PRFrmMain.TryToShowProgressView()

                ' Parameter zusammenstellen und alte Parameter merken
                IniParaSend(79)
                ' Each parameter flagged Factory is reset to its default and marked Changed, so it
                ' takes part in the later comparison.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
                    For intN = 0 To UBound(Device.DevicePara)
                        With Device.DevicePara(intN)
                            If .Factory Then
                                .Changed = True
                                .Value = .Def
                            End If
                        End With
                    Next intN
                End If

                ' When counters are reset they are zeroed and marked Changed. Otherwise they are
                ' restored to their saved values and unmarked, so the read-back check ignores
                ' them.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) Then
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = 0
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Changed = True
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = 0
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Changed = True
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = 0
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Changed = True
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = 0
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Changed = True
                Else
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Value = Device.DevicePara(Deklarationen.ParaNames.FilterTime).Saved
                    Device.DevicePara(Deklarationen.ParaNames.FilterTime).Changed = False
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Value = Device.DevicePara(Deklarationen.ParaNames.StandByTime).Saved
                    Device.DevicePara(Deklarationen.ParaNames.StandByTime).Changed = False
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Value = Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Saved
                    Device.DevicePara(Deklarationen.ParaNames.BlowerTime).Changed = False
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Value = Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Saved
                    Device.DevicePara(Deklarationen.ParaNames.TherapyTime).Changed = False
                End If

                ' The language index comes from the form's saved selection. TxtOffset is set from
                ' it but is not marked Changed and is skipped in the comparison.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = True Then
                    Device.DevicePara(Deklarationen.ParaNames.Language).Changed = True
                    Device.DevicePara(Deklarationen.ParaNames.Language).Value = Deklarationen.prFrmEndcheck.SavedLanguageIndex

                    If Device.DevicePara(Deklarationen.ParaNames.Language).Value = 1 Then
                        Device.DevicePara(Deklarationen.ParaNames.TxtOffset).Value = 248
                    Else
                        Device.DevicePara(Deklarationen.ParaNames.TxtOffset).Value = 242
                    End If
                End If
                ' Serial number and intro text keep their saved values unless their options are
                ' ticked, so unticked fields are not checked after the read-back.
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = False Then
                    Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Changed = False
                    Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value = Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Saved
                End If
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = False Then
                    Device.DevicePara(Deklarationen.ParaNames.IntroText).Changed = False
                    Device.DevicePara(Deklarationen.ParaNames.IntroText).Value = Device.DevicePara(Deklarationen.ParaNames.IntroText).Saved
                End If

                ' Parameter in Tabelle ablegen
                WriteParaSend()

                ' Parameter in die Tabelle eintragen - für Endcheck immer
                For intN = 0 To 79
                    ' Copies ParaSend(0..79) into the parameter table at offsets 16..95 (&H10 =
                    ' 16). This happens before the service parameters and clock fields are written
                    ' into ParaSend.
                    Deklarationen.DeviceParameterData(intN + &H10) = Deklarationen.ParaSend(intN)
                Next intN

                'Service-Parameter einstellen:
                WriteServiceParaSend()
                ' Now is read once so all clock fields describe the same instant, even if a minute
                ' or day boundary passes while they are encoded.
                Dim dtNow As Date = Now
                '08. Minuten
                Deklarationen.ParaSend(16) = Val("&H" & Minute(dtNow))
                '07. Stunden
                Deklarationen.ParaSend(15) = Val("&H" & Hour(dtNow))
                '09. Wochentag
                Deklarationen.ParaSend(17) = dtNow.DayOfWeek
                If Deklarationen.ParaSend(17) = 0 Then
                    Deklarationen.ParaSend(17) = 7
                End If
                ' Each clock field is packed as BCD: the decimal digits are read back as hex.
                ' Example: 14:37 gives "&H37" = 55 for minutes and "&H14" = 20 for hours.
                ' DayOfWeek Sunday (0) is remapped to 7, so weekdays run 1..7.
                Deklarationen.ParaSend(17) = Val("&H" & Deklarationen.ParaSend(17))
                '10. Tag
                Deklarationen.ParaSend(18) = Val("&H" & DateAndTime.Day(dtNow))
                '11. Monat
                Deklarationen.ParaSend(19) = Val("&H" & Month(dtNow))
                '12. Jahr
                intYear = Year(dtNow)
                ' Only the last two digits of the year are kept. Example: year 2024 gives 24,
                ' which is stored as &H24 = 36.
                intYear = intYear Mod 100
                Deklarationen.ParaSend(20) = Val("&H" & intYear)

                ' Crystal-Control Bit 4 setzen
                bytTemp = Deklarationen.ParaSend
                ' Arrays are reference types, so bytTemp is the same array as ParaSend and these
                ' additions reach the data sent below. Byte 12 gets 0x10 added, and another 0x20
                ' when Memory is ticked.
                bytTemp(12) += &H10
                If Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True Then
                    bytTemp(12) += &H20
                End If

                ' alte Parameter holen
                ReDim objTempData(UBound(Device.DevicePara))
                ' Snapshot of every parameter value before sending; the read-back is compared
                ' against it.
                For intI = 0 To UBound(Device.DevicePara)
                    objTempData(intI) = Device.DevicePara(intI).Value
                Next intI

                ' Parameter an Dosis senden
                intSentRead = ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.WriteData(65, Deklarationen.ParaSend)
                bolError = False
                ' A nonzero result from WriteData is a failure code. It is shown to the user, the
                ' forms are unlocked and the function exits with False before any read-back.
                If intSentRead <> 0 Then
                    MsgBox(Deklarationen.PRFrmMain.IniLng(4) & intSentRead & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    Deklarationen.PRFrmMain.Enabled = True
                    Deklarationen.prFrmEndcheck.Enabled = True
                    Deklarationen.prFrmEndcheck.Activate()
                    Exit Function
                End If

                Info = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 38, "Checking Parameters")
                ChangeProgressComment(Info)
                ' Parameter an Dosis senden - ENDE
                If (ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.ID.Equals(AcceptedDevices.CALYPSO) Or _
                    ObdeRa.devicelog.DeviceModel.getInstance.CurrentDevice.ID.Equals(AcceptedDevices.TRENDLIFE)) Then
                    System.Threading.Thread.Sleep(5000)
                Else
                    System.Threading.Thread.Sleep(500)
                End If

                ' ' Parameter lesen
                If ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, (Bound + 1)) <> 0 Then
                    ' A failed read reports code 1070 and sets bolError, which skips the table
                    ' update and the comparison below.
                    If Not bolError Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1070" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    bolError = True
                End If
                ' Parameter in die Tabelle eintragen
                If Not bolError Then
                    ' The read-back data replaces the whole parameter table, including the part
                    ' filled before sending.
                    Deklarationen.DeviceParameterData = ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.Data
                    ' auswerten und auf Korrektheit überprüfen
                    WriteDeviceParameters(0, ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.Data)
                    ' A failed plausibility check reports code 1060 but does not stop the
                    ' comparison.
                    If Not PlausibilityPara() Then
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbCrLf & Deklarationen.PRFrmMain.IniLng(34) & vbCrLf & Deklarationen.PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    ' Vergleich
                    For intI = 0 To UBound(objTempData)
                        ' Only parameters marked Changed are compared, and TxtOffset is always
                        ' skipped. A match clears Changed and, for serial number or mode, sets the
                        ' flag passed to the main form.
                        If Device.DevicePara(intI).Changed = True And Not intI = ParaNames.TxtOffset Then
                            If Device.DevicePara(intI).Value = objTempData(intI) Then
                                If intI = ParaNames.SerialNumber Then
                                    bolSerialNoChanged = True
                                End If
                                If intI = ParaNames.Mode Then
                                    bolModeChanged = True
                                End If
                                Device.DevicePara(intI).Changed = False
                            ElseIf intI = ParaNames.IntroText Then
                                ' intro text manipulated?
                                If InStr(CStr(Device.DevicePara(intI).Value), "SydaRia", CompareMethod.Text) = 0 Then
                                    bolMisMatched = True
                                    Device.DevicePara(intI).Changed = True
                                Else
                                    Device.DevicePara(intI).Changed = False
                                End If
                            Else
                                ' Any other difference counts as a mismatch, and Changed stays
                                ' True on that parameter.
                                bolMisMatched = True
                                Device.DevicePara(intI).Changed = True
                            End If
                        ElseIf Device.DevicePara(intI).Changed = True And Not intI = ParaNames.TxtOffset Then
                            If Device.DevicePara(intI).Value = objTempData(intI) Then
                                Device.DevicePara(intI).Changed = False
                            Else
                                If intI = ParaNames.IntroText Then
                                    If InStr(CStr(Device.DevicePara(intI).Value), "SydaRia", CompareMethod.Text) = 0 Then
                                        bolMisMatched = True
                                        Device.DevicePara(intI).Changed = True
                                    Else
                                        Device.DevicePara(intI).Changed = False
                                    End If
                                Else
                                    bolMisMatched = True
                                    Device.DevicePara(intI).Changed = True
                                End If
                            End If
                        End If
                    Next intI
                    '!!! auf fehlerhafte Parameter hinweisen und lesefelder beenden!!!
                    If bolMisMatched Then
                        ' One message with code 1080 covers all mismatched parameters, however
                        ' many there are.
                        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & "1080" & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    ' Werte in Hauptformular übertragen
                    Deklarationen.PRFrmMain.updateCurrentDeviceData(bolSerialNoChanged, bolModeChanged)
                End If
                ' Marking the settings form uninitialized before WriteValuesOfView makes it take
                ' the new values rather than keep its old state.
                bolMisMatched = False
                If Not Deklarationen.prFrmSettings Is Nothing Then
                    Deklarationen.prFrmSettings.IsInitialized = False
                End If

                ' ***** neu Handbuch 5 - Inbetriebnahme Calypso - Schritt 4 *****
                'Masken updaten
                Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
                ' The patient, settings and times/counters views are rewritten after every read
                ' path, whether or not the read-back succeeded.
                Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)

                'Check Factory Mode reset parameters
                Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)
            End If

            ' Reached by both the memory-only path and the full read path; the end-check form is
            ' re-activated so the user can continue there.
            Deklarationen.PRFrmMain.Enabled = True
            Deklarationen.prFrmEndcheck.Enabled = True
            Deklarationen.prFrmEndcheck.Activate()
            DoEndcheck = True

        Catch ex As Exception

            ' execptionlogging
            log.[Error]("error in Method DoEndcheck", ex)

            ' On any exception the forms are unlocked the same way as on the normal exit, so the
            ' UI never stays disabled.
            Deklarationen.PRFrmMain.Enabled = True
            Deklarationen.prFrmEndcheck.Enabled = True
            Deklarationen.prFrmEndcheck.Activate()

            ' After an exception the result is False, as after the two early exits.
            DoEndcheck = False

        End Try


    End Function


    ' Beschreibung: Endcheck-Daten ausgeben.
    ' übernimmt: -
    ' liefert:   -

    Public Overridable Function EndcheckUpdateDisplayData()

        ' lokale Variablen
        Dim intN As Integer '                                       ' Schleifenzähler
        ' Function has no declared return type and assigns no result, so callers always get
        ' Nothing.
        Dim strTemp As String '                                     ' String zur Bearbeitung der Steuerzeichen
        Dim strTemp2 As String '                                    ' String zur Bearbeitung der Steuerzeichen

        Try

            With Deklarationen.prFrmEndcheck.CboLanguage
                ' Language ausgeben
                .Items.Clear()
                ' Two language entries are offered only when the device handle's type name starts
                ' with neither "Calypso" nor "TRENDlife". The current Language value is used
                ' directly as the list index, so it must be 0 or 1.
                If Not (Deklarationen.prDeviceHandle.GetType().Name Like "Calypso*" Or Deklarationen.prDeviceHandle.GetType().Name Like "TRENDlife*") Then
                    .Items.Add(Deklarationen.PRFrmMain.LngLng(0))
                    .Items.Add(Deklarationen.PRFrmMain.LngLng(1))
                    .SelectedIndex = Device.DevicePara(Deklarationen.ParaNames.Language).Value
                End If
            End With

            With Deklarationen.prFrmEndcheck
                ' The language panel is usable only for software versions from 4 up to below 4.7.
                ' Outside that range the option is unticked and the list emptied, so DoEndcheck
                ' never sends a language change.
                If PrSWVersion < 4.7F And PrSWVersion >= 4 Then
                    .PnlLanguage.Enabled = True
                Else
                    .ChkLanguage.Checked = False
                    .PnlLanguage.Enabled = False
                    Deklarationen.prFrmEndcheck.CboLanguage.Items.Clear()
                End If
            End With
            ' For these device types the Memory option is forced off and disabled, so DoEndcheck
            ' cannot take its memory-clearing path from this form.
            If Deklarationen.prDeviceHandle.GetType().Name Like "Calypso*" Or Deklarationen.prDeviceHandle.GetType().Name Like "TRENDlife*" Then
                Deklarationen.prFrmEndcheck.ChkMemory.Checked = False
                Deklarationen.prFrmEndcheck.PnlMemory.Enabled = False
            End If
            ' Text-Seriennummer auf 8 Ziffern erweitern
            With Deklarationen.prFrmEndcheck
                .TxtSerial1.MaxLength = 8
                .TxtSerial2.MaxLength = 8
                ' Only the first 8 characters of the serial number are shown, with surrounding
                ' spaces trimmed; the second serial field is cleared and locked.
                .TxtSerial1.Text = Trim(Left(Device.DevicePara(ParaNames.SerialNumber).Value, 8))
                .TxtSerial2.Text = ""
                .TxtSerial2.Enabled = False
                ' The intro text is split into two lines of up to 16 characters each, with
                ' trailing spaces dropped. Example: a 20-character text puts characters 1–16 in
                ' TxtIntro1 and characters 17–20 in TxtIntro2; characters beyond 32 are not shown.
                If Len(Device.DevicePara(ParaNames.IntroText).Value) > 16 Then
                    strTemp = Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                    strTemp = strTemp.TrimEnd(" ")
                    .TxtIntro1.Text = strTemp
                    strTemp2 = Mid(Device.DevicePara(ParaNames.IntroText).Value, 17, 16)
                    strTemp2 = strTemp2.TrimEnd(" ")
                    .TxtIntro2.Text = strTemp2
                ElseIf Len(Device.DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    strTemp = Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                    strTemp = strTemp.TrimEnd(" ")
                    .TxtIntro1.Text = strTemp
                    .TxtIntro2.Text = ""
                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If
                .CboIntroText.Items.Clear()
                ' Indices 0–17 hold "Intro1" to "Intro18". The entry from DeviceLng(32) lands at
                ' index 18, which is preselected.
                For intN = 1 To 18
                    .CboIntroText.Items.Add("Intro" & intN)
                Next intN
                .CboIntroText.Items.Add(Deklarationen.PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18
                ' All fields are reset to black, clearing any earlier colouring.
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black
            End With

        Catch ex As Exception

            ' Errors here are shown only when Debugvar is set; otherwise they are silently
            ' ignored.
            If Debugvar Then
                ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString, "MonoLevel.vb")
            End If

        End Try

    End Function

End Class
