' Handles the main form's menu, toolbar and SD-card commands, reacts to device events, and loads
' files in the older chunked CSW format. Device events can arrive on worker threads, so each
' handler re-posts itself to the UI thread with BeginInvoke before it shows dialogs or changes
' menus. The SD watch timer, the online state of the current device in the DeviceModel singleton,
' and the flag that blocks overlapping parameter dialogs are shared between these handlers.
' OpenCswFile reads the binary file chunk by chunk into shared arrays and checks a running
' checksum. EnsureAvailable guards each chunk read.
Option Strict Off

Imports System.Threading
Imports ObdeRa.common
Imports ObdeRa.eventhandling
Imports ObdeRa.gui
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.devicecom
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports FormatLibrary
Imports log4net

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens the end-check dialog, but only in service mode 2 and only when the connected device
    ''' has big type 9; any other big type does nothing.
    ''' </summary>
    Private Sub MnuViews_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles MnuViews.Click
        Try
            log.Info("User action:  MnuViews_Click")

            ' Outside service mode 2 the menu item has no effect, and nothing is logged beyond the
            ' user action.
            If ServiceMode <> 2 Then Exit Sub

            If Online = False Then
                ' When offline, the user can start a device search, and the handler then returns
                ' whatever the answer, so the dialog is never shown without a connection.
                If MsgBox(PRFrmMain.IniLng(7) & vbNewLine & PRFrmMain.IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
                Exit Sub
            End If

            If GetDeviceBigType() = 9 Then
                prFrmEndcheck = New FrmEndcheck
                ' ShowDialog with Me as owner makes the dialog modal, so this handler waits here
                ' until the end-check form closes.
                prFrmEndcheck.ShowDialog(Me)
            End If

        Catch ex As Exception
            ' Errors are only reported when Debugvar is set; otherwise they are swallowed.
            If Debugvar Then ErrorMessage("MnuViews_Click, " & ex.ToString, "FrmMain.vb")
        End Try
    End Sub

    Private Sub mnuSDsearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSDsearch.Click
        log.Info("User action:  mnuSDsearch_Click")
        readSDCard()
    End Sub

    Private Sub MnuSDInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSDInit.Click
        log.Info("User action:  mnuSDInit_Click")
        InitializeSDCard()
    End Sub

    Private Sub onStartSDwatchTimer()
        ' The SD card is polled every 500 ms through onSDTimerEvent.
        m_SDwatchTimer.Interval = 500
        m_SDwatchTimer.Start()
    End Sub

    ' ''' <summary>
    ' ''' watchtimer to check correct sd-access in sd-devices.
    ' ''' </summary>
    ' ''' <param name="sender"></param>
    ' ''' <param name="e"></param>
    ' ''' <remarks></remarks>
    Private Sub onSDTimerEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_SDwatchTimer.Tick
        ' Runs on each timer tick. When the SD path is gone, all open data is closed and freed
        ' before the error box appears, so no view goes on working with a card that has been
        ' removed.
        If Not m_deviceFileData.isSdPathAvailable Then
            'no sd card was found, interrupt all actions and put controll into searchmode
            CloseAndFreeAll()
            Dim msg As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 77, "No SD-Card found.")
            MessageBox.Show(msg, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub onSDFormattingStarts()
        If DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
            ' Only an online device whose data source is PDB, SD_Device or SD_INIT is taken
            ' offline before formatting; other devices are left as they are.
            If DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE And (DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.PDB Or DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Or DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_INIT) Then
                GoOfflineAndClose()
                ' The watch timer is stopped after going offline, so the periodic check does not
                ' react to the card while it is being formatted.
                m_SDwatchTimer.Stop()               'deaktivier periodische check function cause offline mode
            End If
        End If
    End Sub

    ' ''' <summary>
    ' ''' called by eventhandling to abort the threaded sd-data upload
    ' ''' </summary>
    ' ''' <remarks></remarks>
    Private Sub onSDdataUploadAbort()
        Try
            ' Aborting the upload only closes the status strip progress bar; a failure here is
            ' logged and not passed on to the event source.
            CloseStatusStripProgressbar()
        Catch ex As Exception
            log.Error("error, while tried to abort an threaded DataLoading in Method: onSDdataUploadAbort" + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Format SD-Card
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MnuSDFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSDFormat.Click
        Try
            log.Info("User action:  MnuSDFormat_Click")

            ' The whole format run, including any prompts, is handed to m_deviceFileData; this
            ' handler only logs and catches errors.
            m_deviceFileData.runSDFormatProzess()

        Catch ex As Exception
            log.ErrorFormat("Error in Eventhandler MnuFormatSDCard_Click, " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub leftPanelMainMenuClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim pic As Control
            Dim panelWithContent As Panel
            pic = sender

            ' Clicks on the "ButtonLabel" or "pic" child are mapped to their parent panel, so
            ' changeFrameSelectionByButton always receives the panel that holds the button
            ' content, whichever part was clicked.
            If pic.Name = "ButtonLabel" Or pic.Name = "pic" Then
                panelWithContent = pic.Parent
            Else
                panelWithContent = pic
            End If

            changeFrameSelectionByButton(panelWithContent)
        Catch ex As Exception
            log.ErrorFormat("Error in Method: leftPanelMainMenuClickHandler, " + ex.ToString, "FrmMain.vb")
        End Try
    End Sub

    Private Sub OnThreadComplianceTherapyInterpreted()
        ' Each interpreted compliance therapy step moves the status progress bar forward once.
        raiseStatusProgessbar()
    End Sub

    Private Sub OnParameterChanged()
        Try
            ' InvokeRequired on PnlTop tells whether this call came from a worker thread; in that
            ' case the Else branch queues the same method on the UI thread and returns at once.
            If Not PnlTop.InvokeRequired Then
                ' safety call this event only in the main UI thread
                log.InfoFormat(">> FrmMain, event 'ParameterChanged' on device was catched ")

                Dim msg As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 42, "Die Einstellungen des Gerätes wurden verändert.")
                Dim msgInfo As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 43, "Möchten Sie die Daten neu einlesen?")

                'only show error message when no error message is already shown
                If m_showErrorMessage Then
                    ' The flag is cleared before the Yes/No box so that a second ParameterChanged
                    ' event that arrives while it is open is skipped. The Finally block sets it
                    ' back even if re-reading the parameters throws.
                    m_showErrorMessage = False
                    Try
                        If MsgBox(msg & ControlChars.CrLf & msgInfo, MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                            ' On Yes, the parameters are read from the device first and then the
                            ' current device data is refreshed; the refresh depends on the
                            ' parameters just read.
                            readParametersFromDevice()
                            updateCurrentDeviceData(False, True)
                        End If
                    Finally
                        m_showErrorMessage = True
                    End Try
                End If
            Else
                ' BeginInvoke is asynchronous, so the worker thread that raised the event does not
                ' wait for the user to answer the dialog.
                Dim d = New ParameterChangedDelegate(AddressOf OnParameterChanged)
                BeginInvoke(d, New Object() {})
            End If

        Catch ex As Exception
            log.ErrorFormat("error while catched parameter change event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnConnectionLose()
        Try
            If Not PnlTop.InvokeRequired Then
                ' safety call this event only in the main UI thread
                log.InfoFormat(">> FrmMain, event 'ConnectionLose' was catched ")

                Dim msg As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 8, "Die Verbindung zum Gerät ist unterbrochen.")
                Dim msgInfo As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 9, "Bitte stellen Sie die Verbindung erneut her.")

                ' Yes closes everything and searches again with True; No takes the device offline
                ' and closes its data.
                If MsgBox(msg & ControlChars.CrLf & msgInfo, MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                    closeAllAndSearchAgain(True)
                Else
                    GoOfflineAndClose()
                End If
            Else
                Dim d = New ConnectionLoseDelegate(AddressOf OnConnectionLose)
                BeginInvoke(d, New Object() {})
            End If

        Catch ex As Exception
            log.ErrorFormat("error while catched parameter change event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnDeviceConnectionChanged()
        Try
            If Not PnlTop.InvokeRequired Then
                ' safety call this event only in the main UI thread
                log.InfoFormat(">> FrmMain, event 'DeviceConnectionChanged' was catched ")

                Dim msg As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 10, "Es ist ein anderes Gerät.")
                Dim msgInfo As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 11, "Die Daten werden jetzt gelöscht.")

                ' An exclamation box only offers OK, so answering it leads to
                ' closeAllAndSearchAgain(False), which discards the data of the previous device.
                If MsgBox(msg & ControlChars.CrLf & msgInfo, MsgBoxStyle.Exclamation, ProgName) = MsgBoxResult.Ok Then
                    closeAllAndSearchAgain(False)
                Else
                    GoOfflineAndClose()
                End If
            Else
                Dim d = New DeviceConnectionChangedDelegate(AddressOf OnDeviceConnectionChanged)
                BeginInvoke(d, New Object() {})
            End If

        Catch ex As Exception
            log.ErrorFormat("error while catched device changed event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnWrongRealtime()
        Try
            If Not PnlTop.InvokeRequired Then
                ' safety call this event only in the main UI thread
                log.InfoFormat(">> FrmMain, event 'WrongRealtimeData' was catched ")

                Dim msgInfo As String
                Dim msg As String = (common.ResourceTools.getResourceString(PRFrmMain.IniLng, 59, "Die Daten für das Echtzeit-Monitoring sind fehlerhaft."))
                msgInfo = (common.ResourceTools.getResourceString(PRFrmMain.IniLng, 60, "Bitte überprüfen sie die Verbindung zum Gerät."))

                MsgBox(msg & ControlChars.CrLf & msgInfo, MsgBoxStyle.Exclamation, common.CommonTools.getApplicationName())
                ' After the warning, the regular requester is restarted with the CONNECTION
                ' request type, which sets realtime polling on the same device back in motion.
                deviceModel.getInstance().PortCommunication.RegularRequester.start(RegularyDataRequester.RequestType.CONNECTION, True)
            Else
                Dim d = New WrongRealtimeDataDelegate(AddressOf OnWrongRealtime)
                BeginInvoke(d, New Object() {})
            End If
        Catch ex As Exception
            log.ErrorFormat("error while catched wrong realtime data event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnRealtimeStarted()
        Try
            If Not PnlTop.InvokeRequired Then
                ' safety call this event only in the main UI thread
                log.InfoFormat(">> FrmMain, event 'RealtimeStarted' was catched ")

                ' Settings and communication menus stay disabled while realtime monitoring runs;
                ' OnRealtimeStopped enables them again.
                MnuSettings.Enabled = False
                MnuCommunication.Enabled = False
            Else
                Dim d = New RealtimeStartedDelegate(AddressOf OnRealtimeStarted)
                BeginInvoke(d, New Object() {})
            End If

        Catch ex As Exception
            log.ErrorFormat("error while catched real time started event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub OnRealtimeStopped()
        Try
            If Not PnlTop.InvokeRequired Then
                ' safety call this event only in the main UI thread
                log.InfoFormat(">> FrmMain, event 'RealtimeStopped' was catched ")

                MnuSettings.Enabled = True
                MnuCommunication.Enabled = True
            Else
                Dim d = New RealtimeStoppedDelegate(AddressOf OnRealtimeStopped)
                BeginInvoke(d, New Object() {})
            End If
        Catch ex As Exception
            log.ErrorFormat("error while catched real time stopped event, error: {0}, stackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub ToolStripBtnPara_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        log.Info("User action:  ToolStripBtnPara_Click")
        showParameterPopup()
    End Sub

    Private Sub OnParameterPopupVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The True value is held in a variable so that the second Case matches a visible popup:
        ' visible minimizes the main window, hidden maximizes it again.
        Dim varValueTofindItem As Boolean = True
        Try
            With Deklarationen.prFrmParameterPopup
                Select Case .Visible
                    Case False
                        Me.WindowState = FormWindowState.Maximized
                    Case varValueTofindItem
                        Me.WindowState = FormWindowState.Minimized
                End Select
            End With

        Catch ex As Exception
            log.ErrorFormat("Error in Method: OnParameterPopupVisibleChanged, " + ex.ToString, "FrmMain.vb")
        End Try
    End Sub

#Region "Toolbutton Methods"

    Private Sub TSButtonSearchDevice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonSearchDevice.Click
        log.Info("User action:  TSButtonSearchDevice_Click")
        ' False is passed here, the same value OnDeviceConnectionChanged uses, while a lost
        ' connection that the user confirms passes True.
        closeAllAndSearchAgain(False)
    End Sub

    Private Sub TSButtonParaPopup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonParaPopup.Click
        log.Info("User action:  TSButtonParaPopup_Click")

        ' Without a current device the button does nothing, not even the search prompt.
        If deviceModel.getInstance().CurrentDevice Is Nothing Then Return

        If deviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
            ' The parameter popup opens only for an online device; offline, the user is offered a
            ' device search instead.
            openParaPopup()
        Else
            If MsgBox(PRFrmMain.IniLng(7) & vbNewLine & PRFrmMain.IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then PRFrmMain.MnuASearch_Click(sender, e)
        End If
    End Sub

    Private Sub TSButtonClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonClose.Click
        log.Info("User action:  TSButtonClose_Click")
        CheckPermissionToCloseAndClose()
    End Sub

    Private Sub TSButtonOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonOpen.Click
        log.Info("User action:  TSButtonOpen_Click")
        OpenFile()
    End Sub

    Private Sub TSButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonSave.Click
        log.Info("User action:  TSButtonSave_Click")
        saveExistentFile(sender, e)
    End Sub

    Private Sub TSButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSButtonPrint.Click
        log.Info("User action:  TSButtonPrint_Click")
        ' m_printingView is reused and shown modally, so it must exist before the toolbar button
        ' can be used.
        m_printingView.ShowDialog(Me)
    End Sub

#End Region

    Public Sub PrepareTherapieInfoData()
        ' Initialization runs only when a therapy information view exists and has not yet been
        ' shown for the current device, so later calls for the same device keep the state already
        ' prepared.
        If m_therapyInformationsView IsNot Nothing Then
            If Not m_therInfoViewOfCurDeviceAlreadyShown Then m_therapyInformationsView.InititalizeBeforeShowing()
        End If
    End Sub

    Public Sub PrepareStatisticalData()
        ' Does nothing when no statistic view exists.
        If m_statisticView IsNot Nothing Then m_statisticView.PrepareDataList()
    End Sub

    Private Sub readDeviceData()
        ' The TherapyData flag is cleared before any check, so it is False even when the method
        ' returns early or fails.
        TherapyData = False
        ' Records whether the port is held, so that the Catch block releases it only when this
        ' method engaged it.
        Dim portEngaged As Boolean = False

        Try
            If deviceModel.getInstance().CurrentDevice Is Nothing Then Return
            With deviceModel.getInstance().CurrentDevice

                ' EINLESEN AUS DEM 4-CPAP
                If .OnlineState = OnlineState.ONLINE And .DataSource Is DeviceGroup.CPAP Then
                    ' The current port is engaged for the whole transfer. Every exit path below
                    ' disengages it: unsaved changes, normal completion, or an exception.
                    deviceModel.getInstance().PortCommunication.engageCurPort()
                    portEngaged = True
                    ' When changes have not been saved, the read is abandoned so that device data
                    ' does not overwrite them.
                    If prDeviceHandle.IsAllChangesSaved = False Then
                        deviceModel.getInstance().PortCommunication.disengageCurPort()
                        Exit Sub
                    End If
                    CheckScrollBar = False
                    ' TransferMain runs with CheckScrollBar turned off; afterwards the port is
                    ' released and the patient view is brought forward and selected.
                    TransferMain()
                    deviceModel.getInstance().PortCommunication.disengageCurPort()
                    portEngaged = False
                    prFrmPatient.BringToFront()
                    prDeviceHandle.DesignView(prFrmPatient)
                    ChangeFrameSelectionByEnum(MainViews.Patient)
                Else
                    ' When the device is not online or its data source is not the CPAP group
                    ' instance (compared by reference with Is), the user is offered a device
                    ' search.
                    If MsgBox(IniLng(7) & vbNewLine & IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then MnuASearch_Click(Nothing, Nothing)
                End If
            End With
        Catch ex As Exception
            log.Error("error while trying to read memory from device {0}" & ex.StackTrace)
            If portEngaged Then deviceModel.getInstance().PortCommunication.disengageCurPort()
        End Try
    End Sub

    ' ''' <summary>
    ' ''' ''Öffnen einer Datei
    ' ''' </summary>
    ' ''' <param name="path"></param>
    ' ''' <returns>True wenn die Kontrollsumme der Datei stimmt</returns>
    ' ''' <remarks>
    ' ''' Wenn die Datei Format ist Alt (*.csw) die Kontrollsumme wird auch überprüfen.
    ' ''' </remarks>
    Public Shared Function OpenCswFile(ByVal path As String) As Boolean

        ' The checksum is the sum of every chunk type, every payload length and every payload
        ' byte. The four stored checksum bytes are never added to it.
        Dim FileCheckSum As Integer
        Dim CalculateSum As Integer
        Dim SumCheckSum(3) As Byte
        ' Starts as False, so the function returns False when an exception is caught below.
        OpenCswFile = False

        Dim MyFileStream As FileStream
        MyFileStream = Nothing

        Try

            Dim i As Integer = 0

            MyFileStream = File.OpenRead(path)

            Dim reader As BinaryReader = New BinaryReader(MyFileStream)

            ' Each chunk begins with a 2-byte little-endian type. Chunk types 100 and 108 to 111
            ' carry a 4-byte little-endian length L followed by L+1 payload bytes, because L is
            ' the last index and not a count. Type 700 carries the 4-byte checksum. Any other type
            ' reads nothing more, so the next two bytes are taken as the next chunk type.
            While MyFileStream.Position < MyFileStream.Length
                Dim ChunkTyp As Long
                Dim ChunkLängeV As Long

                Dim DataByte() As Byte = Nothing

                ' The first byte read is the low byte: bytes 6C 00 give 108, and BC 02 give 700.
                ChunkLängeV = reader.ReadByte + reader.ReadByte * 256

                CalculateSum = CalculateSum + ChunkLängeV

                ChunkTyp = ChunkLängeV

                Select Case ChunkTyp
                    Case 108 'File Version
                        ' Example: length bytes 02 00 00 00 give L = 2, so 3 bytes are read. With
                        ' payload 1, 2, 3 the sum grows by 108 + 2 + 6 = 116.
                        ChunkLängeV = reader.ReadByte + reader.ReadByte * 256 + reader.ReadByte * 65536.0 + reader.ReadByte * 16777216.0
                        ' Checks that L+1 bytes remain before the array is sized, so a length
                        ' larger than the file throws and ends the read with False.
                        EnsureAvailable(MyFileStream, ChunkLängeV + 1)
                        ReDim DataByte(ChunkLängeV)
                        DataByte = reader.ReadBytes(ChunkLängeV + 1)
                        CalculateSum = CalculateSum + ChunkLängeV
                        For i = 0 To ChunkLängeV
                            CalculateSum = CalculateSum + DataByte(i)
                            ' FileID is not resized, so only the bytes that fit its existing upper
                            ' bound are kept. All payload bytes still count toward the checksum.
                            If UBound(FileID) >= i Then
                                FileID(i) = DataByte(i)
                            End If
                        Next
                    Case 109 'Device ID
                        ChunkLängeV = reader.ReadByte + reader.ReadByte * 256 + reader.ReadByte * 65536.0 + reader.ReadByte * 16777216.0
                        ' With L = 0 for these chunks no payload byte is read and the target array
                        ' is set to Nothing. The version chunk, by contrast, always reads L+1
                        ' bytes.
                        If ChunkLängeV > 0 Then EnsureAvailable(MyFileStream, ChunkLängeV + 1)
                        ReDim DataByte(ChunkLängeV)
                        ' The target array is resized to L first, so every payload byte fits and
                        ' the UBound check below always passes.
                        ReDim DeviceID(ChunkLängeV)
                        If ChunkLängeV > 0 Then
                            DataByte = reader.ReadBytes(ChunkLängeV + 1)
                            CalculateSum = CalculateSum + ChunkLängeV
                            For i = 0 To ChunkLängeV
                                CalculateSum = CalculateSum + DataByte(i)
                                If UBound(DeviceID) >= i Then
                                    DeviceID(i) = DataByte(i)
                                End If
                            Next
                        Else
                            DeviceID = Nothing
                        End If

                    Case 110 'Device Parameters
                        ChunkLängeV = reader.ReadByte + reader.ReadByte * 256 + reader.ReadByte * 65536.0 + reader.ReadByte * 16777216.0
                        If ChunkLängeV > 0 Then EnsureAvailable(MyFileStream, ChunkLängeV + 1)
                        ReDim DeviceParameterData(ChunkLängeV)
                        ReDim DataByte(ChunkLängeV)
                        If ChunkLängeV > 0 Then
                            DataByte = reader.ReadBytes(ChunkLängeV + 1)
                            CalculateSum = CalculateSum + ChunkLängeV
                            For i = 0 To ChunkLängeV
                                CalculateSum = CalculateSum + DataByte(i)
                                If UBound(DeviceParameterData) >= i Then
                                    DeviceParameterData(i) = DataByte(i)
                                End If
                            Next

                        Else
                            DeviceParameterData = Nothing
                        End If


                    Case 111 'Memory
                        ChunkLängeV = reader.ReadByte + reader.ReadByte * 256 + reader.ReadByte * 65536.0 + reader.ReadByte * 16777216.0
                        If ChunkLängeV > 0 Then EnsureAvailable(MyFileStream, ChunkLängeV + 1)
                        ReDim Memory(ChunkLängeV)
                        ReDim DataByte(ChunkLängeV)
                        If ChunkLängeV > 0 Then
                            DataByte = reader.ReadBytes(ChunkLängeV + 1)
                            CalculateSum = CalculateSum + ChunkLängeV
                            For i = 0 To ChunkLängeV
                                CalculateSum = CalculateSum + DataByte(i)
                                If UBound(Memory) >= i Then
                                    Memory(i) = DataByte(i)
                                End If
                            Next
                        Else
                            Memory = Nothing
                        End If


                    Case 100 'Patientdaten
                        ChunkLängeV = reader.ReadByte + reader.ReadByte * 256 + reader.ReadByte * 65536.0 + reader.ReadByte * 16777216.0
                        If ChunkLängeV > 0 Then EnsureAvailable(MyFileStream, ChunkLängeV + 1)
                        ReDim PatientData(ChunkLängeV)
                        ReDim DataByte(ChunkLängeV)
                        If ChunkLängeV > 0 Then
                            DataByte = reader.ReadBytes(ChunkLängeV + 1)
                            CalculateSum = CalculateSum + ChunkLängeV
                            For i = 0 To ChunkLängeV
                                CalculateSum = CalculateSum + DataByte(i)
                                If UBound(PatientData) >= i Then
                                    PatientData(i) = DataByte(i)
                                End If
                            Next
                        Else
                            PatientData = Nothing
                        End If


                    Case 700 'Kontrollsumme
                        SumCheckSum(0) = reader.ReadByte
                        SumCheckSum(1) = reader.ReadByte
                        SumCheckSum(2) = reader.ReadByte
                        SumCheckSum(3) = reader.ReadByte
                        ' The stored checksum is assembled little-endian like the lengths. When
                        ' several 700 chunks exist, the last one wins.
                        FileCheckSum = SumCheckSum(0) + SumCheckSum(1) * 256 + SumCheckSum(2) * 65536.0 + SumCheckSum(3) * 16777216.0
                End Select
            End While
            ' Without any 700 chunk, FileCheckSum stays 0, so the file is accepted only if the
            ' computed sum is also 0.
            If CalculateSum = FileCheckSum Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Read errors, including those raised by EnsureAvailable, are logged and the function
            ' returns False. The Finally block still closes the stream.
            log.Error("error, while reading old CSW-File in Method: OpenCswFile " & ex.ToString)
        Finally
            If MyFileStream IsNot Nothing Then
                MyFileStream.Close()
            End If
        End Try

    End Function

    Private Shared Sub EnsureAvailable(ByVal stream As Stream, ByVal count As Long)
        ' A negative count, or one larger than the bytes between the current position and the end,
        ' raises EndOfStreamException before anything is read.
        If count < 0 OrElse count > stream.Length - stream.Position Then
            Throw New EndOfStreamException("Chunk length exceeds the remaining file size.")
        End If
    End Sub

    Public Shared Function getUserConfigFile() As FileInfo
        Dim configDir As DirectoryInfo
        Dim configPath As String
        Dim configFile As FileInfo
        Dim configDirPath As String

        ' The user copy in the Personal folder, at ProgName\ProgName.exe.config, is preferred when
        ' it exists.
        configPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & Path.DirectorySeparatorChar & ProgName & Path.DirectorySeparatorChar & ProgName & ".exe.config"
        configFile = New FileInfo(configPath)
        If Not configFile.Exists Then
            ' When the user config is missing, its folder is created if needed, and a message box
            ' appears if it still does not exist afterwards.
            configDirPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & ProgName
            configDir = New DirectoryInfo(configDirPath)
            If Not configDir.Exists Then
                Directory.CreateDirectory(configDirPath)
                configDir = New DirectoryInfo(configDirPath)
                If Not configDir.Exists Then MsgBox("Error while craeting the log File in Path:  " & configDirPath & "  please check the Folder access rights FrmMain.vb", MsgBoxStyle.Exclamation, ProgName)
            End If
            ' Falls back to the config beside the executable. The FileInfo is returned even when
            ' this file does not exist either, so callers must check Exists.
            configPath = Application.StartupPath & Path.DirectorySeparatorChar & ProgName & ".exe.config"
            configFile = New FileInfo(configPath)
            If Not configFile.Exists Then MsgBox("Error couldn't find the Log4Net Config File in Path:  " & configPath & "  please check the Folder FrmMain.vb", MsgBoxStyle.Exclamation, ProgName)
        End If
        Return configFile
    End Function

    Private Function IsIniFileInMyDocumentsDir() As Boolean
        ' Only the Personal folder path ProgName\ProgName.ini is checked. A missing file is logged
        ' at info level and reported as False, with no dialog.
        Dim ini_file_dir As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & ProgName & "\" & ProgName & ".ini"
        If (File.Exists(ini_file_dir)) Then
            Return True
        Else
            log.InfoFormat("error couldn't find INI File,  Function IsIniFileInMyDocumentsDir()  ProgPath: {0}", ini_file_dir)
            Return False
        End If
    End Function

End Class
