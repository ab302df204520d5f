' Copies device parameters into the end-check form, checks change flags so the user can send or
' save edits, and writes the PC clock into the device's date and time parameters.
' EndcheckUpdateDisplayData reads the serial number and intro text from DevicePara and splits each
' into two 16-character boxes. IsAllChangesSaved sorts the Changed flags of PatientPara and
' DevicePara into groups. When Online, it offers to send each group from its view, then may start
' a file save. WriteDateTimeNow passes each part of one clock reading to SaveParaChanges.
' Exceptions are swallowed and shown only when Debugvar is set.
Imports ObdeRa.services
Imports ObdeRa.devicelog
Imports VB = Microsoft.VisualBasic

Partial Public Class AutoCPAP
    Inherits Device

    '----------------------------------------------------------------------------------------------------------------
    'Description: Update the Endcheck Form
    '----------------------------------------------------------------------------------------------------------------
    Public Overridable Function EndcheckUpdateDisplayData() 'Handle Frm Endcheck Dispayed Data
        Try

            With Deklarationen.prFrmEndcheck
                gui.ViewUtils.initializeLanguageCombo( _
                    .CboLanguage, _
                    getExistingLanguagesList _
                )
            End With

            With Deklarationen.prFrmEndcheck
                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16
                ' Left and Right take 16 characters from opposite ends. A 20-character serial puts
                ' characters 1–16 in the first box and 5–20 in the second, so they overlap. A
                ' serial of 16 or fewer characters appears whole in both boxes.
                .TxtSerial1.Text = Trim(VB.Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                .TxtSerial2.Text = Trim(VB.Right(DevicePara(ParaNames.SerialNumber).Value, 16))

                'Extracting of the 2 parts of the Intro Text
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then 'Intro 1 is the right one
                    ' Longer text is split at 16 characters, with trailing spaces trimmed from
                    ' each half. For a 40-character value, box one gets characters 1–16, box two
                    ' gets 17–32, and 33–40 are not shown.
                    Dim IT1, IT2 As String 'Showing in the Box
                    IT1 = VB.Left(DevicePara(ParaNames.IntroText).Value, 16)
                    IT1 = IT1.TrimEnd(CChar(" "))
                    .TxtIntro1.Text = IT1
                    IT2 = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    IT2 = IT2.TrimEnd(CChar(" "))
                    .TxtIntro2.Text = IT2
                Else
                    ' Text of 16 characters or fewer goes entirely into box one, and box two is
                    ' cleared.
                    If Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                        Dim IT1 As String
                        IT1 = VB.Left(DevicePara(ParaNames.IntroText).Value, 16)
                        IT1 = IT1.TrimEnd(CChar(" "))
                        .TxtIntro1.Text = IT1
                        .TxtIntro2.Text = ""
                    Else
                        .TxtIntro1.Text = ""
                        .TxtIntro2.Text = ""
                    End If
                End If

                'Add StandardSelections to Intro
                .CboIntroText.Items.Clear()
                ' Intro1 to Intro18 fill indices 0–17, and the localized entry is added at index
                ' 18. Selecting index 18 therefore preselects that last entry.
                For i = 1 To 18
                    .CboIntroText.Items.Add("Intro" & i.ToString)
                Next
                .CboIntroText.Items.Add(PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black

            End With 'End Withs FrmEndcheck

        Catch ex As Exception
            ' Failures leave the form partly filled, and no message appears unless Debugvar is
            ' true.
            If Debugvar Then
                ErrorMessage("EndcheckUpdateDisplayData, " + ex.ToString, "AutoTREND.vb")
            End If
        End Try

    End Function 'End EndcheckUpdateDisplayData

    '----------------------------------------------------------------------------------------------------------------
    'Description: Auswertung der Changed Flags
    '----------------------------------------------------------------------------------------------------------------
    Public Overridable Function IsAllChangesSaved() As Boolean 'Neue Funktion: Auswertung der Changed Flags
        Try
            Dim PatChangedNotSaved, PatChanged, ParaChanged, Changed, ServChanged As Boolean
            Dim i As Long
            Dim DialogReturn As Long

            PatChangedNotSaved = False
            PatChanged = False
            ParaChanged = False
            Changed = False
            ServChanged = False
            ' The result starts as True and is set False only on Cancel. An exception thrown later
            ' therefore still returns True.
            IsAllChangesSaved = True

            ' From software version 1.502 on, a changed patient field counts as patient data to
            ' accept. Below that version it sets ParaChanged, which is handled by its own prompt
            ' after the main dialog.
            For i = 0 To UBound(PatientPara) 'Auswertung ob Patientendaten geändert
                If PatientPara(i).Changed = ParaChangedState.Changed Then
                    If PrSWVersion >= 1.502F Then
                        PatChanged = True
                    Else
                        ParaChanged = True  'Version 1.4 Spezieller Patient Error (Patientendaten änderbar ohne Übernehmen)
                    End If
                End If
            Next i

            ' On older versions, patient data not yet written to file triggers the file-save
            ' prompt at the end.
            If PatDataSave = False And PrSWVersion < 1.502F Then  'Version 1.4
                PatChangedNotSaved = True
            End If

            For i = 0 To UBound(DevicePara) 'Auswertung ob Para geändert
                If DevicePara(i).Changed = ParaChangedState.Changed Then
                    ' Changed indices 19–23, 27–34 and 39–46, plus MenuTypeChangeBlocked, are
                    ' service parameters sent from the Times and Counters view. Every other
                    ' changed index is an ordinary parameter. For example, index 30 sets
                    ' ServChanged and index 24 sets Changed.
                    If ((i > 18 And i < 24)) Or _
                       ((i > 26 And i < 35)) Or ((i > 38 And i < 47)) Or _
                       i = ParaNames.MenuTypeChangeBlocked Then
                        ServChanged = True
                    Else
                        Changed = True
                    End If
                End If
            Next i

            ' When offline, no send prompts appear and only the file-save check can run.
            If Online Then
                'Answer the dialog first
                If PatChangedNotSaved Or PatChanged Or ParaChanged Or Changed Or ServChanged Then
                    ' The first dialog is shown if any group is set, including ParaChanged alone,
                    ' which Yes does not handle here.
                    DialogReturn = MsgBox(( _
                       PRFrmMain.IniLng(50) + vbCrLf + _
                       PRFrmMain.IniLng(51) _
                      ), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, ProgName)
                    Select Case DialogReturn
                        ' Yes works through the ordinary, service and patient groups in that
                        ' order. Each one switches view and asks again before sending.
                        Case MsgBoxResult.Yes 'hier zuerst
                            If Changed Then
                                SelectView(MainViews.ParameterSettings)   'In Kundendienstebene zuerst Parameter speichern
                                If MsgBox( _
                                    PRFrmMain.IniLng(52) + vbCrLf + _
                                    PRFrmMain.IniLng(53), _
                                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                                    ProgName) = MsgBoxResult.Yes Then
                                    SendParametersClicked()
                                End If
                            End If
                            If ServChanged Then
                                SelectView(MainViews.TimesAndCounters)   'In Kundendienstebene zuerst Parameter speichern
                                If MsgBox( _
                                    PRFrmMain.IniLng(52) + vbCrLf + _
                                    PRFrmMain.IniLng(53), _
                                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                                    ProgName) = MsgBoxResult.Yes Then
                                    SendServiceParametersClicked()
                                End If

                            End If
                            If PatChanged Then 'Übernehmen des Patientendaten
                                SelectView(MainViews.Patient)
                                If MsgBox( _
                                    PRFrmMain.IniLng(52) + vbCrLf + _
                                    PRFrmMain.IniLng(53), _
                                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                                    ProgName) = MsgBoxResult.Yes Then
                                    AcceptPatientDataClicked() 'Also Entfällt bei der 1.6Version
                                End If
                            End If
                        Case MsgBoxResult.No
                            ' No returns at once, so neither the older-version accept prompt nor
                            ' the file-save prompt appears.
                            IsAllChangesSaved = True
                            Exit Function
                        Case MsgBoxResult.Cancel
                            IsAllChangesSaved = False
                            Exit Function
                    End Select
                End If

                ' ParaChanged is set only below version 1.502. This runs after Yes or when no
                ' dialog was needed. Accepting marks the patient data as unsaved, which leads into
                ' the file-save prompt.
                If ParaChanged Then 'Neue Version, Unterscheidung der Versionen bessser möglich? Patient not Changed but Data on Pat Page not same as from device readed -> Changed Not Saved on Display
                    SelectView(MainViews.Patient)
                    If MsgBox( _
                       PRFrmMain.IniLng(54) & vbCrLf & _
                       PRFrmMain.IniLng(55), _
                       MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                       ProgName _
                    ) = MsgBoxResult.Yes Then
                        AcceptPatientDataClicked()
                        PatChangedNotSaved = True
                    End If
                End If
            End If

            If PatChangedNotSaved Then
                ' If the user agrees, the Patient view is shown and the save goes through the main
                ' form's menu handlers.
                If MsgBox(( _
                   PRFrmMain.IniLng(56) + vbCrLf + _
                   PRFrmMain.IniLng(57) _
                  ), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                    SelectView(MainViews.Patient)
                    If DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning = False Then 'Do not start saving when real-time active
                        ' Save As is used when no file is open, so the user can choose a file
                        ' name. Otherwise the current file is overwritten.
                        If FileOpened = False Then
                            PRFrmMain.MnuSaveAs_Click(Nothing, Nothing)
                        Else
                            PRFrmMain.MnuSave_Click(Nothing, Nothing)
                        End If
                    Else
                        ' Saving is refused while real-time data is running. The result stays
                        ' True.
                        MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical, ProgName)
                    End If
                End If
            End If

        Catch ex As Exception
            ' The error is reported only under Debugvar, and the caller still receives the result
            ' set so far.
            If Debugvar Then
                ErrorMessage("IsAllChangesSaved, " + ex.ToString, "AutoCPAP")
            End If
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------
    'Description: Read System Datetime and write the DateTime to the Device
    '----------------------------------------------------------------------------------------------------------------
    Public Function WriteDateTimeNow() 'Read the Systemdatetimen and write it to the DeviceDateTimeValues
        ' Now is read once so that every field comes from the same instant. Reading it per field
        ' could mix values across a boundary, such as an hour taken just after midnight with a day
        ' taken just before.
        Dim dtNow As Date = Now
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(VB.DateAndTime.Day(dtNow)))
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(VB.DateAndTime.Month(dtNow)))
        ' Mod 100 keeps only the last two digits of the year, so the value stays between 0 and 99.
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(VB.DateAndTime.Year(dtNow) Mod 100))
        ' With Sunday as the first day, Weekday returns 1 for Sunday through 7 for Saturday.
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(VB.DateAndTime.Weekday(dtNow, FirstDayOfWeek.Sunday)))
        ' Each call goes through prDeviceHandle.SaveParaChanges, which is given the parameter name
        ' and a Long value.
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(VB.DateAndTime.Second(dtNow)))
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(VB.DateAndTime.Minute(dtNow)))
        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(VB.DateAndTime.Hour(dtNow)))
    End Function

End Class
