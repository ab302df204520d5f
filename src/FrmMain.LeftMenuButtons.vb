' Builds and runs the column of menu buttons in the left red panel of the main form, and loads
' device data from an SD card. Each button is a Panel holding a label and a picture, with a
' ButtonPropertys Tag that carries a selected flag and the view it leads to. Clicks on any part of
' a button go to leftPanelMainMenuClickHandler. Selecting a view by enum finds the tagged panel,
' recolours it through changeButtonState and then calls selectMainView, and selectedView reads the
' flagged button back. The file also hooks device port events, opens the parameter view when a
' device is online, and builds a device from SD-card file contents before switching the view.
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.gui

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Private Const CONST_INTROTEXT As Integer = 103

    Private Sub ResizeLeftMenuButtons()
        ' Makes each button as wide as PnlMainVerticalDeviderLeft and centres its label and
        ' picture horizontally; every child of PnlRedMenuLeft must be a Panel with children named
        ' "ButtonLabel" and "pic", as built by createToolbarButton.
        Dim button As Panel
        Dim lbl As Label
        Dim pic As PictureBox

        Try
            For Each button In Me.PnlRedMenuLeft.Controls
                lbl = DirectCast(button.Controls("ButtonLabel"), Label)
                pic = DirectCast(button.Controls("pic"), PictureBox)

                ' The label is recentred only when the width actually changes, while the picture
                ' is recentred on every pass.
                If button.Width <> Me.PnlMainVerticalDeviderLeft.Width Then
                    button.Width = Me.PnlMainVerticalDeviderLeft.Width
                    If lbl.Width <= button.Width Then
                        ' The Double result is rounded to the Integer Left with banker's rounding:
                        ' button 121, label 80 gives 20.5, so Left is 20; a label of 150 is wider
                        ' and sits at 0.
                        lbl.Left = (button.Width - lbl.Width) / 2
                    Else
                        lbl.Left = 0
                    End If
                End If

                If pic.Width <= button.Width Then
                    pic.Left = (button.Width - pic.Width) / 2
                Else
                    pic.Left = 0
                End If
            Next
        Catch ex As Exception
            ' An exception ends the loop, so later buttons keep their old size, and the error is
            ' only logged.
            log.ErrorFormat("Error in Method: ResizeLeftMenuButtons, " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ' \param Anzahl an Schaltflächen (Button)
    ' \param Zählung der Schaltflächen (Button)
    ' \param Objekt für Bild (Ctrl-Value)
    Private Sub createToolbarButton(ByVal MaxButtonNumber As Integer, ByVal ButtonCount As Integer, ByVal picCtrl As PictureBox, ByVal ButtonText As String, ByVal PointToFrame As MainViews)

        ' neues Objekt und private Variablen des neuen Button-Objektes
        Dim buttonObj As Object = New ButtonPropertys(False, PointToFrame)

        ' Creates the button for slot ButtonCount of MaxButtonNumber equal vertical slots: with a
        ' panel height of 600, a count of 6 and slot 2, Top is 200 and Height is 100; a
        ' MaxButtonNumber of zero makes the Integer conversion throw, which is logged, and no
        ' button is added.
        Try


            ' Button als TableLayoutpanel
            Dim tableLayoutPanel As New Panel
            tableLayoutPanel.Top = ButtonCount * (Me.PnlRedMenuLeft.Height / MaxButtonNumber)
            tableLayoutPanel.Left = 0
            tableLayoutPanel.Height = Me.PnlRedMenuLeft.Height / MaxButtonNumber
            ' Starts at the divider's minimum width, and ResizeLeftMenuButtons later widens it to
            ' the divider's real width.
            tableLayoutPanel.Width = Me.PnlMainVerticalDeviderLeft.MinimumSize.Width
            tableLayoutPanel.MinimumSize = New Size(Me.PnlMainVerticalDeviderLeft.MinimumSize.Width, 0)
            tableLayoutPanel.BackColor = ColorTranslator.FromOle(COLOR_COMPANY)
            ' Every button gets this same Name, so the selection code finds buttons by index and
            ' Tag, not by name.
            tableLayoutPanel.Name = "TRENDsetButton"

            tableLayoutPanel.AutoSize = True
            tableLayoutPanel.Margin = New Padding(0)
            ' changeButtonState, ChangeFrameSelectionByEnum and selectedView read and write
            ' Selected and FramePointer through this Tag.
            tableLayoutPanel.Tag = buttonObj  ' gesamtes Button-Objekt

            ' Label für Schaltflächennamen 
            Dim lbl As New Label
            tableLayoutPanel.Controls.Add(lbl)
            lbl.Name = "ButtonLabel"
            lbl.Font = FontNormalBold
            lbl.BackColor = ColorTranslator.FromOle(COLOR_COMPANY)
            lbl.ForeColor = ColorTranslator.FromOle(COLOR_PANEL)
            lbl.AutoSize = True
            lbl.Text = ButtonText

            ' Horizontal centring uses the same rule as ResizeLeftMenuButtons.
            If lbl.Width <= tableLayoutPanel.Width Then
                lbl.Left = (tableLayoutPanel.Width - lbl.Width) / 2
            Else
                lbl.Left = 0
            End If


            ' The caller's PictureBox is moved into this panel and renamed "pic", so
            ' ResizeLeftMenuButtons and the Bottom lookup below can find it by name.
            tableLayoutPanel.Controls.Add(picCtrl)
            picCtrl.Visible = True
            ' Removing the handler before adding it again below keeps one click subscription when
            ' the same PictureBox is passed in again.
            RemoveHandler picCtrl.Click, AddressOf leftPanelMainMenuClickHandler
            picCtrl.Name = "pic"

            ' Vertical centring: a panel height of 100 and a picture of 48 give Top 26.
            If picCtrl.Height <= tableLayoutPanel.Height Then
                picCtrl.Top = (tableLayoutPanel.Height - picCtrl.Height) / 2
            Else
                picCtrl.Top = 0
            End If

            ' The label is centred in the space under the picture: bottom 74, panel 100 and label
            ' 16 give s = (100 - 74 - 16) / 2 = 5, so Top is 79; when the label is taller than
            ' BottomPos it sits directly under the picture.
            Dim BottomPos As Object = tableLayoutPanel.Controls("pic").Bottom

            If lbl.Height <= BottomPos Then
                Dim s As Object = ((tableLayoutPanel.Height - BottomPos) - lbl.Height) / 2
                lbl.Top = BottomPos + s
            Else
                lbl.Top = BottomPos
            End If
            ' Label, picture and panel all route to the same handler, so a click anywhere on the
            ' button selects it.
            AddHandler lbl.Click, New System.EventHandler(AddressOf Me.leftPanelMainMenuClickHandler)
            AddHandler picCtrl.Click, New System.EventHandler(AddressOf Me.leftPanelMainMenuClickHandler)
            AddHandler tableLayoutPanel.Click, New System.EventHandler(AddressOf Me.leftPanelMainMenuClickHandler)

            ' Adding the panel last means a failure above leaves no half-built button in the menu,
            ' and the index order in Controls follows the order of the calls.
            Me.PnlRedMenuLeft.Controls.Add(tableLayoutPanel)

        Catch ex As Exception
            log.ErrorFormat("Error in Method: createToolbarButton, " & ex.ToString, "FrmMain.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first button whose FramePointer equals selectedView; if none matches, nothing
    ''' changes, and a child without a ButtonPropertys Tag throws, which ends the search and is only
    ''' logged.
    ''' </summary>
    Public Sub ChangeFrameSelectionByEnum(ByVal selectedView As MainViews)

        Try
            Dim b As ButtonPropertys
            For i As Integer = 0 To Me.PnlRedMenuLeft.Controls.Count - 1
                b = DirectCast(Me.PnlRedMenuLeft.Controls(i).Tag, ButtonPropertys)
                If b.FramePointer = selectedView Then
                    changeFrameSelectionByButton(DirectCast(Me.PnlRedMenuLeft.Controls(i), Panel))
                    Exit For
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("Error in Method: ChangeFrameSelectionByEnum, " & ex.ToString, "FrmMain.vb")
        End Try
    End Sub

    ''' <summary>
    ''' The button is recoloured first, and then the view is switched to the button's FramePointer.
    ''' </summary>
    Private Sub changeFrameSelectionByButton(ByVal SelectedButton As Panel)
        Dim selectedObj As ButtonPropertys

        Try
            selectedObj = DirectCast(SelectedButton.Tag, ButtonPropertys)
            changeButtonState(SelectedButton)
            selectMainView(selectedObj.FramePointer)
        Catch ex As Exception
            log.ErrorFormat("Error in Method: changeFrameSelectionByButton, " & ex.ToString, "FrmMain.vb")
        End Try

    End Sub

    ''' <summary>
    ''' At most one button carries Selected = True: the first flagged button is reset to the normal
    ''' colours, and then SelectedButton is highlighted and flagged, so reselecting the current
    ''' button leaves it selected.
    ''' </summary>
    Private Sub changeButtonState(ByVal SelectedButton As Panel)
        Dim b, SelectedObj As ButtonPropertys
        Dim LastButton As Panel = Nothing

        Try

            For i As Integer = 0 To Me.PnlRedMenuLeft.Controls.Count - 1
                b = DirectCast(Me.PnlRedMenuLeft.Controls(i).Tag, ButtonPropertys)
                If b.Selected = True Then
                    LastButton = DirectCast(Me.PnlRedMenuLeft.Controls(i), Panel)
                    Exit For
                End If
            Next

            ' On the first selection no button is flagged yet, so only the new button is
            ' highlighted.
            If LastButton IsNot Nothing Then
                LastButton.Controls("ButtonLabel").BackColor = ColorTranslator.FromOle(COLOR_COMPANY)
                LastButton.Controls("ButtonLabel").ForeColor = ColorTranslator.FromOle(COLOR_PANEL)
                LastButton.BackColor = ColorTranslator.FromOle(COLOR_COMPANY)
                SelectedObj = DirectCast(LastButton.Tag, ButtonPropertys)
                SelectedObj.Selected = False
                ' Writing the object back to Tag keeps the flag change whether ButtonPropertys is
                ' a class or a structure.
                LastButton.Tag = SelectedObj
            End If

            SelectedButton.Controls("ButtonLabel").BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            SelectedButton.Controls("ButtonLabel").ForeColor = System.Drawing.Color.Black
            SelectedButton.BackColor = ColorTranslator.FromOle(COLOR_BACKGROUND)
            SelectedObj = DirectCast(SelectedButton.Tag, ButtonPropertys)
            SelectedObj.Selected = True
            SelectedButton.Tag = SelectedObj
        Catch ex As Exception
            log.ErrorFormat("Error in Method: changeButtonState, " & ex.ToString, "FrmMain.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the FramePointer of the first flagged button, or MainViews.offline when no button is
    ''' flagged or the panel is empty; this method has no Try, so exceptions reach the caller.
    ''' </summary>
    Private Function selectedView() As MainViews
        Dim button As ButtonPropertys
        Dim toret As MainViews

        toret = MainViews.offline
        For i As Integer = 0 To Me.PnlRedMenuLeft.Controls.Count - 1
            button = DirectCast(Me.PnlRedMenuLeft.Controls(i).Tag, ButtonPropertys)
            If button.Selected = True Then
                toret = button.FramePointer
                Exit For
            End If
        Next
        Return toret
    End Function

    Private Sub setHeadlineText(ByVal HeadlLineText As String)
        Try
            ' Anzeige in Überschrift machen
            Me.LblActualView.Text = HeadlLineText
            ' A ServiceMode of 2 appends a fixed German marker, 1 appends the localised
            ' ServiceLng(41), and any other value leaves the plain headline.
            If ServiceMode = 2 Then
                Me.LblActualView.Text = HeadlLineText & " - INTERNE VERSION"
            ElseIf ServiceMode = 1 Then
                Me.LblActualView.Text = HeadlLineText & " - " & Me.ServiceLng(41)
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: setHeadlineText, " & ex.ToString, "FrmMain.vb")
        End Try

    End Sub

    Private Sub registerDevicePortListener()
        Try

            ' The child views register their listeners first; then each RegularRequester event is
            ' removed and added again, so repeated calls keep exactly one subscription per
            ' handler, because removing a handler that isn't attached does nothing.
            m_therapyInformationsView.registerDevicePortListener()

            m_progressView.registerPortCommunicationListener()

            ' De-registrierung
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.RealtimeStarted, AddressOf OnRealtimeStarted
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.RealtimeStopped, AddressOf OnRealtimeStopped
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.ParameterChanged, AddressOf OnParameterChanged
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.ConnectionLose, AddressOf OnConnectionLose
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.DeviceConnectionChanged, AddressOf OnDeviceConnectionChanged
            RemoveHandler DeviceModel.getInstance.PortCommunication.RegularRequester.WrongRealtimeData, AddressOf OnWrongRealtime


            ' Registrierung
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.RealtimeStarted, AddressOf OnRealtimeStarted
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.RealtimeStopped, AddressOf OnRealtimeStopped
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.ParameterChanged, AddressOf OnParameterChanged
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.ConnectionLose, AddressOf OnConnectionLose
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.DeviceConnectionChanged, AddressOf OnDeviceConnectionChanged
            AddHandler DeviceModel.getInstance.PortCommunication.RegularRequester.WrongRealtimeData, AddressOf OnWrongRealtime

        Catch ex As Exception
            log.ErrorFormat("error in method registerDevicePortListener " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    Private Sub openParaPopup()
        Try
            ' The parameter view opens only when a current device exists, is ONLINE and
            ' prDeviceHandle is set; otherwise the method returns silently.
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE Then
                    If prDeviceHandle IsNot Nothing Then
                        prDeviceHandle.showParameterView()
                    End If
                End If

            End If


        Catch ex As Exception
            log.ErrorFormat("Error in Method: ToolStripBtnPara_Click, " & ex.ToString, "FrmMain.vb")
        End Try
    End Sub


    Private Sub readSDCard()
        ' Tracks whether this method holds the port, so the Catch block releases it only in that
        ' case.
        Dim portEngaged As Boolean = False
        Try
            ' vorher noch online???
            If DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                ' Reading is refused while realtime polling runs, and the method exits before the
                ' status and caption refresh at the end.
                MsgBox(DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                Exit Sub
            Else

                If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    ' For an online CPAP device, the port is engaged while asking whether all
                    ' changes are saved; with unsaved changes the port is released and the SD read
                    ' is abandoned.
                    If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE And DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.CPAP Then
                        DeviceModel.getInstance.PortCommunication.engageCurPort()
                        portEngaged = True
                        If prDeviceHandle.IsAllChangesSaved = False Then
                            DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            Exit Sub
                        End If
                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        portEngaged = False

                    End If
                End If

                ' A failed or cancelled reading process ends the method without any status
                ' refresh.
                If m_deviceFileData.RunSDReadingProzess() = False Then Exit Sub

                If m_deviceFileData.CurrentPatient.memoryDevicePara Is Nothing Then
                    Dim t As String = ResourceTools.getResourceString(PRFrmMain.IniLng, CONST_INTROTEXT, "loading error")
                    Dim text As String = ResourceTools.getResourceString(PRFrmMain.IniLng, CONST_EXTERN, "Unable to load parameter.")
                    MessageBox.Show(text, t, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    ' Verbindung zum Device trennen
                    GoOfflineAndClose()
                    ' After going offline, the file's version, info blocks, parameters and patient
                    ' data are copied into form-level fields.
                    FileVersion = m_deviceFileData.CurrentPatient.FileVersion
                    FileID = m_deviceFileData.CurrentPatient.memoryFileInfo
                    DeviceID = m_deviceFileData.CurrentPatient.memoryDeviceInfo
                    DeviceParameterData = m_deviceFileData.CurrentPatient.memoryDevicePara
                    PatientData = m_deviceFileData.CurrentPatient.memoryPatientData

                    ' The device type is looked up by the name stored in the file; an unknown name
                    ' shows IniLng(0) instead of loading.
                    Dim m_device As BreathDevice = AcceptedDevices.getAcceptedDevice(m_deviceFileData.CurrentPatient.DeviceName)
                    If m_device IsNot Nothing Then
                        m_device.SoftwareVersion = m_deviceFileData.CurrentPatient.SwVersion
                        m_device.RCIprotocolVersion = m_deviceFileData.CurrentPatient.RCIversion
                        CreateDevice(m_device)
                        If (devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then
                            devicelog.DeviceModel.getInstance.CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE
                            ' FileVersion 3 maps to PDB, 4 or 5 maps to SD_Device, and other
                            ' versions keep the DataSource left by CreateDevice; init data then
                            ' overrides all of these with SD_INIT, so version 4 with init data
                            ' ends as SD_INIT.
                            If m_deviceFileData.CurrentPatient.FileVersion = 3 Then
                                devicelog.DeviceModel.getInstance.CurrentDevice.DataSource = devicedef.DeviceGroup.PDB
                            ElseIf m_deviceFileData.CurrentPatient.FileVersion = 4 Or m_deviceFileData.CurrentPatient.FileVersion = 5 Then
                                devicelog.DeviceModel.getInstance.CurrentDevice.DataSource = devicedef.DeviceGroup.SD_Device
                            End If

                            If m_deviceFileData.CurrentPatient.IsInitParaData Then
                                devicelog.DeviceModel.getInstance.CurrentDevice.DataSource = devicedef.DeviceGroup.SD_INIT
                            End If

                            devicelog.DeviceModel.getInstance.CurrentDevice.SerialNumber = New devicedef.SerialNumber(m_deviceFileData.CurrentPatient.SerialNumber)
                            devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion = m_deviceFileData.CurrentPatient.SwVersion
                            devicelog.DeviceModel.getInstance.CurrentDevice.selectedMode = m_deviceFileData.getSelectedMode(m_deviceFileData.CurrentPatient.memoryDevicePara)

                            m_progressView.registerStatisticModelListener()

                            Dim rawData As Byte() = m_deviceFileData.CurrentPatient.memoryDevicePara

                            ' For init data, SetNotInitilizableParameters adjusts rawData before
                            ' the whole block is written from offset 0.
                            If m_deviceFileData.CurrentPatient.IsInitParaData Then
                                SetNotInitilizableParameters(rawData)
                            End If
                            prDeviceHandle.WriteDeviceParameters(0, rawData)

                            ' A failed plausibility check only warns; loading goes on.
                            If prDeviceHandle.PlausibilityPara = False Then
                                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                            End If


                        End If

                        If ParaNames.EEPROMSaveType <> -1 Then
                            ' Reads the EEPROM saving type from the parameter values just written
                            ' from the file.
                            devicelog.DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = CType(prDeviceHandle.DevicePara(ParaNames.EEPROMSaveType).Value(), Enum_EEPROMsavingType)
                        End If

                        ' Patient initialisieren
                        If m_deviceFileData.CurrentPatient.memoryPatientData IsNot Nothing Then
                            prDeviceHandle.WritePatientData(False, m_deviceFileData.CurrentPatient.memoryPatientData)
                            prDeviceHandle.WritePatientData(True, m_deviceFileData.CurrentPatient.memoryPatientData)
                        End If


                        ' The menu is rebuilt for the new device before ChangeFrameSelectionByEnum
                        ' below searches its buttons.
                        designMainView()
                        designLeftPanelMainMenu()
                        FileOpened = False
                        Online = False

                        ' The settings form is designed only once and stays hidden.
                        If prFrmSettings.IsInitialized = False Then
                            prFrmSettings.Visible = False
                            prDeviceHandle.DesignView(prFrmSettings)
                        End If

                        ' Anzeige ändern
                        If m_deviceFileData.CurrentPatient.IsInitParaData Then
                            ' Init data opens the Patient view; otherwise the therapy calendar
                            ' opens.
                            ChangeFrameSelectionByEnum(MainViews.Patient)
                        Else
                            ChangeFrameSelectionByEnum(MainViews.TherapyCalendar)
                        End If

                        devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.interpretAPCLogs(m_deviceFileData.CurrentPatient.memoryAPCData, m_deviceFileData.CurrentPatient.ParaArraysHistoryList)

                        ' Fortschrittsanzeige initialisieren
                        Dim maxProgress As Object = m_deviceFileData.CurrentPatient.getDATfileList.Count
                        ' The progress bar is sized to the number of DAT files with step 1 before
                        ' all therapy data is loaded.
                        Dim BarText As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 65, "loading SD-Card data... ")
                        InitAndShowToolstripProgressbar(BarText, maxProgress, 1)

                        ' Dateien laden
                        m_deviceFileData.LoadUpAllTherapydata(True)

                    Else
                        MsgBox(IniLng(0), MsgBoxStyle.Exclamation, ProgName)
                    End If

                End If
            End If

            ' Status and caption are refreshed on every path that reaches this point, including
            ' the unknown-device case, but not after the early exits.
            SetStatusLabel()

            UpdateMainCaption()

        Catch ex As Exception
            log.ErrorFormat("Error in Method readSDCard " & ex.ToString, ex.StackTrace)
            ' Releases the port only if the exception happened while this method held it.
            If portEngaged Then DeviceModel.getInstance.PortCommunication.disengageCurPort()
        End Try
    End Sub

End Class
