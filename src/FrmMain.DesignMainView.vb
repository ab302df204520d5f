' Rebuilds the main form's menus, toolbar captions and header whenever the session or the language
' changes, so that they match the current device and the loaded language tables. designMainView
' reads the connected device from DeviceModel once per check and turns it into a device ID or the
' "Offline" marker, and that choice then drives which items are added, shown or enabled. Submenus
' are cleared and refilled on each call, which lets the method run again without stale entries.
' OnLanguageChanged is attached to each language item built here, and it calls designMainView
' again after a new language file is loaded.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Globalization
Imports System.ComponentModel
Imports System.IO.Ports
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.Parameter
Imports Tools
Imports nunit.framework
Imports log4net
Imports Tools.PlatformFS

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Main - Methods"

    Private Sub designMainView()

        ' Holds the current device's ID, or the DisplayOff text when no device is present; every
        ' later online/offline branch compares against it.
        Dim dev As String
        Dim Grafik As Graphics
        Dim i As Long

        ' Acts as a marker for "no device", so any device whose ID were exactly "Offline" would be
        ' handled as if none were connected.
        Dim DisplayOff As String = "Offline"

        Try
            '----->   Even if method not finished successfully do a refresh

            Grafik = Me.CreateGraphics()

            ' A DpiX of 96 or less gets the larger 8 pt body fonts, and anything higher, such as
            ' 120, gets 7 pt ones. Point sizes render with more pixels at higher DPI, so the
            ' smaller sizes keep text from growing too wide.
            If Grafik.DpiX <= 96 Then
                FontHead = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold)
                FontNormal = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
                FontNormalBold = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Bold)
                FontIntro = New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)
            Else
                FontHead = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular)
                FontNormal = New Font(FontFamily.GenericSansSerif, 7, FontStyle.Regular)
                FontNormalBold = New Font(FontFamily.GenericSansSerif, 7, FontStyle.Bold)
                FontIntro = New Font(FontFamily.GenericSansSerif, 9, FontStyle.Regular)
            End If
            ' The Graphics object is only needed to read DpiX, so it is released right away rather
            ' than held for the rest of the method.
            Grafik.Dispose()

            '--------------------------------------------------------------------
            '   Display Head and device name
            '--------------------------------------------------------------------

            If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                dev = DisplayOff
            Else
                ' Only the ID is kept here. The device name for the label is read separately
                ' below, and only when an ID was found.
                dev = devicelog.DeviceModel.getInstance().CurrentDevice.ID
            End If

            If dev <> DisplayOff Then
                LblDeviceName.Text = devicelog.DeviceModel.getInstance().CurrentDevice.DeviceName
                ' Centres the label inside PnlTop. The / operator gives a Double that is rounded
                ' when stored in Left, so a panel of 800 and a label of 201 give 299.5, which
                ' becomes 300.
                LblDeviceName.Left = (PnlTop.Width - LblDeviceName.Width) / 2
                LblDeviceName.Visible = True
            End If

            PicHUL.Visible = False
            PicQuateno.Visible = True

            PRFrmMain.LblActualView.Text = ""
            LblActualView.Visible = True


            '--------------------------------------------------------------------
            '   File
            '--------------------------------------------------------------------
            MnuFile.Text = getResourceString(PRFrmMain.MnuLng, 0, "File") 'MnuLng(0)
            ' Each call passes MnuLng, an index and a literal text. The trailing comment names the
            ' MnuLng entry used, and indexes 1, 2, 3 and 5 are shared again by the toolbar buttons
            ' further down.
            MnuOpen.Text = getResourceString(PRFrmMain.MnuLng, 1, "Open") 'MnuLng(1)
            MnuClose.Text = getResourceString(PRFrmMain.MnuLng, 2, "Close") 'MnuLng(2)
            MnuSave.Text = getResourceString(PRFrmMain.MnuLng, 3, "Save") 'MnuLng(3)
            MnuSaveAs.Text = getResourceString(PRFrmMain.MnuLng, 4, "Save as") 'MnuLng(4)
            MnuSavePreset.Text = getResourceString(PRFrmMain.MnuLng, 44, "Save Preset") 'MnuLng(44)
            MnuPrint.Text = getResourceString(PRFrmMain.MnuLng, 5, "Print") 'MnuLng(5)
            MnuExit.Text = getResourceString(PRFrmMain.MnuLng, 6, "Exit") 'MnuLng(6)

            ' Save Preset - only for TREND2 and TREND2 family
            If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                ' Save Preset appears only for the device IDs listed here; with no device it is
                ' hidden.
                Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                    ' Any device whose ID matches one of these accepted-device constants shows
                    ' Save Preset. Adding a new model to this feature means adding its ID to this
                    ' list.
                    Case devicedef.AcceptedDevices.POINT2CPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID, _
                         devicedef.AcceptedDevices.VECTORETIFLEX.ID, devicedef.AcceptedDevices.VECTORETFLEX.ID, _
                         devicedef.AcceptedDevices.CARATETIFLEX.ID, devicedef.AcceptedDevices.TREND2FLEX.ID, _
                         devicedef.AcceptedDevices.VIVA4FLEX.ID, devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                         devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.VECTORETIAUTO.ID, devicedef.AcceptedDevices.VECTORETAUTO.ID, _
                         devicedef.AcceptedDevices.CARATETIAUTO.ID, devicedef.AcceptedDevices.TREND2AUTO.ID, _
                         devicedef.AcceptedDevices.VIVA4AUTO.ID, devicedef.AcceptedDevices.ICARATETIAUTO.ID, _
                         devicedef.AcceptedDevices.VECTORETIS20.ID, devicedef.AcceptedDevices.VECTORETIST20.ID, devicedef.AcceptedDevices.VECTORETIST30.ID, _
                         devicedef.AcceptedDevices.VECTORETS20.ID, devicedef.AcceptedDevices.VECTORETST20.ID, _
                         devicedef.AcceptedDevices.VECTORETST30.ID, devicedef.AcceptedDevices.CARATETIS20.ID, _
                         devicedef.AcceptedDevices.CARATETIST20.ID, devicedef.AcceptedDevices.CARATETIST30.ID, _
                         devicedef.AcceptedDevices.TREND2S20.ID, devicedef.AcceptedDevices.TREND2ST20.ID, _
                         devicedef.AcceptedDevices.TREND2ST30.ID, _
                         devicedef.AcceptedDevices.PRISMA4S20.ID, devicedef.AcceptedDevices.MELODY4ST20.ID, devicedef.AcceptedDevices.MELODY4ST30.ID, _
                         devicedef.AcceptedDevices.ICARATETIS20.ID, devicedef.AcceptedDevices.ICARATETIST20.ID, devicedef.AcceptedDevices.ICARATETIST30.ID, _
                         devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID, _
                         devicedef.AcceptedDevices.ATMOIVORYAUTO.ID, devicedef.AcceptedDevices.ATMOIVORYFLEX.ID, _
                         devicedef.AcceptedDevices.ATMOIVORYS20.ID, devicedef.AcceptedDevices.ATMOIVORYST20.ID, devicedef.AcceptedDevices.ATMOIVORYST30.ID, _
                         devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                         devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID, _
                         devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
                        MnuSavePreset.Visible = True
                    Case Else
                        MnuSavePreset.Visible = False
                End Select

            Else
                MnuSavePreset.Visible = False
            End If
            '--------------------------------------------------------------------
            '   Views
            '--------------------------------------------------------------------

            MnuViews.Visible = False

            If dev <> DisplayOff Then
                MnuViews.Visible = True
                MnuViews.Text = getResourceString(PRFrmMain.MnuLng, 23, "Views") 'MnuLng(23)

                ' Generate the Enable Functions
                MnuViews.MenuItems.Clear()

                ' Which view items appear depends on this list, but their order in the menu is
                ' fixed by the sequence of the If lines below, not by the order of the list.
                Dim viewConstellation As List(Of MainViews) = getDeviceSpecificViewConstellation(devicelog.DeviceModel.getInstance().CurrentDevice)

                ' Adds are safe to repeat only because MnuViews was cleared just before, so each
                ' visible view appears once per rebuild.
                If viewConstellation.Contains(MainViews.Patient) Then MnuViews.MenuItems.Add(MnuPatient)
                If viewConstellation.Contains(MainViews.ParameterSettings) Then MnuViews.MenuItems.Add(MnuDeviceSettings)
                If viewConstellation.Contains(MainViews.TherapyCalendar) Then MnuViews.MenuItems.Add(MnuTherapy)
                If viewConstellation.Contains(MainViews.TherapyInformations) Then MnuViews.MenuItems.Add(MnuData)
                If viewConstellation.Contains(MainViews.AlertParameterChanges) Then MnuViews.MenuItems.Add(MnuAlertsNEvents)
                If viewConstellation.Contains(MainViews.TherapyStatistics) Then MnuViews.MenuItems.Add(MnuStatistic)
                If viewConstellation.Contains(MainViews.TimesAndCounters) Then MnuViews.MenuItems.Add(MnuTimes)

                ' Description
                MnuTherapy.Text = getResourceString(PRFrmMain.MnuLng, 15, "Therapy Calendar") 'MnuLng(15)
                MnuPatient.Text = getResourceString(PRFrmMain.MnuLng, 17, "Patient Data") 'MnuLng(17)
                MnuDeviceSettings.Text = getResourceString(PRFrmMain.MnuLng, 18, "Device Settings") 'MnuLng(18)
                MnuData.Text = getResourceString(PRFrmMain.MnuLng, 19, "Data and Events") 'MnuLng(19)
                MnuStatistic.Text = getResourceString(PRFrmMain.MnuLng, 20, "Statistics") 'MnuLng(20)
                MnuTimes.Text = getResourceString(PRFrmMain.MnuLng, 21, "Times and Counters") 'MnuLng(21)
                MnuAlertsNEvents.Text = getResourceString(PRFrmMain.MnuLng, 40, "Alerts and Parameterchanges") 'MnuLng(40)
            End If

            '--------------------------------------------------------------------
            '   Close, Open, Save, SaveAs, Print, SearchDevice
            '--------------------------------------------------------------------
            TSButtonClose.Text = getResourceString(PRFrmMain.MnuLng, 2, "Close Device Session") 'MnuLng(2)
            TSButtonOpen.Text = getResourceString(PRFrmMain.MnuLng, 1, "Open File") 'MnuLng(1)
            TSButtonSave.Text = getResourceString(PRFrmMain.MnuLng, 3, "Save") 'MnuLng(3)
            TSButtonSearchDevice.Text = getResourceString(PRFrmMain.MnuLng, 10, "Search Device") 'MnuLng(10)
            TSButtonSDreading.Text = getResourceString(Deklarationen.PRFrmMain.MnuLng, 37, "SD-Karte lesen") 'MnuLng(37)
            TSButtonParaPopup.Text = getResourceString(PRFrmMain.MnuLng, 36, "Open Parameter Popup") 'MnuLng(36)
            TSButtonPrint.Text = getResourceString(PRFrmMain.MnuLng, 5, "Print") 'MnuLng(5)
            MnuParaPopup.Text = getResourceString(PRFrmMain.MnuLng, 36, "Open Parameter Popup") 'MnuLng(36)

            '--------------------------------------------------------------------
            '   Extras
            '--------------------------------------------------------------------
            MnuSettings.Visible = True
            MnuSettings.Text = getResourceString(PRFrmMain.MnuLng, 7, "Settings") 'MnuLng(7)
            '   Language
            MnuLanguage.Text = getResourceString(PRFrmMain.MnuLng, 8, "Language") 'MnuLng(8)
            MnuLanguage.MenuItems.Clear()
            ' Language items are created fresh each time, in the same order as Languages. An
            ' item's Index in MnuLanguage therefore equals its array position, and
            ' OnLanguageChanged relies on that. An empty array (UBound -1) adds no items.
            For i = 0 To UBound(Languages)
                Dim LanguageMenuItem As MenuItem = New MenuItem
                LanguageMenuItem.Text = Languages(i)
                ' New items each get their own handler. The old items were removed by the Clear
                ' above, so old and new handlers never both live in the menu.
                AddHandler LanguageMenuItem.Click, AddressOf OnLanguageChanged
                MnuLanguage.MenuItems.Add(LanguageMenuItem)
            Next

            ' Service
            MnuService.Text = MnuLng(24)
            ' These captions index MnuLng directly, not through getResourceString with a literal
            ' text like the items above.
            MnuLogin.Text = MnuLng(25)
            MnuLogout.Text = MnuLng(26)

            MnuUpdate.Text = BootLng(0)
            ' This method only ever hides the update item when ServiceMode is 0 and never sets it
            ' visible, so its visibility in service mode comes from its existing state.
            If (ServiceMode = 0) Then
                MnuUpdate.Visible = False
            End If

            ' Limits
            Dim showLimitsMenu As Boolean = False
            If dev <> DisplayOff Then
                ' Or evaluates both sides, so DataSource.ID is read even when
                ' CanTherapyDataRecording is already True.
                If (devicelog.DeviceModel.getInstance().CurrentDevice.CanTherapyDataRecording Or _
                    devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device) Then
                    showLimitsMenu = True
                End If
            End If

            If showLimitsMenu = True Then
                ' MnuLimits is added to MnuSettings here and removed in the Else branch, so its
                ' presence in the menu follows the device each time the view is rebuilt.
                MnuSettings.MenuItems.Add(MnuLimits)
                MnuLimits.Text = MnuLng(27)
                Dim CurrentDevice As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
                ' An online device always shows Limits. Only offline sessions fall through to the
                ' FileVersion check below.
                If CurrentDevice.OnlineState = OnlineState.ONLINE Then
                    MnuLimits.Visible = True
                Else
                    ' Offline, Limits is shown only for a file version above 0; otherwise it is
                    ' hidden.
                    If (FileVersion > 0) Then
                        MnuLimits.Visible = True
                    Else
                        MnuLimits.Visible = False
                    End If
                End If
                ' This clears only the local variable. The device held by DeviceModel is not
                ' affected.
                CurrentDevice = Nothing
            Else
                ' MnuSettings is not cleared in this method, so Limits is removed explicitly when
                ' it no longer applies, and only if it is currently in the menu.
                If MnuSettings.MenuItems.Contains(MnuLimits) Then
                    MnuSettings.MenuItems.Remove(MnuLimits)
                End If
                MnuLimits.Visible = False
            End If

            '--------------------------------------------------------------------
            '   Communication
            '--------------------------------------------------------------------

            MnuCommunication.Visible = True
            MnuCommunication.Text = MnuLng(9)
            ' Communication is rebuilt from scratch. The two search items are always present, and
            ' read/restore are appended only while a device is selected.
            MnuCommunication.MenuItems.Clear()

            '	Automatic Search
            MnuCommunication.MenuItems.Add(MnuASearch)
            MnuASearch.Text = MnuLng(10)

            '   Manual Search
            MnuCommunication.MenuItems.Add(MnuMSearch)
            MnuMSearch.Text = MnuLng(11)

            If dev <> DisplayOff Then
                MnuCommunication.MenuItems.Add(MnuRead)
                MnuRead.Text = MnuLng(28)
                MnuCommunication.MenuItems.Add(MnuRestore)
                MnuRestore.Text = MnuLng(31)

                ' The read and restore submenus are emptied before the device checks below decide
                ' which entries go back in.
                MnuRead.MenuItems.Clear()
                MnuRestore.MenuItems.Clear()

                ' The two device IDs excluded here get neither memory reading nor, further down,
                ' the delete-memory and factory-plus-delete entries.
                If dev <> AcceptedDevices.CALYPSO.ID And dev <> AcceptedDevices.TRENDLIFE.ID Then
                    MnuRead.MenuItems.Add(MnuReadMemory)
                    MnuReadMemory.Text = MnuLng(12)
                End If

                MnuRead.MenuItems.Add(MnuReadParameters)
                MnuReadParameters.Text = MnuLng(29)

                ' For this ID, patient-data read and delete are offered only from software version
                ' 1.502 up. For example, 1.5 hides them and 1.502 shows them.
                If dev = AcceptedDevices.AUTOTREND.ID Then
                    If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 1.502F Then
                        MnuRead.MenuItems.Add(MnuReadPatientData)
                        MnuReadPatientData.Text = MnuLng(30)
                        MnuRestore.MenuItems.Add(MnuDeletePatientData)
                        MnuDeletePatientData.Text = MnuLng(34)
                    End If
                Else
                    ' For every other device, patient-data read and delete are offered unless the
                    ' ID is in this exclusion list.
                    If Not (dev = AcceptedDevices.CALYPSO.ID Or dev = AcceptedDevices.TRENDLIFE.ID _
                       Or dev = AcceptedDevices.BILEVEL.ID Or dev = AcceptedDevices.BILEVELST20.ID Or dev = AcceptedDevices.BILEVELST25.ID Or dev = AcceptedDevices.BILEVELST33.ID _
                       Or dev = AcceptedDevices.MELODY.ID Or dev = AcceptedDevices.MONOLEVEL.ID _
                       Or dev = AcceptedDevices.PRISMA.ID Or dev = AcceptedDevices.VIVA.ID) Then
                        MnuRead.MenuItems.Add(MnuReadPatientData)
                        MnuReadPatientData.Text = MnuLng(30)
                        MnuRestore.MenuItems.Add(MnuDeletePatientData)
                        MnuDeletePatientData.Text = MnuLng(34)
                    End If
                End If

                If dev <> AcceptedDevices.CALYPSO.ID And dev <> AcceptedDevices.TRENDLIFE.ID Then
                    MnuRestore.MenuItems.Add(MnuDeleteAndFactory)
                    MnuDeleteAndFactory.Text = MnuLng(32)
                    MnuRestore.MenuItems.Add(MnuDeleteMemory)
                    MnuDeleteMemory.Text = MnuLng(13)
                End If
                ' Restore Factory is added for every online device, including the two IDs that
                ' lose the other restore entries.
                MnuRestore.MenuItems.Add(MnuRestoreFactory)
                MnuRestoreFactory.Text = MnuLng(33)
            End If
            '--------------------------------------------------------------------
            '   Information
            '--------------------------------------------------------------------

            MnuInfo.Text = "?"
            ' The info menu is refilled with About and Help on each rebuild, so they never appear
            ' twice.
            MnuInfo.MenuItems.Clear()
            MnuInfo.MenuItems.Add(MnuAbout)
            MnuInfo.MenuItems.Add(MnuHelp)

            MnuAbout.Text = MnuLng(14)

            WriteHelpFiles()


            '--------------------------------------------------------------------
            '   DATAbox
            '--------------------------------------------------------------------
            MnuDATAbox.Text = getResourceString(MnuLng, 39, "SD-Card") 'MnuLng(39)
            MnuSDsearch.Text = getResourceString(MnuLng, 37, "Read SD-Card") ' MnuLng(37)
            MnuSDInit.Text = getResourceString(MnuLng, 42, "Initialize SD-Card") ' MnuLng(42)
            MnuSDFormat.Text = getResourceString(MnuLng, 38, "Format SD-Card") 'MnuLng(38)
            MnuSD_APCdelete.Text = getResourceString(MnuLng, 41, "Delete Alerts and Parameter Changes") 'MnuLng(41)
            ' Hidden by default, and shown only below when a device is both online and its data
            ' source is SD_Device.
            MnuSD_APCdelete.Visible = False
            If Not (devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                ' The And here is not short-circuiting, so DataSource.ID is read even when the
                ' device is not online.
                If (devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE) And (devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device) Then
                    MnuSD_APCdelete.Visible = True
                End If
            End If

            If dev <> DisplayOff Then
                ' With a device present, Save, Save As and Print are enabled on both the menu and
                ' the toolbar.
                MnuSave.Enabled = True
                MnuSaveAs.Enabled = True
                TSButtonSave.Enabled = True
                MnuPrint.Enabled = True
                TSButtonPrint.Enabled = True

                ' MnuRead and MnuRestore are made visible only here. In the offline case they are
                ' simply not in the rebuilt Communication menu, so there is no need to hide them.
                MnuRead.Visible = True
                MnuRestore.Visible = True

            Else
                MnuSave.Enabled = False
                MnuSaveAs.Enabled = False
                TSButtonSave.Enabled = False
                MnuPrint.Enabled = False
                TSButtonPrint.Enabled = False

            End If
            '-----------------------------------------------------------
            '--> WHEN SD-Card is NOT INITIALISED
            '--------------------------------------
            If devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                ' This check must follow the enable block above. Otherwise a device whose data
                ' source is SD_INIT would get Save and Save As back, and with them the toolbar
                ' Save button.
                If (devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_INIT) Then
                    MnuSave.Enabled = False
                    MnuSaveAs.Enabled = False
                    TSButtonSave.Enabled = False
                End If
            End If
            '----------------------------------------------------------------------
            'set the global variable to false, to ensure that the ParameterPopup is able to view again
            m_therInfoViewOfCurDeviceAlreadyShown = False

        Catch ex As Exception
            ' Any exception stops the remaining steps, so the menus may be left half updated. The
            ' error is only logged, and the Finally block still repaints.
            log.Error("error, while designing the Main View in Method: designMainView" + ex.ToString)
        Finally
            ' Repaints the form so that captions, visibility and the newly assigned fonts are
            ' drawn even after an error.
            Me.Refresh()
        End Try

    End Sub

#End Region

#Region "EventHandlers"
    ''' <summary>
    ''' Handles a click on one of the language items built in designMainView. The order matters: the
    ''' language index and file are loaded first, cached child forms are marked for rebuild, and
    ''' only then are the main view, left panel and status label redrawn with the new texts. After
    ''' that the Patient view is selected and the choice is written to the ini file.
    ''' </summary>
    Protected Sub OnLanguageChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is typed Object, so .index is resolved by late binding to the clicked MenuItem's
        ' Index. That Index matches the Languages position because of the order in which
        ' designMainView added the items.
        CurrentLanguage = sender.index
        ReadLanguageFile(sender.index)
        If prFrmSettings IsNot Nothing Then
            ' Clearing IsInitialized on the cached settings and times/counters forms makes them
            ' rebuild their content in the new language instead of showing texts from the old one.
            prFrmSettings.IsInitialized = False
        End If
        If prFrmTimesCounters IsNot Nothing Then
            prFrmTimesCounters.IsInitialized = False
        End If
        ' designMainView clears and rebuilds the language submenu, which includes the item that
        ' raised this event.
        designMainView()
        designLeftPanelMainMenu()
        SetStatusLabel()
        ChangeFrameSelectionByEnum(MainViews.Patient)
        ' Persists the new language choice only after the whole UI has been redrawn.
        WriteIniFile()
    End Sub

#End Region
End Class
