' Handles the main window's menu commands: switching views, entering and leaving service mode,
' opening the manual and limits dialogs, starting an update, and running device operations that
' erase memory, erase patient data or restore factory parameters. The device operations act only
' when a current device is online and its data source is the CPAP group, and otherwise offer a
' device search. They engage the shared port before calling prDeviceHandle and disengage it on
' every exit path, Catch included. They drive a progress view through the SetProgressView,
' ShowProgressView, RaiseProgressBarToMax and ChangeProgressViewComment events, and raise
' CloseProgressView in Finally. Closing the form is refused while the device reports unsaved
' changes.
Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Windows.Forms
Imports System.Security.AccessControl
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports System.ComponentModel

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


#Region "Klassenvariablen"

#End Region
#Region "MenueEvents"

    ''' <summary>
    ''' Erases the device memory after two gates. checkCalibrationAndShowMessage returning True ends
    ''' the handler before the port is touched, and CheckDevicePower is consulted once the port is
    ''' engaged. Finally closes the progress view and re-enables PRFrmMain on every path, early Exit
    ''' Sub included.
    ''' </summary>
    Private Sub MnuDeleteMemory_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles MnuDeleteMemory.Click
        Try
            log.Info("User action:  MnuDeleteMemory_Click")
            PRFrmMain.Enabled = False
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                With DeviceModel.getInstance.CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is devicedef.DeviceGroup.CPAP Then

                        If PRFrmMain.checkCalibrationAndShowMessage Then
                            Exit Sub
                        End If

                        DeviceModel.getInstance.PortCommunication.engageCurPort()
                        ' Only the values -1 and 1 abort, each with a message and a port release,
                        ' and 1 adds IniLng(29) to the text. Any other value, for example 0,
                        ' passes both tests and reaches the confirmation prompt.
                        Dim checkPower As Integer = prDeviceHandle.CheckDevicePower
                        If checkPower = -1 Then
                            MsgBox(IniLng(18), MsgBoxStyle.Exclamation, ProgName)
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        End If
                        If checkPower = 1 Then
                            MsgBox(PRFrmMain.IniLng(18) + Environment.NewLine + PRFrmMain.IniLng(29), _
                                   MsgBoxStyle.OkOnly, ProgName)
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        End If
                        ' Cancel releases the port and leaves. Only OK continues to the erase.
                        If MsgBox(IniLng(20) & vbCrLf & IniLng(21) & vbCrLf _
                                  & IniLng(22), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, _
                                  ProgName) = MsgBoxResult.Cancel Then
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        Else
                            ' TherapyData is set False before the erase begins, as in
                            ' MnuDeleteAndFactory_Click.
                            TherapyData = False
                            System.Threading.Thread.Sleep(500)
                            Dim text As String = ResourceTools.getResourceString(IniLng, 23, "Delete the Device Memory")
                            Dim desc As String = ResourceTools.getResourceString(IniLng, 24, "Please don't switch off the device!")

                            Dim cancelbtn As String = ResourceTools.getResourceString(BtnLng, 3, "Cancel") '#LANG
                            ' The time value 160 and a non-infinite flag go to the progress view.
                            ' The other device operations here pass 120, 140 and 180.
                            Dim time As Integer = 160
                            Dim infinite As Boolean = False
                            RaiseEvent SetProgressView(text, desc, time, cancelbtn, infinite)
                            RaiseEvent ShowProgressView()
                            prDeviceHandle.DeleteMemory()
                            ' Devices not using the CI protocol have their parameters read back
                            ' after the erase. A False result is only logged, so the operation
                            ' still ends with the success text.
                            If (Not DeviceModel.getInstance.CurrentDevice.IsCIProtocoll) Then
                                If prDeviceHandle.ReadParameters = False Then log.Error("error, while reading parameters after deleting RCI-device")
                            End If
                            ' The port is released before the bar is pushed to full and the
                            ' completion text is set.
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            RaiseEvent RaiseProgressBarToMax()
                            Dim compText As String
                            compText = ResourceTools.getResourceString(BootLng, 6, "Succeed") '#LANG
                            RaiseEvent ChangeProgressViewComment(compText)

                            ' Pauses one second before Finally raises CloseProgressView.
                            System.Threading.Thread.Sleep(1000)
                        End If
                    Else
                        ' An offline or non-CPAP device leads here, and the user may start a
                        ' device search through MnuASearch_Click with the same sender and
                        ' arguments. With no current device at all, the handler does nothing.
                        If MsgBox(IniLng(7) + vbCrLf + IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                            'Search for device
                            MnuASearch_Click(sender, e)
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            ' The exception is logged with its full text, the port is released and the message is
            ' shown. Finally still closes the progress view and re-enables the form.
            log.Error("error while trying to delete memory in Device in Method: MnuDeleteMemory_Click" & ex.ToString)
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            MsgBox(ex.Message, MsgBoxStyle.Critical, ProgName)
        Finally
            RaiseEvent CloseProgressView()
            PRFrmMain.Enabled = True

        End Try
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuPatient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPatient.Click
        log.Info("User action:  MnuPatient_Click")
        ' Each view command below logs the click and calls changeFrameSelectionByEnum with a
        ' MainViews value. None of them checks device state.
        changeFrameSelectionByEnum(MainViews.Patient)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuStatistic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuStatistic.Click
        log.Info("User action:  MnuStatistic_Click")
        changeFrameSelectionByEnum(MainViews.TherapyStatistics)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuTherapy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuTherapy.Click
        log.Info("User action:  MnuTherapy_Click")
        changeFrameSelectionByEnum(MainViews.TherapyCalendar)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuData.Click
        log.Info("User action:  MnuData_Click")
        ' MnuData and MnuReal both select MainViews.TherapyInformations.
        changeFrameSelectionByEnum(MainViews.TherapyInformations)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuReal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuReal.Click
        log.Info("User action:  MnuReal_Click")
        changeFrameSelectionByEnum(MainViews.TherapyInformations)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuTimes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuTimes.Click
        log.Info("User action:  MnuTimes_Click")
        changeFrameSelectionByEnum(MainViews.TimesAndCounters)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuDevice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDeviceSettings.Click
        log.Info("User action:  MnuDevice_Click")
        changeFrameSelectionByEnum(MainViews.ParameterSettings)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuAlertsNEvents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAlertsNEvents.Click
        ' The log entry for this handler reads MnuAlertsNParaChanges_Click, not the handler's own
        ' name.
        log.Info("User action:  MnuAlertsNParaChanges_Click")
        changeFrameSelectionByEnum(MainViews.AlertParameterChanges)
    End Sub
    ''' <summary>
    '''  '#MENUEFUNCTION
    ''' </summary>
    Private Sub MnuLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuLogin.Click
        log.Info("User action:  MnuLogin_Click")
        ' A new FrmService is created for each login and kept in prFrmService. Nothing changes
        ' unless the dialog returns OK.
        prFrmService = New FrmService
        If prFrmService.ShowDialog(Me) = DialogResult.OK Then
            ' Counterpart of MnuLogout_Click: the chosen service level is applied to the menus
            ' and, if shown, to the times and counters view. The Update command is offered
            ' again once logged in.
            MnuUpdate.Visible = (ServiceMode <> 0)
            designMainView()
            If selectedView() = MainViews.TimesAndCounters Then
                changeFrameSelectionByEnum(MainViews.TimesAndCounters)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Erases patient data on the device. It does not check device power or disable the main form,
    ''' and the port is engaged only after the confirmation and once the progress view is up.
    ''' </summary>
    Private Sub MnuDeletePatientData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDeletePatientData.Click
        Try
            log.Info("User action:  MnuDeletePatientData_Click")

            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                With DeviceModel.getInstance.CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is devicedef.DeviceGroup.CPAP Then
                        If PRFrmMain.checkCalibrationAndShowMessage Then
                            Exit Sub
                        End If
                        ' Cancel leaves before any port access, so nothing needs releasing.
                        If MsgBox(IniLng(11) & vbCrLf & IniLng(22), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, ProgName) = MsgBoxResult.Cancel Then
                            Exit Sub
                        Else
                            Dim txt As String = ResourceTools.getResourceString(IniLng, 36, "Data Export")
                            Dim subText As String = ResourceTools.getResourceString(IniLng, 47, "Deleting Patient Data")
                            Dim cancelbtn As String = ResourceTools.getResourceString(BtnLng, 3, "Cancel") '#LANG
                            Dim time As Integer = 120
                            Dim infinite As Boolean = False
                            RaiseEvent SetProgressView(txt, subText, time, cancelbtn, infinite)
                            RaiseEvent ShowProgressView()
                            DeviceModel.getInstance.PortCommunication.engageCurPort()
                            prDeviceHandle.DeletePatientData()
                            ' catchParameterChangedStatus runs while the port is still engaged, as
                            ' it does in the two factory handlers.
                            catchParameterChangedStatus()
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            RaiseEvent RaiseProgressBarToMax()
                            Dim compText As String
                            compText = ResourceTools.getResourceString(BootLng, 6, "Succeed") '#LANG
                            RaiseEvent ChangeProgressViewComment(compText)

                            System.Threading.Thread.Sleep(1000)

                        End If
                    Else
                        If MsgBox(IniLng(7) + vbCrLf + IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                            'Search for device
                            MnuASearch_Click(sender, e)
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            log.Error("error, while deleting Patientdata on Device in Method: MnuDeletePatientData_Click" & ex.ToString)
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            MsgBox(ex.Message, MsgBoxStyle.Critical, ProgName)
        Finally
            ' Finally only closes the progress view and leaves the form's Enabled state as it is.
            RaiseEvent CloseProgressView()

        End Try
    End Sub

    ''' <summary>
    ''' Sends the factory parameter set. needToStopTherapy is declared outside Try so the Catch
    ''' block can tell whether this handler turned the blower off.
    ''' </summary>
    Private Sub MnuRestoreFactory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuRestoreFactory.Click
        Dim needToStopTherapy As Boolean = False
        Try
            log.Info("User action:  MnuRestoreFactory_Click")
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                With DeviceModel.getInstance.CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is devicedef.DeviceGroup.CPAP Then
                        If PRFrmMain.checkCalibrationAndShowMessage Then
                            Exit Sub
                        End If
                        needToStopTherapy = False
                        ' The form is disabled before the confirmation. Answering No exits through
                        ' Finally, which enables it again.
                        PRFrmMain.Enabled = False
                        Dim message As String = ResourceTools.getResourceString(ServiceLng, 30, "All parameters will be set to standard values.") & Environment.NewLine _
                                              & ResourceTools.getResourceString(ServiceLng, 31, "Send factory parameters?")
                        If MsgBox(message, MsgBoxStyle.YesNo + MsgBoxStyle.Critical, ProgName) = MsgBoxResult.No Then Exit Sub

                        ' The port is engaged before IsBlowerRunning is read. If the user refuses
                        ' to interrupt therapy, the port is released before leaving.
                        DeviceModel.getInstance.PortCommunication.engageCurPort()
                        If .IsBlowerRunning Then
                            message = ResourceTools.getResourceString(IniLng, 49, "The original factory settings can only be sent, if there is no therapy.") & Environment.NewLine _
                                      & ResourceTools.getResourceString(IniLng, 30, "Do you want to interrupt the therapy?")
                            If MsgBox(message, MsgBoxStyle.YesNo + MsgBoxStyle.Critical, ProgName) = MsgBoxResult.Yes Then
                                needToStopTherapy = True
                            Else
                                DeviceModel.getInstance.PortCommunication.disengageCurPort()
                                Exit Sub
                            End If
                        End If
                        Dim txt As String = ResourceTools.getResourceString(IniLng, 36, "Data Export")
                        Dim subText As String = ResourceTools.getResourceString(IniLng, 47, "Deleting Patient Data")
                        Dim cancelbtn As String = ResourceTools.getResourceString(BtnLng, 3, "Cancel") '#LANG
                        Dim time As Integer = 140
                        Dim infinite As Boolean = False
                        RaiseEvent SetProgressView(txt, subText, time, cancelbtn, infinite)
                        RaiseEvent ShowProgressView()

                        ' The blower is switched off with TurbineONOFF(0) and back on with
                        ' TurbineONOFF(1) only when it was running and the user agreed. A blower
                        ' that was off stays off.
                        If needToStopTherapy Then
                            log.InfoFormat(">> try to switch off the blower for sending factory settings")
                            prDeviceHandle.TurbineONOFF(0)
                        End If

                        prDeviceHandle.SendFactorySettings()
                        ' Activate brings the main form back to the front after
                        ' SendFactorySettings, before catchParameterChangedStatus runs.
                        Me.Activate()
                        catchParameterChangedStatus()
                        If needToStopTherapy Then
                            log.InfoFormat(">> try to switch on the blower after sending factory settings")
                            prDeviceHandle.TurbineONOFF(1)
                        End If

                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        RaiseEvent RaiseProgressBarToMax()
                        Dim compText As String
                        compText = ResourceTools.getResourceString(BootLng, 6, "Succeed") '#LANG
                        RaiseEvent ChangeProgressViewComment(compText)
                        ' ShowProgressView is raised a second time after the completion text is
                        ' set.
                        RaiseEvent ShowProgressView()

                        System.Threading.Thread.Sleep(1000)
                    Else
                        Dim message As String = ResourceTools.getResourceString(IniLng, 7, "You are offline.") + Environment.NewLine _
                                          + ResourceTools.getResourceString(IniLng, 25, "Do you want to search for a device?")
                        If MsgBox(message, MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                            'Search for device
                            MnuASearch_Click(sender, e)
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            log.Error("error, while restoring FactorySettings on Device in Method: MnuRestoreFactory_Click" & ex.ToString)
            ' If the user agreed to interrupt therapy, a restart is attempted in its own Try. A
            ' second error is then only logged, and the port is still released and the original
            ' message still shown.
            If needToStopTherapy Then
                Try
                    prDeviceHandle.TurbineONOFF(1)
                Catch exOn As Exception
                    log.Error("error, while switching on the blower in Method: MnuRestoreFactory_Click" & exOn.ToString)
                End Try
            End If
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            MsgBox(ex.Message, MsgBoxStyle.Critical, ProgName)
        Finally
            RaiseEvent CloseProgressView()
            PRFrmMain.Enabled = True


        End Try
    End Sub

    ''' <summary>
    ''' Leaves service mode. ServiceMode is reset to 0 before WriteIniFile runs, the Update command
    ''' is hidden, designMainView redraws the menus, and the therapy time filter returns to NORMAL.
    ''' </summary>
    Private Sub MnuLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        log.Info("User action:  MnuLogout_Click")
        ServiceMode = 0
        WriteIniFile()
        MnuUpdate.Visible = False
        designMainView()

        ' The times and counters view is selected again only when it is already showing, so it is
        ' rebuilt for the lowered service level.
        If selectedView() = MainViews.TimesAndCounters Then
            changeFrameSelectionByEnum(MainViews.TimesAndCounters)
        End If
        DeviceLogs.TherapyTimeFilter = EnumTherapyTimeFilter.NORMAL
    End Sub

    ''' <summary>
    ''' Erases memory and restores factory data in one DeleteFactory call. It uses the same power
    ''' and confirmation gates as MnuDeleteMemory_Click, but has no half-second pause and no
    ''' parameter read-back, and it calls catchParameterChangedStatus afterwards.
    ''' </summary>
    Private Sub MnuDeleteAndFactory_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles MnuDeleteAndFactory.Click
        Try
            log.Info("User action:  MnuDeleteAndFactory_Click")
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                With DeviceModel.getInstance.CurrentDevice
                    If .OnlineState = OnlineState.ONLINE And .DataSource Is devicedef.DeviceGroup.CPAP Then
                        If PRFrmMain.checkCalibrationAndShowMessage Then
                            Exit Sub
                        End If
                        DeviceModel.getInstance.PortCommunication.engageCurPort()
                        Dim checkPower As Integer = prDeviceHandle.CheckDevicePower
                        If checkPower = -1 Then
                            MsgBox(IniLng(18), MsgBoxStyle.Exclamation, ProgName)
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        End If
                        If checkPower = 1 Then
                            MsgBox(PRFrmMain.IniLng(18) + Environment.NewLine + PRFrmMain.IniLng(29), _
                                   MsgBoxStyle.OkOnly, ProgName)
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        End If
                        ' The form is disabled only after the power checks. Finally sets Enabled
                        ' back to True on every path, including the earlier exits.
                        PRFrmMain.Enabled = False
                        If MsgBox(IniLng(20) & vbCrLf & IniLng(21) & vbCrLf _
                                  & IniLng(22), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, _
                                  ProgName) = MsgBoxResult.Cancel Then
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        Else
                            TherapyData = False
                            Dim text As String = ResourceTools.getResourceString(IniLng, 23, "Delete the Device Memory")
                            Dim desc As String = ResourceTools.getResourceString(IniLng, 24, "Please don't switch off the device!")

                            Dim cancelbtn As String = ResourceTools.getResourceString(BtnLng, 3, "Cancel") '#LANG
                            ' 180 is the largest time value handed to the progress view among the
                            ' operations here.
                            Dim time As Integer = 180
                            Dim infinite As Boolean = False
                            RaiseEvent SetProgressView(text, desc, time, cancelbtn, infinite)
                            RaiseEvent ShowProgressView()
                            prDeviceHandle.DeleteFactory() 'Delete factory also deletes memory
                            catchParameterChangedStatus()
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            RaiseEvent RaiseProgressBarToMax()
                            Dim compText As String
                            compText = ResourceTools.getResourceString(BootLng, 6, "Succeed") '#LANG
                            RaiseEvent ChangeProgressViewComment(compText)

                            System.Threading.Thread.Sleep(1000)
                        End If
                    Else
                        If MsgBox(IniLng(7) + vbCrLf + IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                            'Search for device
                            MnuASearch_Click(sender, e)
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            ' This log call passes the exception object as a separate argument instead of
            ' appending its text.
            log.Error("error, while tried to delete memory and send factory data", ex)
            DeviceModel.getInstance.PortCommunication.disengageCurPort()
            MsgBox(ex.Message, MsgBoxStyle.Critical, ProgName)
        Finally
            RaiseEvent CloseProgressView()
            PRFrmMain.Enabled = True
        End Try
    End Sub

    Private Sub MnuLimits_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuLimits.Click
        log.Info("User action:  MnuLimits_Click")
        ' The dialog is disposed explicitly because a form shown with ShowDialog is not disposed
        ' when it closes.
        Dim GrenzenW = New FrmEventsLimit
        GrenzenW.ShowDialog(Me)
        GrenzenW.Dispose()
    End Sub

    ''' <summary>
    ''' Decides whether the application may close. Logging sits in an empty Try so that a logging
    ''' failure cannot block shutdown.
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            log.Info("Action:  FrmMain_Closing was thrown.")
        Catch ex As Exception
        End Try

        If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
            With DeviceModel.getInstance.CurrentDevice
                ' For an online CPAP device the port is engaged to ask IsAllChangesSaved. True
                ' closes the port communication. Otherwise the port is released, e.Cancel keeps
                ' the window open, and Exit Sub skips the temp folder deletion.
                If .OnlineState = OnlineState.ONLINE And .DataSource Is devicedef.DeviceGroup.CPAP Then
                    DeviceModel.getInstance.PortCommunication.engageCurPort()
                    If prDeviceHandle.IsAllChangesSaved = True Then
                        DeviceModel.getInstance.PortCommunication.close()
                    Else
                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

            End With
        End If

        ' Reached with no device, with an offline or non-CPAP device, or once all changes are
        ' saved.
        deleteTempFolder()
    End Sub

    ''' <summary>
    ''' Opens a PDF manual from the Manuals folder under the common application data folder and
    ''' ProgName.
    ''' </summary>
    Private Sub MnuHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuHelp.Click
        Dim englishPdf As String
        Dim myProcess As New Process()
        Try
            log.Info("User action:  MnuHelp_Click")

            ' GetFiles throws if this folder does not exist. The Catch below logs it and no manual
            ' opens.
            Dim appData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" & ProgName & "\Manuals\"

            Dim dirInfo = New DirectoryInfo(appData)
            Dim fileInfoList As FileInfo() = dirInfo.GetFiles("*.pdf")

            ' Each full path is searched case-insensitively. A path containing English is
            ' remembered as the fallback, and the last such file wins. The first path containing
            ' the current language name is opened at once. With Manual_English.pdf and
            ' Manual_French.pdf listed in that order and French current, English is recorded first
            ' and French is then opened. An empty list gives UBound -1, so the loop does not run.
            For i As Integer = 0 To UBound(fileInfoList) Step 1
                If InStr(fileInfoList(i).FullName, "English", CompareMethod.Text) > 0 Then
                    englishPdf = fileInfoList(i).FullName
                End If
                If InStr(fileInfoList(i).FullName, PRFrmMain.Languages(PRFrmMain.CurrentLanguage), CompareMethod.Text) > 0 Then
                    appData = fileInfoList(i).FullName
                    myProcess.StartInfo.FileName = appData
                    myProcess.StartInfo.Verb = "open"
                    myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    myProcess.StartInfo.ErrorDialog = True
                    ' Mono's shell execute opens no documents; there the desktop's opener is started.
                    If Environment.OSVersion.Platform = PlatformID.Unix Then myProcess.StartInfo.Arguments = """" & appData & """" : myProcess.StartInfo.FileName = "xdg-open"
                    myProcess.Start()
                    Exit Sub
                End If
            Next
            ' Reached only when no file matched the current language. With no English file either,
            ' nothing opens and no message appears.
            If Not englishPdf Is Nothing Then
                myProcess.StartInfo.FileName = englishPdf
                myProcess.StartInfo.Verb = "open"
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                myProcess.StartInfo.ErrorDialog = True
                If Environment.OSVersion.Platform = PlatformID.Unix Then myProcess.StartInfo.Arguments = """" & englishPdf & """" : myProcess.StartInfo.FileName = "xdg-open"
                myProcess.Start()
            End If
        Catch ex As Exception
            ' Errors are only logged, and the user sees no message.
            log.ErrorFormat("error in eventhandler MnuHelp_Click " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the update dialog. For an online CPAP device with the blower on, the user must agree
    ''' to interrupt therapy, which is done by invoking the patient form's on/off button. If that
    ''' form does not exist, the update is abandoned.
    ''' </summary>
    Private Sub MnuUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuUpdate.Click
        Try
            log.Info("User action:  MnuUpdate_Click")
            Dim doUpdate As Boolean = True

            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE And DeviceModel.getInstance.CurrentDevice.DataSource Is devicedef.DeviceGroup.CPAP Then
                    ' The times view timer is stopped before the update starts. It is
                    ' re-enabled if the update is declined.
                    If prFrmTimesCounters IsNot Nothing Then
                        prFrmTimesCounters.TimerNow.Enabled = False
                    End If

                    ' With PrBlowerState True, answering No to the prompt sets doUpdate False and
                    ' skips the update.
                    If prDeviceHandle.PrBlowerState = True Then
                        If MsgBox(PRFrmMain.BootLng(28) & Environment.NewLine & PRFrmMain.IniLng(30), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.No Then
                            doUpdate = False
                        Else
                            If prFrmPatient IsNot Nothing Then
                                prFrmPatient.BtnOnoff_Click(Nothing, Nothing)
                            Else
                                doUpdate = False
                            End If
                        End If
                    End If
                End If
            End If

            ' With no device, or an offline or non-CPAP device, no checks run and the update
            ' proceeds directly. Before FrmUpdate is shown, the port is engaged and
            ' CloseAndFreeAll runs.
            If doUpdate Then
                DeviceModel.getInstance.PortCommunication.engageCurPort()
                Me.CloseAndFreeAll()
                prfrmUpdate = New FrmUpdate
                prfrmUpdate.ShowDialog(Me)
            ElseIf prFrmTimesCounters IsNot Nothing Then
                prFrmTimesCounters.TimerNow.Enabled = True
            End If
        Catch ex As Exception
            log.Error("error while show the update formular", ex)
        End Try
    End Sub

#End Region
End Class
