' Part of the FlexTREND1700 device class that moves parameters between the connected unit and the
' program's parameter arrays. WriteDeviceParameters decodes a raw parameter byte block into
' DevicePara and then copies every Value into Saved. IsAllChangesSaved later scans the Changed
' flags of DevicePara and PatientPara and walks the user through sending or saving whatever is
' still pending. CheckDevicePower makes a single ReadData request and reads bits from the third
' reply byte. All three catch exceptions and report them through ErrorMessage only when Debugvar
' is set.
Imports System.Security.Permissions


Imports Microsoft.Win32
Imports System.ComponentModel.Design.Serialization

Imports ObdeRa.devicelog

Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicebus


Partial Public Class FlexTREND1700
    Inherits Device

    ''' <summary>
    ''' Returns False only when the user picks Cancel in the first prompt; every other path, an
    ''' exception included, keeps the True set at the start. Both scans sort pending changes into
    ''' five flags before any dialog appears, so each category is prompted at most once.
    ''' </summary>
    Public Overridable Function IsAllChangesSaved() As Boolean
        Try
            Dim pat_err As Boolean
            Dim pat_save_err As Boolean
            Dim dev_err As Boolean
            Dim sw_err As Boolean
            Dim serv_err_dev As Boolean
            Dim index As Long
            Dim Antwort As Long
            pat_err = False
            pat_save_err = False
            sw_err = False
            dev_err = False
            serv_err_dev = False
            IsAllChangesSaved = True
            ' A patient parameter counts as changed only when Changed is exactly 1. The firmware
            ' version picks the flag: at 1.502 or later it is pat_err, below that sw_err, so for
            ' one device only one of the two can be set.
            For index = 0 To UBound(PatientPara)
                If PatientPara(index).Changed = 1 Then
                    If PrSWVersion >= 1.502F Then
                        pat_err = True 'Benutzer in den Patientendaten angepasst -> speichern im FT1700 ab SW 1.502
                    Else
                        sw_err = True  'Software in den Patientendaten angepasst -> speichern im FT1700 ab SW 1.502
                    End If
                End If
            Next
            ' With firmware below 1.502 and PatDataSave False, a save of the patient data to file
            ' is still owed; the final prompt block handles this flag.
            If PatDataSave = False And PrSWVersion < 1.502F Then pat_save_err = True 'ab Version 1.502 können die Patientendaten im FT1700 nicht mehr gespeichert werden
            For index = 0 To UBound(DevicePara)
                If DevicePara(index).Changed = 1 Then


                    ' And binds tighter than Or, so this reads as three ranges: indices 19-23,
                    ' 27-34 and 39-46 are service parameters, and every other changed index is an
                    ' ordinary device parameter. Example: index 30 sets serv_err_dev, index 24
                    ' sets dev_err.
                    If index > 18 And index < 24 Or index > 26 And index < 35 Or index > 38 And index < 47 Then
                        serv_err_dev = True 'Servive Parameter
                    Else
                        dev_err = True
                    End If
                End If
            Next
            ' When offline, the send prompts and the sw_err prompt are skipped, and only the
            ' file-save prompt at the end can appear.
            If Online Then
                If pat_save_err Or pat_err Or sw_err Or dev_err Or serv_err_dev Then

                    ' The style ORs AbortRetryIgnore (2) with OkCancel (1), giving 3, the
                    ' YesNoCancel button set, so the replies checked below are Yes (6), No (7) and
                    ' Cancel (2).
                    Antwort = MsgBox(PRFrmMain.IniLng(50) & vbNewLine & PRFrmMain.IniLng(51), MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, ProgName)
                    Select Case Antwort

                        ' On Yes each pending category gets its own view and confirmation, in the
                        ' order device, service, patient; declining one still moves on to the
                        ' next. The case then leaves the Select, so the sw_err and file-save steps
                        ' below still run.
                        Case 6 'Yes

                            If dev_err Then
                                SelectView(MainViews.ParameterSettings)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    Me.SendParametersClicked()
                                End If

                            End If
                            If serv_err_dev Then
                                SelectView(MainViews.TimesAndCounters)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    SendServiceParametersClicked()
                                End If
                            End If
                            If pat_err Then
                                SelectView(MainViews.Patient)
                                If MsgBox(PRFrmMain.IniLng(52) & vbNewLine & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                    AcceptPatientDataClicked()
                                End If
                            End If
                        ' No leaves at once with True, which also skips the sw_err prompt and the
                        ' file-save prompt.
                        Case 7 'No
                            IsAllChangesSaved = True
                            Exit Function
                        ' Cancel is the only path that returns False, telling the caller that
                        ' unsaved changes remain.
                        Case 2 'Cancel
                            IsAllChangesSaved = False
                            Exit Function
                    End Select

                End If
                ' After the patient data are accepted, pat_save_err is raised so that the
                ' file-save prompt below follows straight away.
                If sw_err Then 'software error > muss einzeln behandelt werden wg. retry
                    SelectView(MainViews.Patient)
                    If MsgBox(PRFrmMain.IniLng(54) & vbNewLine & PRFrmMain.IniLng(55), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                        AcceptPatientDataClicked()
                        pat_save_err = True
                    End If
                End If
            End If
            ' Runs both online and offline. Saving to file is refused while the regular requester
            ' runs in realtime mode; otherwise Save As is used when no file is open and Save when
            ' one is.
            If pat_save_err Then
                If MsgBox(PRFrmMain.IniLng(56) & vbNewLine & PRFrmMain.IniLng(57), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    SelectView(MainViews.Patient)
                    If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                        If Not FileOpened Then
                            PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)
                        Else
                            PRFrmMain.MnuSave_Click(Nothing, Nothing)
                        End If
                    Else
                        MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
                    End If


                End If

            End If
        Catch e As Exception
            ' The return value is already True here, so a failure anywhere in the dialogs reports
            ' all changes as saved.
            If Debugvar = True Then ErrorMessage("IsAllChangesSaved, " & e.ToString, "AutoCPAP")
        End Try
    End Function
    ''' <summary>
    ''' Returns 1 when any of bits 2 to 5 of the third reply byte is set and 0 when none is. It
    ''' returns -1 when ReadData does not return 0 or when an exception occurs.
    ''' </summary>
    Public Function CheckDevicePower() As Integer

        Dim DeviceStatus(7) As Byte

        Dim i As Integer

        Try

            ' Request 64 is sent with the empty subcommand; a result of 0 means the reply in Data
            ' can be used.
            Dim Erfolg As Integer = DeviceModel.getInstance().PortCommunication.ReadData(64, RCISubCommand.EMPTY_COMMAND)

            Dim Antwort() As Byte = DeviceModel.getInstance().PortCommunication.Data

            If Erfolg = 0 Then
                ' Splits Antwort(2) into bits, least significant first, by taking the remainder by
                ' 2 and then halving. Example: 20 gives bits 0,0,1,0,1,0,0,0, so bits 2 and 4 are
                ' set and the result is 1. A value of 3 sets only bits 0 and 1 and yields 0. The
                ' byte is divided down to zero along the way.
                For i = 0 To 7
                    DeviceStatus(i) = Antwort(2) Mod 2
                    Antwort(2) = Antwort(2) \ 2
                Next i

                If DeviceStatus(2) = 1 Or DeviceStatus(3) = 1 Or DeviceStatus(4) = 1 Or DeviceStatus(5) = 1 Then
                    Return 1
                Else
                    Return 0
                End If
            Else
                Return -1
            End If

        Catch e As Exception
            If Debugvar Then ErrorMessage("CheckDevicePower, " & e.ToString, "AutoTREND.vb")
            Return -1
        End Try


    End Function
    ''' <summary>
    ''' Decodes the parameter block read from the device into DevicePara at fixed offsets. The array
    ''' must hold at least 165 bytes, since index 164 is read. A shorter array throws, and the catch
    ''' leaves the fields decoded so far updated and the Saved copies untouched. When werks is 99,
    ''' the total times, service times and intro text are not read and keep their earlier Value.
    ''' </summary>
    Public Function WriteDeviceParameters(ByVal werks As Integer, ByVal ParameterRawData() As Byte)

        Dim IntroOut As String
        Dim Wert() As Byte
        Dim Wert2 As Integer
        Dim Laenge As Integer

        Try
            Wert = ParameterRawData

            ' Byte 4, between hour and day, is not read.
            DevicePara(ParaNames.TimeSecond).Value = Wert(1)                     'Sekunde aktuelle Zeit
            DevicePara(ParaNames.TimeMinute).Value = Wert(2)                     'Minute aktuelle Zeit
            DevicePara(ParaNames.TimeHour).Value = Wert(3)                    'Stunde aktuelle Zeit
            DevicePara(ParaNames.DateDay).Value = Wert(5)                     'Tag
            DevicePara(ParaNames.DateMonth).Value = Wert(6)                   'Monat
            DevicePara(ParaNames.DateYear).Value = Wert(7)                    'Jahr
            ' The counter reset and updateTime come only after the six time and date fields are
            ' stored; the form's timer restarts only while online.
            prFrmTimesCounters.TotalSecondCounter = 0
            DeviceModel.getInstance().CurrentDevice.updateTime()
            If Online Then prFrmTimesCounters.TimerNow.Enabled = True
            DevicePara(ParaNames.Language).Value = Wert(8)                    'Language
            DevicePara(ParaNames.Mode).Value = Wert(9)                       'Mode Setting
            DevicePara(ParaNames.AutoState).Value = Wert(10)
            DevicePara(ParaNames.MaskTestTime).Value = Wert(11)               'MaskTestTime
            DevicePara(ParaNames.SoftStartTime).Value = Wert(12)              'SoftStartTime
            DevicePara(ParaNames.HeatingStep).Value = Wert(13)               'Schritte der Heizung
            DevicePara(ParaNames.LCD).Value = Wert(14)
            DevicePara(ParaNames.BlowerState).Value = Wert(15)                'Blower enabled?
            DevicePara(ParaNames.DisplayIntro).Value = Wert(16)                'Begrüßungstext
            DevicePara(ParaNames.DisplaySWVersion).Value = Wert(17)           'Anzeige der Software Version
            DevicePara(ParaNames.DisplayTherapy).Value = Wert(18)
            DevicePara(ParaNames.EEPROMStorage).Value = Wert(19)
            DevicePara(ParaNames.DisplayParameter).Value = Wert(20)
            DevicePara(ParaNames.AutoTime).Value = Wert(21)                       'AutoTime
            ' AutoTime is capped at 10, so a raw 25 is stored as 10.
            If DevicePara(ParaNames.AutoTime).Value > 10 Then
                DevicePara(ParaNames.AutoTime).Value = 10
            End If
            DevicePara(ParaNames.MaskAlarmTime).Value = Wert(22)              'MaskAlarmTime
            DevicePara(ParaNames.AlarmClockSlumber).Value = Wert(23)          'Slumbertime
            DevicePara(ParaNames.PressStep).Value = Wert(24)                  'Schrittweite Druck
            DevicePara(ParaNames.PressCPAP).Value = Wert(26)                  'CPAP Druck
            ' Little-endian 16-bit value: high byte Wert(26) times 256 plus low byte Wert(25).
            ' Example: 3 and 232 give 3*256+232 = 1000. SoftPressCPAP, AutoPress, MaskAlarmPress
            ' and the Flex pressures follow the same pattern.
            DevicePara(ParaNames.PressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value * 256 + Wert(25)
            DevicePara(ParaNames.SoftPressCPAP).Value = Wert(28)              'Druckzunahme
            DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.SoftPressCPAP).Value * 256 + Wert(27)
            ' Pin state and pin code are taken from the whole block by DeviceParameters rather
            ' than from fixed offsets here.
            DevicePara(ParaNames.PinState).Value = DeviceParameters.getPinState(Wert)
            DevicePara(ParaNames.PinCode).Value = DeviceParameters.getPinCode(Wert)
            ' Byte 39 packs two fields: the top bit is the alarm on/off flag and the low seven
            ' bits are the minute. Example: 158 gives 158\128 = 1 (on) and 158 Mod 128 = 30.
            DevicePara(ParaNames.AlarmClockState).Value = Wert(39) \ 128      'Wecker Einstellung Ein/Aus
            DevicePara(ParaNames.AlarmClockMinute).Value = Wert(39) Mod 128      'Wecker Einstellung Minute
            DevicePara(ParaNames.AlarmClockHour).Value = Wert(40)                'Wecker Einstellung Stunde
            DevicePara(ParaNames.AutoPress).Value = Wert(42)                  'Druck bei Auto Einstellung
            DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress).Value * 256 + Wert(41)
            DevicePara(ParaNames.MaskAlarmPress).Value = Wert(44)                   'Masken on/off Einstellung
            DevicePara(ParaNames.MaskAlarmPress).Value = DevicePara(ParaNames.MaskAlarmPress).Value * 256 + Wert(43)
            ' A mask alarm pressure of zero means the alarm is off: the state becomes 0 and the
            ' pressure is replaced by 300. Any nonzero value sets the state to 1 and keeps the
            ' pressure.
            If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
                DevicePara(ParaNames.MaskAlarmState).Value = 0
                DevicePara(ParaNames.MaskAlarmPress).Value = 300
            Else
                DevicePara(ParaNames.MaskAlarmState).Value = 1
            End If

            ' werks 99 skips the five total counters in bytes 45 to 64; the blower and filter
            ' cycles after this block are always read.
            If werks <> 99 Then
                ' Each counter is four bytes, least significant first: b0 + b1*256 + b2*256^2 +
                ' b3*256^3. The ^ operator yields Double, so the sums are computed in floating
                ' point. Example: 16, 39, 0, 0 give 16 + 39*256 = 10000.
                DevicePara(ParaNames.StandByTime).Value = Wert(45)                'StandByTime (Gesamtzeit)
                Wert2 = CInt(Wert(46))
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(47))
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(48))
                DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Value + (Wert2 * 256 ^ 3)

                DevicePara(ParaNames.BlowerTime).Value = Wert(49)                 'BlowerTime (Gesamtzeit)
                Wert2 = CInt(Wert(50))
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(51))
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(52))
                DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Value + (Wert2 * 256 ^ 3)

                DevicePara(ParaNames.TherapyTime).Value = Wert(53)                'TherapyTime (Gesamtzeit)
                Wert2 = CInt(Wert(54))
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(55))
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(56))
                DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Value + (Wert2 * 256 ^ 3)

                DevicePara(ParaNames.FilterTime).Value = Wert(57)                 'FilterTime (Gesamtzeit)
                Wert2 = CInt(Wert(58))
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(59))
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(60))
                DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Value + (Wert2 * 256 ^ 3)

                DevicePara(ParaNames.StandByCycle).Value = Wert(61)              'Stand by Cycle (Anzahl Durchläufe)
                Wert2 = CInt(Wert(62))
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(63))
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(64))
                DevicePara(ParaNames.StandByCycle).Value = DevicePara(ParaNames.StandByCycle).Value + (Wert2 * 256 ^ 3)
            End If

            DevicePara(ParaNames.BlowerCycle).Value = Wert(65)                'Blower Cycle (Anzahl Durchläufe)
            Wert2 = CInt(Wert(66))
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + (Wert2 * 256)
            Wert2 = CInt(Wert(67))
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + (Wert2 * 256 ^ 2)
            Wert2 = CInt(Wert(68))
            DevicePara(ParaNames.BlowerCycle).Value = DevicePara(ParaNames.BlowerCycle).Value + (Wert2 * 256 ^ 3)


            DevicePara(ParaNames.FilterCycle).Value = Wert(69)                'Filter Cycle (Anzahl Durchläufe)
            Wert2 = CInt(Wert(70))
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + (Wert2 * 256)
            Wert2 = CInt(Wert(71))
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + (Wert2 * 256 ^ 2)
            Wert2 = CInt(Wert(72))
            DevicePara(ParaNames.FilterCycle).Value = DevicePara(ParaNames.FilterCycle).Value + (Wert2 * 256 ^ 3)

            If werks <> 99 Then
                ' The service-page times sit in bytes 145 to 152, after the serial number, and are
                ' also skipped when werks is 99.
                DevicePara(ParaNames.StandByServiceTime).Value = Wert(145)              'Stand by Time (Service Page)
                Wert2 = CInt(Wert(146))
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(147))
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(148))
                DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Value + (Wert2 * 256 ^ 3)

                DevicePara(ParaNames.BlowerServiceTime).Value = Wert(149)               'Blower Time (Service Page)
                Wert2 = CInt(Wert(150))
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + (Wert2 * 256)
                Wert2 = CInt(Wert(151))
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + (Wert2 * 256 ^ 2)
                Wert2 = CInt(Wert(152))
                DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Value + (Wert2 * 256 ^ 3)
            End If

            ' ExistingLanguage is read as a four-byte value from bytes 153 to 156, using the same
            ' little-endian sum as the counters.
            DevicePara(ParaNames.ExistingLanguage).Value = Wert(153)            'Existing Language (War in der Service Page Blower Cycle)
            Wert2 = CInt(Wert(154))
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + (Wert2 * 256)
            Wert2 = CInt(Wert(155))
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + (Wert2 * 256 ^ 2)
            Wert2 = CInt(Wert(156))
            DevicePara(ParaNames.ExistingLanguage).Value = DevicePara(ParaNames.ExistingLanguage).Value + (Wert2 * 256 ^ 3)

            ' Both menu settings are taken from the block by initializeRCIParameter instead of
            ' through inline offsets.
            initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, Wert)

            initializeRCIParameter(ParaNames.MenuType, Wert)

            DevicePara(ParaNames.FlexLevel).Value = Wert(158)      ' Freie Bytes (War in der Service Page Existing Language)

            ' The realtime counters sit in bytes 73 to 80 and, unlike the totals, are read even
            ' when werks is 99.
            DevicePara(ParaNames.StandByRealTime).Value = Wert(73)                'StandByRealTime (Gesamtzeit)    '(bis hier hin SW Rel. 1.450)
            Wert2 = CInt(Wert(74))
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + (Wert2 * 256)
            Wert2 = CInt(Wert(75))
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + (Wert2 * 256 ^ 2)
            Wert2 = CInt(Wert(76))
            DevicePara(ParaNames.StandByRealTime).Value = DevicePara(ParaNames.StandByRealTime).Value + (Wert2 * 256 ^ 3)

            DevicePara(ParaNames.BlowerRealTime).Value = Wert(77)                 'BlowerRealTime (Gesamtzeit)
            Wert2 = CInt(Wert(78))
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + (Wert2 * 256)
            Wert2 = CInt(Wert(79))
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + (Wert2 * 256 ^ 2)
            Wert2 = CInt(Wert(80))
            DevicePara(ParaNames.BlowerRealTime).Value = DevicePara(ParaNames.BlowerRealTime).Value + (Wert2 * 256 ^ 3)

            If werks <> 99 Then
                ' The intro text occupies bytes 81 to 112, so it holds at most 32 characters, and
                ' it ends early at the first 0 or 255 byte. The listed device codes map to the
                ' umlauts and sharp s named in the comments, and every other byte is taken as its
                ' character code. Example: bytes 72, 132, 0 give "Hä".
                Laenge = 81
                DevicePara(ParaNames.IntroText).Value = ""
                While Laenge < 113 And Wert(Laenge) <> 0 And Wert(Laenge) <> 255
                    Select Case CLng(Wert(Laenge))
                        Case 132 : IntroOut = CStr(Chr(228))    ' ae 
                        Case 142 : IntroOut = CStr(Chr(196))    'Ae
                        Case 129 : IntroOut = CStr(Chr(252))    'ue
                        Case 154 : IntroOut = CStr(Chr(220))    'Ue
                        Case 148 : IntroOut = CStr(Chr(246))    'oe
                        Case 153 : IntroOut = CStr(Chr(214))    'Oe
                        Case 224 : IntroOut = CStr(Chr(223))    'sz
                        Case Else : IntroOut = CStr(Chr(Wert(Laenge)))
                    End Select
                    DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & IntroOut
                    Laenge = Laenge + 1
                End While
                ' The text's Saved copy is set here as well; the final loop sets it again along
                ' with all the others.
                DevicePara(ParaNames.IntroText).Saved = DevicePara(ParaNames.IntroText).Value
            End If

            ' The serial number is always read and always spans all 32 bytes from 113 to 144.
            ' Bytes of 0 or 255 become spaces instead of ending the string, so trailing padding
            ' turns into spaces.
            DevicePara(ParaNames.SerialNumber).Value = ""
            For Laenge = 113 To 144
                If Wert(Laenge) <> 0 And Wert(Laenge) <> 255 Then
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & Chr(Wert(Laenge))
                Else
                    DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Value & " "
                End If
            Next
            ' The Flex pressure, its soft increase and AutoPress2 sit after the service block at
            ' bytes 159 to 164, with the low byte first in memory.
            DevicePara(ParaNames.PressFlex).Value = Wert(160)                                'Flex Druck
            DevicePara(ParaNames.PressFlex).Value = DevicePara(ParaNames.PressFlex).Value * 256 + Wert(159)
            DevicePara(ParaNames.SoftPressFlex).Value = Wert(162)                            'sanfte Flex Druckzunahmeweite
            DevicePara(ParaNames.SoftPressFlex).Value = DevicePara(ParaNames.SoftPressFlex).Value * 256 + Wert(161)
            DevicePara(ParaNames.AutoPress2).Value = Wert(164)
            DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress2).Value * 256 + Wert(163)
            ' Each parameter's Saved is set to its current Value, making the decoded device state
            ' the reference. Parameters skipped for werks 99 copy whatever Value they already
            ' held.
            For Laenge = 0 To UBound(DevicePara)
                DevicePara(Laenge).Saved = DevicePara(Laenge).Value
            Next

        Catch e As Exception
            ' Errors are shown only in debug mode; otherwise a failed decode passes without
            ' notice.
            If Debugvar = True Then ErrorMessage("WriteDeviceParameters, " & e.ToString, "AutoTREND.vb")
        End Try
    End Function


End Class
