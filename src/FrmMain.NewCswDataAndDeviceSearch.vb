' Loads device data from an opened file into the shared device model, applies preset parameter
' sets to an online device, and runs the device search at startup and from the menus. After Load
' builds the views, Shown opens the start dialog. The user's choice leads to opening a file,
' reading an SD card, or initAfterDeviceSearch, which creates the device, negotiates the baud rate
' where needed and calls TransferData to pull the data and rebuild the main views. The DeviceModel
' singleton (CurrentDevice, PortCommunication) and Deklarationen.prDeviceHandle are the state
' shared by these methods. ToolStrip1 and MnuCommunication stay disabled during a search and are
' re-enabled in Finally blocks.
Imports System.Runtime.InteropServices.Marshal

Imports log4net

Imports ObdeRa.CommunicationModel
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class FrmMain
	Inherits System.Windows.Forms.Form

#Region "Members"

    'Public Property LoadingCanceledByUser As Boolean

    Private Function GetNewCSWData() As Boolean
        Dim l_deviceType As ProcessorType
        Dim l_identifiedDevice As BreathDevice
        Try
            ' The form-level file sections are filled before the device is identified, so they
            ' hold the file's data even when the name is not accepted and loading passes to
            ' GetOldCSWData.
            FileVersion = m_deviceFileData.CurrentPatient.FileVersion
            ' When this yields Nothing, the Else branch below hands the whole load to
            ' GetOldCSWData instead of the steps that follow.
            l_identifiedDevice = AcceptedDevices.getAcceptedDevice(m_deviceFileData.CurrentPatient.DeviceName)
            FileID = m_deviceFileData.CurrentPatient.memoryFileInfo
            DeviceID = m_deviceFileData.CurrentPatient.memoryDeviceInfo
            DeviceParameterData = m_deviceFileData.CurrentPatient.memoryDevicePara
            PatientData = m_deviceFileData.CurrentPatient.memoryPatientData

            ' The processor type comes from the parameter block and is set on the identified
            ' device before CreateDevice uses it.
            l_deviceType = getProzessorTypeInfo(DeviceParameterData)

            If (Not IsNothing(l_identifiedDevice)) Then
                l_identifiedDevice.SoftwareVersion = m_deviceFileData.CurrentPatient.SwVersion
                l_identifiedDevice.SerialNumber = New SerialNumber(m_deviceFileData.CurrentPatient.SerialNumber)
                l_identifiedDevice.ProcessorType = l_deviceType
                l_identifiedDevice.RCIprotocolVersion = m_deviceFileData.CurrentPatient.RCIversion
                ' CreateDevice is expected to place a device in DeviceModel.CurrentDevice. The
                ' check below returns False when none is there, before prDeviceHandle is touched.
                CreateDevice(l_identifiedDevice)

                If (Not IsNothing(ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice) And Not IsNothing(m_deviceFileData.CurrentPatient)) Then
                    ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SerialNumber = New SerialNumber(m_deviceFileData.CurrentPatient.SerialNumber)
                    ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion = m_deviceFileData.CurrentPatient.SwVersion
                    ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.selectedMode = m_deviceFileData.getSelectedMode(m_deviceFileData.CurrentPatient.memoryDevicePara)
                    ' FileVersion 3 marks the data source as PDB and versions 4 and 5 as
                    ' SD_Device. Any other version leaves DataSource as CreateDevice set it.
                    If m_deviceFileData.CurrentPatient.FileVersion = 3 Then
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource = DeviceGroup.PDB
                    ElseIf m_deviceFileData.CurrentPatient.FileVersion = 4 Or m_deviceFileData.CurrentPatient.FileVersion = 5 Then
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource = DeviceGroup.SD_Device
                    End If
                    ' Data read from a file always puts the device in the OFFLINE state, whatever
                    ' its source.
                    ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.OFFLINE

                    m_progressView.registerStatisticModelListener()
                Else
                    Return False
                End If

                If Not IsNothing(m_deviceFileData.CurrentPatient.memoryDevicePara) Then
                    ' The file's parameters go into the handle first, so PlausibilityPara and
                    ' DevicePara below reflect the file rather than earlier data.
                    Deklarationen.prDeviceHandle.WriteDeviceParameters(0, m_deviceFileData.CurrentPatient.memoryDevicePara)

                    ' Implausible parameters only produce a warning, built from language texts 4,
                    ' 34 and 35 around the code 1060. Loading continues either way.
                    If (Deklarationen.prDeviceHandle.PlausibilityPara = False) Then
                        MsgBox(PRFrmMain.IniLng(4) + "1060" + vbNewLine + PRFrmMain.IniLng(34) + vbNewLine + PRFrmMain.IniLng(35), _
                               MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, _
                               ProgName)
                    End If

                    ' For CI-protocol devices, the mode read from the handle's Mode parameter
                    ' replaces the value getSelectedMode set earlier.
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.IsCIProtocoll Then
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.selectedMode = Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value
                    End If
                End If

                ' The guard keeps a -1 index from being used for the lookup. This step runs even
                ' when the file had no parameter block.
                If ParaNames.EEPROMSaveType <> -1 Then
                    ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Deklarationen.prDeviceHandle.DevicePara(ParaNames.EEPROMSaveType).Value
                End If

                ' APC log data is interpreted together with the parameter history list from the
                ' same patient record.
                ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DeviceLogs.interpretAPCLogs(m_deviceFileData.CurrentPatient.memoryAPCData, m_deviceFileData.CurrentPatient.ParaArraysHistoryList)

                If Not IsNothing(m_deviceFileData.CurrentPatient.memoryPatientData) Then
                    ' The same patient data is written once with False and once with True as the
                    ' first argument.
                    Deklarationen.prDeviceHandle.WritePatientData(False, m_deviceFileData.CurrentPatient.memoryPatientData)
                    Deklarationen.prDeviceHandle.WritePatientData(True, m_deviceFileData.CurrentPatient.memoryPatientData)
                End If

            Else
                ' A device name that is not accepted is read through the older loader, and its
                ' result becomes this function's result.
                If Not GetOldCSWData() Then
                    Return False
                End If
            End If
        Catch e As Exception
            ' Every exception, including one from GetOldCSWData, is logged here and turned into a
            ' False result.
            log.ErrorFormat("error in Method GetNewCSWData " + e.ToString, e.StackTrace)
            Return False
        End Try
        ' The explicit Return False paths report failure. An exception is logged in the Catch
        ' and the caller gets False.
        Return True
    End Function

    ''' <summary>
    ''' Returns False only when no data set is passed. Refusals with a warning and exceptions still
    ''' return True, so the result tells whether a preset was given, not whether it was applied.
    ''' </summary>
    Private Function GetPresetData(ByVal SecondaryDeviceFileData As DeviceFileData) As Boolean
        Dim ret As Boolean = False
        Try
            ' Exit Function returns ret, which is still False here.
            If IsNothing(SecondaryDeviceFileData) Then
                ret = False
                Exit Function
            End If
            If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Dim strmsg = ResourceTools.getResourceString(PRFrmMain.IniLng, 110, "Preset data cannot be used.")
                strmsg = strmsg + Environment.NewLine + ResourceTools.getResourceString(PRFrmMain.IniLng, 111, "Please load or generate device data first.")
                MessageBox.Show(strmsg, Deklarationen.ProgName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return True
            ElseIf ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID <> SecondaryDeviceFileData.CurrentPatient.DeviceName Or ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion < SecondaryDeviceFileData.CurrentPatient.SwVersion Then
                Dim strmsg = ResourceTools.getResourceString(PRFrmMain.IniLng, 110, "Preset data cannot be used.")
                strmsg = strmsg + Environment.NewLine + ResourceTools.getResourceString(PRFrmMain.IniLng, CONST_COMPLIANCE, "Data set is invalid for current device.")
                MessageBox.Show(strmsg, Deklarationen.ProgName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return True

            ElseIf ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState <> ObdeRa.devicedef.OnlineState.ONLINE Then
                Dim strmsg = ResourceTools.getResourceString(PRFrmMain.IniLng, 110, "Preset data cannot be used.")
                strmsg = strmsg + Environment.NewLine + ResourceTools.getResourceString(PRFrmMain.IniLng, CONST_GRENZE, "Invalid operation on backup data.")
                MessageBox.Show(strmsg, Deklarationen.ProgName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return True

            End If

            ' The preset is written before DesignView builds the settings view from the handle. It
            ' is written again after it, so the preset values are what the handle holds once the
            ' controls are built.
            Deklarationen.prDeviceHandle.WritePresetParameters(SecondaryDeviceFileData.CurrentPatient.memoryDevicePara)
            Deklarationen.prDeviceHandle.DesignView(prFrmSettings)
            Deklarationen.prDeviceHandle.WritePresetParameters(SecondaryDeviceFileData.CurrentPatient.memoryDevicePara)
            ' What the settings controls do when a value is set in them (saveParaChanges): a value
            ' other than the device's is marked to be sent.
            For k As Integer = 0 To UBound(Device.DevicePara)
                ' Example: Value 12 against Saved 10 sets Changed to 1. Flags of equal pairs are
                ' left as they were, not reset to 0.
                If Device.DevicePara(k).Value <> Device.DevicePara(k).Saved Then Device.DevicePara(k).Changed = 1
            Next
        Catch e As Exception
            log.ErrorFormat("error in Method GetPresetData " + e.ToString, e.StackTrace)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Readies the UI after a file load: patient data counts as saved, Save is disabled while Save
    ''' As is enabled, and the caption becomes program name, " - ", then captionText. The hidden
    ''' settings view is built only when it is not yet initialized, and the Patient view is then
    ''' selected.
    ''' </summary>
    Private Sub SetFramesAfterFileOpening(ByVal captionText As String)
        Try
            Deklarationen.prDeviceHandle.PatDataSave = True
            designMainView()
            designLeftPanelMainMenu()

            PRFrmMain.MnuSaveAs.Enabled = True
            PRFrmMain.MnuSave.Enabled = False
            PRFrmMain.Text = Deklarationen.ProgName + " - " + captionText

            If (Not prFrmSettings.IsInitialized) Then
                prFrmSettings.Visible = False
                prDeviceHandle.DesignView(prFrmSettings)
            End If

            ChangeFrameSelectionByEnum(MainViews.Patient)
        Catch e As Exception
            log.Error("error in Method SetFramesAfterOpening", e)
        End Try
    End Sub

    ''' <summary>
    ''' Views must exist before their language listeners are registered and before addEventHandler
    ''' runs. The splash screen is closed only after the main UI is built.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            designMainView()

            createViews()
            m_therapyCalendarView.registerLanguageChangeListener()
            m_therapyInformationsView.registerLanguageChangeListener()
            m_statisticView.registerLanguageChangeListener()
            addEventHandler()
            m_Splashscreen.Close()
        Catch ex As Exception
            log.ErrorFormat("Error in Eventhandler FrmMain_Load " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The start dialog opens from Shown rather than Load, so it appears modally over an already
    ''' visible main form.
    ''' </summary>
    Private Sub FrmMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            startAutomaticSearchDialog()
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler FrmMain_Shown " + ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the current session and searches again. With connectWithKnownDevice and a device the
    ''' user chose earlier, it first tries to reconnect, and only a matching serial number counts as
    ''' success. Every other outcome closes the port and restarts the automatic search and the start
    ''' dialog.
    ''' </summary>
    Public Sub closeAllAndSearchAgain(ByVal connectWithKnownDevice As Boolean)
        Try
            Try
                Dim l_connectedDevice As ObdeRa.devicedef.DeviceIdentity

                ' If closing is not permitted, nothing changes. The Finally still re-enables the
                ' toolbar and menu.
                If Not CheckPermissionToCloseAndClose() Then Exit Sub

                ToolStrip1.Enabled = False
                MnuCommunication.Enabled = False
                LoadingCanceledByUser = False
                If connectWithKnownDevice Then
                    If (Not m_DeviceSearcher.SelectedDeviceIdentityByUser Is Nothing) Then
                        Dim headertext As String = ResourceTools.getResourceString(IniLng, 1, "Data Import")
                        Dim text As String = ResourceTools.getResourceString(BootLng, 36, "Search Device ...")
                        Dim buttontext As String = ResourceTools.getResourceString(BtnLng, 3, "Cancel")

                        RaiseEvent SetProgressView(headertext, text, 50, buttontext, True)
                        RaiseEvent ShowProgressView()
                        RaiseEvent RaiseProgressBar()

                        l_connectedDevice = m_DeviceSearcher.connectWithKnownDevice()

                        LoadingCanceledByUser = False
                        If Not l_connectedDevice Is Nothing Then
                            ' An empty result is reported only when the search was not cancelled.
                            ' A cancelled search or a Nothing result falls through silently to the
                            ' new search.
                            If l_connectedDevice.IsEmpty And Not m_DeviceSearcher.SearchingCanceled Then
                                MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 12, "The connection couldn't be rebuilt."), MsgBoxStyle.Critical)
                            ElseIf Not l_connectedDevice.IsEmpty And Not m_DeviceSearcher.SearchingCanceled Then
                                ' Reconnecting succeeds only when the serial number of the found
                                ' device equals that of the one the user chose before.
                                If l_connectedDevice.SerialNumber.Equals(m_DeviceSearcher.SelectedDeviceIdentityByUser.SerialNumber) Then
                                    initAfterDeviceSearch(l_connectedDevice)
                                    ' Exit Sub skips closing the port and the new search.
                                    ' TransferData's Finally closes the progress view on the
                                    ' successful path.
                                    Exit Sub
                                Else
                                    Dim text1 As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 10, "It's a different device.")
                                    Dim text2 As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 12, "The connection couldn't be rebuilt.")
                                    MsgBox(text1 + System.Environment.NewLine + text2, MsgBoxStyle.Critical)
                                End If
                            End If
                        End If
                    End If
                End If
                RaiseEvent CloseProgressView()
                ' The current port is closed before a new automatic search thread starts.
                ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.close()

                m_StartDialog.initAsDeviceSearchingDialog()
                m_DeviceSearcher.startAutomaticDeviceSearchingThread()
                ' Runs inside this Try, so its own Finally re-enables the controls and this
                ' method's Finally does it again.
                startAutomaticSearchDialog()
            Catch e As Exception
                log.ErrorFormat("error, while searching for an Device in Method: closeAllAndSearchAgain " + e.ToString, e.StackTrace)
            End Try
        Finally
            ToolStrip1.Enabled = True
            MnuCommunication.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the start dialog modally, waits for all search threads, then acts on the chosen
    ''' action. Any action other than file or SD loading counts as a device choice, even when
    ''' SelectedDeviceIdentityByUser is Nothing, which initAfterDeviceSearch handles by going
    ''' offline.
    ''' </summary>
    Private Sub startAutomaticSearchDialog()
        Try
            Try
                ToolStrip1.Enabled = False
                MnuCommunication.Enabled = False
                m_StartDialog.ShowDialog(Me)
                Me.Cursor = Cursors.WaitCursor
                ' Joining the search threads before reading SelectedDeviceIdentityByUser means the
                ' identity and the port are no longer in use by a search.
                m_DeviceSearcher.joinWithAllSearchingThreads()
                Me.Cursor = Cursors.Default
                LoadingCanceledByUser = False
                If m_StartDialog.SelectedAction = FrmStart.UserActions.FileLoading Then
                    OpenFile()
                ElseIf m_StartDialog.SelectedAction = FrmStart.UserActions.SDLoading Then
                    Me.readSDCard()
                Else
                    initAfterDeviceSearch(m_DeviceSearcher.SelectedDeviceIdentityByUser)
                End If
            Catch e As Exception
                log.ErrorFormat("error in Method startAutomaticSearchDialog " + e.ToString(), e.StackTrace)
                ' The wait cursor would otherwise stay if the dialog or the join throws.
                Me.Cursor = Cursors.Default
            End Try
        Finally
            ToolStrip1.Enabled = True
            MnuCommunication.Enabled = True
        End Try
    End Sub

    Private Sub searchDeviceManually()
        Try
            If Not CheckPermissionToCloseAndClose() Then Exit Sub

            ' Nothing or an empty identity is passed on as is, and initAfterDeviceSearch turns
            ' either into GoOfflineAndClose.
            Dim l_deviceIdentity = m_DeviceSearcher.SearchDeviceManually()
            initAfterDeviceSearch(l_deviceIdentity)
        Catch e As Exception
            log.ErrorFormat("error in Method searchDeviceManually " + e.ToString, e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Three failure cases end in GoOfflineAndClose: no identity, an empty identity, and a device
    ''' type CreateDevice does not support. Only the last shows a message.
    ''' </summary>
    Private Sub initAfterDeviceSearch(ByVal aDeviceIdentity As DeviceIdentity)
        Try
            If Not aDeviceIdentity Is Nothing Then
                If Not aDeviceIdentity.IsEmpty Then
                    ' The identity's port communicator becomes the model's port before
                    ' CreateDevice, so the new device and the later negotiation use that port.
                    ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication = aDeviceIdentity.PortSpezificCommunicator
                    CreateDevice(aDeviceIdentity)

                    If Not IsNothing(ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice) Then
                        registerDevicePortListener()
                        ObdeRa.devicelog.DeviceModel.getInstance().ConnectionState = OnlineState.ONLINE

                        RaiseEvent registerProgressViewListener()

                        ' Only devices without the CI protocol get a baud rate negotiation on the
                        ' current port before the transfer. The cursor shows waiting meanwhile.
                        If (Not ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.IsCIProtocoll) Then
                            log.InfoFormat(ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Port + ": >> A device was selected on current port. A fault back time elapsed at device is adopted. A baudrate negotiation will start anyway...")
                            Me.Cursor = Cursors.WaitCursor
                            ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.getRCIDeviceWithBaudrateNegotiation(ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.PortInfo)
                            Me.Cursor = Cursors.Arrow
                        End If
                        TransferData()
                    Else
                        Online = False
                        MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 26, "This type of device is not supported by TRENDset."), MsgBoxStyle.Critical)
                        log.ErrorFormat("Error: This type of device is not supported by TRENDset.  method: initAfterDeviceSearch ")
                        log.Info("If online, shutting down current online session.")
                        GoOfflineAndClose()
                    End If
                Else
                    log.ErrorFormat("Error: Device identity is empty during device initialisation: method initAfterDeviceSearch ")
                    log.Info("If online, shutting down current online session.")
                    GoOfflineAndClose()
                End If
            Else
                log.Info("No device for initialisation available.")
                log.Info("If online, shutting down current online session.")
                GoOfflineAndClose()
            End If
        Catch e As Exception
            log.ErrorFormat("error in Method initAfterDeviceSearch " + e.ToString(), e.StackTrace)
            ' Resets the cursor if the negotiation throws after the wait cursor was set.
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Restores a minimized window, runs TransferMain, then rebuilds the main views. TransferMain
    ''' can leave no current device, so the device is checked again. Only when one remains are the
    ''' regular connection requests started and the Patient view selected.
    ''' </summary>
    Private Sub TransferData()
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Maximized
            End If

            If (Not ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                TransferMain()

                If (Not ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                    designMainView()
                    designLeftPanelMainMenu()
                    catchParameterChangedStatus()

                    ' Starts the periodic CONNECTION requests on the device's port only after the
                    ' views and the parameter change status are set up.
                    ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.start(ObdeRa.devicecom.RegularyDataRequester.RequestType.CONNECTION, True)

                    If (Not prFrmSettings.IsInitialized) Then
                        prFrmSettings.Visible = False
                        prDeviceHandle.DesignView(prFrmSettings)
                    End If
                    ChangeFrameSelectionByEnum(MainViews.Patient)
                Else
                    designMainView()
                    designLeftPanelMainMenu()
                End If
            Else
                designMainView()
                designLeftPanelMainMenu()
            End If
            SetStatusLabel()
            UpdateMainCaption()
        Catch e As Exception
            log.Error("error, while tried to search device and transfer data and init MainGUI", e)
        Finally
            ' Closes the progress view that closeAllAndSearchAgain opened, whether the transfer
            ' succeeded or threw.
            RaiseEvent CloseProgressView()
        End Try
    End Sub

    Public Sub MnuASearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuASearch.Click
        Try
            log.Info("User action:  MnuASearch_Click")
            ' False skips the attempt to reconnect to the previously chosen device and goes
            ' straight to a new automatic search.
            closeAllAndSearchAgain(False)
        Catch ex As Exception
            log.Error("error, while searching for an Device in Method: MnuASearch_Click ", ex)
        End Try
    End Sub

    Private Sub MnuMSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMSearch.Click
        log.Info("User action:  MnuMSearch_Click")
        ' Exceptions are caught inside searchDeviceManually, so none are handled here.
        searchDeviceManually()
    End Sub

    Public Sub MnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSave.Click
        log.Info("User action:  MnuSave_Click")
        ' Saving to the existing file is delegated with the same sender and event arguments.
        saveExistentFile(sender, e)
    End Sub

#End Region
End Class
