' Runs a device software update or restore through the shared updater reached via
' DeviceModel.getInstance. The constructor subscribes to the updater's events, and Load starts a
' device search. Each event handler first moves onto the UI thread, then usually ends in
' updateView, which rebuilds the option rows and button states from the updater's current state.
' The buttons start an update, restore the old software, or run a two-click manual flow: the first
' click offers device types, the second reads the checked type, asks for a port and starts the
' update there. The m_shown flags keep repeated events from showing the same message box again
' until a button resets them.
Imports log4net
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.common
Imports ObdeRa.devicedef

Public Class FrmUpdate


#Region "---Declarations---"

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Flipped by BtnManual_Click after each handleManualUpdate call. False means the next click
    ''' only offers device types; True means the next click starts the manual update.
    ''' </summary>
    Private m_searchByHandState As Boolean
    ''' <summary>
    ''' Set once a manual update has been started. While it is True, updateView selects the radio
    ''' matching the detected remote device even if the user picked another one. StartUpdate and
    ''' BtnRecover_Click clear it.
    ''' </summary>
    Private m_searchByHand As Boolean
    ''' <summary>
    ''' Clone of the first device found after the form opened; it is used only for log text.
    ''' </summary>
    Private m_origDevice As BreathDevice
    ''' <summary>
    ''' Set by any radio change that comes through OnOptionChange. updateView detaches those
    ''' handlers before setting Checked itself, so only user clicks set this flag, and it then stops
    ''' automatic preselection from overriding the user's choice.
    ''' </summary>
    Private m_userSelectedDevice As Boolean
    ''' <summary>
    ''' Created once in the constructor and reused by every ShowDialog in handleManualUpdate, so its
    ''' last port selection stays in it.
    ''' </summary>
    Private m_manualUpdateDialog As FrmManualUpdateDialog
    ''' <summary>
    ''' After the first finish message, later UpdateFinished or RestoreFinished events show none
    ''' until a button handler clears this flag.
    ''' </summary>
    Private m_shownMessage As Boolean
    ''' <summary>
    ''' Same one-shot rule for the "no device found" message in updateView.
    ''' </summary>
    Private m_shownLastMessage As Boolean
    ''' <summary>
    ''' Makes only the first SearchFinished capture m_origDevice; later searches never replace it.
    ''' </summary>
    Private m_initialized As Boolean
    ''' <summary>
    ''' Fixed prefix used by OnUpdateInfoChange. Everything after it in TxtInfo is the part that
    ''' changes.
    ''' </summary>
    Private m_oldInfoText As String = " "

#End Region


#Region " Windows Form Designer generated code "

    Public Sub New()

        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Icon = gui.ViewUtils.GetEmbeddedIcon()

        ' Built up front so handleManualUpdate can show the same dialog instance repeatedly.
        m_manualUpdateDialog = New FrmManualUpdateDialog()

        ' Subscribing here, before Load runs searchUpdateDevice, means the first SearchFinished is
        ' not missed.
        Me.registerListener()
    End Sub

#End Region


#Region "---Designer Initalisation"


    ''' <summary>
    ''' Every handler added here is removed by unregisterListener in FormClosing. Otherwise the
    ''' long-lived updater singleton would keep calling into a closed form.
    ''' </summary>
    Private Sub registerListener()

        AddHandler DeviceModel.getInstance.Updater.SearchFinished, AddressOf Me.OnSearchFinished
        AddHandler DeviceModel.getInstance.Updater.UpdateFinished, AddressOf Me.OnUpdateFinished
        AddHandler DeviceModel.getInstance.Updater.UpdateInfo, AddressOf Me.OnUpdateInfo
        AddHandler DeviceModel.getInstance.PortCommunication.UpdateInfoChange, AddressOf Me.OnUpdateInfoChange
        AddHandler DeviceModel.getInstance.Updater.RestoreFinished, AddressOf Me.OnRestoreFinished
        AddHandler DeviceModel.getInstance.Updater.StartProcess, AddressOf Me.OnStartProcess

    End Sub

    Private Sub unregisterListener()

        RemoveHandler DeviceModel.getInstance.Updater.SearchFinished, AddressOf Me.OnSearchFinished
        RemoveHandler DeviceModel.getInstance.Updater.UpdateFinished, AddressOf Me.OnUpdateFinished
        RemoveHandler DeviceModel.getInstance.Updater.UpdateInfo, AddressOf Me.OnUpdateInfo
        RemoveHandler DeviceModel.getInstance.PortCommunication.UpdateInfoChange, AddressOf Me.OnUpdateInfoChange
        RemoveHandler DeviceModel.getInstance.Updater.RestoreFinished, AddressOf Me.OnRestoreFinished
        RemoveHandler DeviceModel.getInstance.Updater.StartProcess, AddressOf Me.OnStartProcess

    End Sub

    ''' <summary>
    ''' Clears the log box and disables all three buttons when a process starts. They are enabled
    ''' again only when updateView runs after a finish event.
    ''' </summary>
    Private Sub OnStartProcess()

        log.InfoFormat(">> event StartProcess catched")

        Me.TxtInfo.Text = ""
        Me.BtnStart.Enabled = False
        Me.BtnRecover.Enabled = False
        Me.BtnManual.Enabled = False

    End Sub

    ''' <summary>
    ''' When append is True the text is added to TxtInfo, otherwise it replaces it. Called from
    ''' another thread, it re-invokes itself through Invoke with the same arguments, so the caller
    ''' waits until the text is set.
    ''' </summary>
    Private Sub OnUpdateInfo(ByVal updateText As String, ByVal append As Boolean)

        If Not Me.TxtInfo.InvokeRequired Then
            If append Then
                Me.TxtInfo.Text += updateText
            Else
                Me.TxtInfo.Text = updateText
            End If

        Else
            Dim d As New UpdateInfoDelegate(AddressOf OnUpdateInfo)

            Me.Invoke(d, New Object() {updateText, append})
        End If
    End Sub

    ''' <summary>
    ''' Keeps a live-changing tail after a stable prefix. Example: TxtInfo "Flash:"; INSERT " 10%"
    ''' stores "Flash:" as prefix and shows "Flash: 10%". APPEND " 20%" shows "Flash: 20%",
    ''' replacing the old tail. OVERWRITE " done" shows "Flash: done" and makes that the new prefix.
    ''' </summary>
    Private Sub OnUpdateInfoChange(ByVal changingText As String, ByVal CurChangingInfo As devicecom.Updater.ChangingInfo)

        If Not Me.TxtInfo.InvokeRequired Then

            Select Case CurChangingInfo

                Case devicecom.Updater.ChangingInfo.INSERT
                    Me.m_oldInfoText = Me.TxtInfo.Text
                    Me.TxtInfo.Text = Me.m_oldInfoText + changingText

                Case devicecom.Updater.ChangingInfo.APPEND
                    Me.TxtInfo.Text = Me.m_oldInfoText + changingText

                Case devicecom.Updater.ChangingInfo.OVERWRITE
                    Me.TxtInfo.Text = Me.m_oldInfoText + changingText
                    Me.m_oldInfoText = Me.TxtInfo.Text

            End Select

        Else
            Dim d As New UpdateInfoChangeDelegate(AddressOf OnUpdateInfoChange)

            Me.Invoke(d, New Object() {changingText, CurChangingInfo})
        End If
    End Sub

    ''' <summary>
    ''' Shows the success (24) or failure (25) message only once per started process. It then
    ''' rebuilds the view, which enables Start or Recover again depending on the updater state.
    ''' </summary>
    Private Sub OnUpdateFinished()

        If Not Me.BtnStart.InvokeRequired Then
            log.InfoFormat(">> event UpdateFinished catched")

            If DeviceModel.getInstance().Updater.UpdateSucceed Then
                If Not Me.m_shownMessage Then
                    MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 24), MsgBoxStyle.OkOnly, ProgName)
                End If
            Else
                If Not Me.m_shownMessage Then
                    MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 25), MsgBoxStyle.OkOnly, ProgName)
                End If
            End If
            ' Set after either branch, so a repeated UpdateFinished or a following RestoreFinished
            ' stays silent.
            Me.m_shownMessage = True
            Me.updateView(False)
        Else
            Dim d As New devicecom.Updater.UpdateFinishedDelegate(AddressOf OnUpdateFinished)

            ' The delegate takes no parameters, so an empty argument array is passed.
            Me.Invoke(d, New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as OnUpdateFinished, with messages 35 for a successful restore and 30 for a
    ''' failed one.
    ''' </summary>
    Private Sub OnRestoreFinished()

        If Not Me.BtnStart.InvokeRequired Then
            log.InfoFormat(">> event RestoreFinished catched")

            If DeviceModel.getInstance().Updater.RestoreSuccess Then
                If Not Me.m_shownMessage Then
                    MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 35), MsgBoxStyle.OkOnly, ProgName)
                End If
            Else
                If Not Me.m_shownMessage Then
                    MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 30), MsgBoxStyle.OkOnly, ProgName)
                End If
            End If
            Me.m_shownMessage = True
            Me.updateView(False)
        Else
            Dim d As New devicecom.Updater.RestoreFinishedDelegate(AddressOf OnRestoreFinished)

            Me.Invoke(d, New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' Records the originally detected device on the first search completion, then refreshes the
    ''' view from the updater's new state.
    ''' </summary>
    Private Sub OnSearchFinished()

        If Not Me.BtnStart.InvokeRequired Then
            log.InfoFormat(">> event SearchFinished catched")

            If Not Me.m_initialized Then

                If DeviceModel.getInstance.Updater.CurrentDevice IsNot Nothing Then
                    Me.m_origDevice = CType(DeviceModel.getInstance.Updater.CurrentDevice.Clone(), BreathDevice)
                End If

                ' Set even when no device was found, so a device found by a later search is never
                ' stored in m_origDevice.
                Me.m_initialized = True
            End If

            Me.updateView(False)
        Else
            Dim d As New devicecom.Updater.SearchFinishedDelegate(AddressOf OnSearchFinished)

            Me.Invoke(d, New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' The five radios are wired to a single handler, which enforces one selection across them by
    ''' hand.
    ''' </summary>
    Private Sub registerOptionHandlers()
        AddHandler Me.ChkDevice1.CheckedChanged, AddressOf OnOptionChange
        AddHandler Me.ChkDevice2.CheckedChanged, AddressOf OnOptionChange
        AddHandler Me.ChkDevice3.CheckedChanged, AddressOf OnOptionChange
        AddHandler Me.ChkDevice4.CheckedChanged, AddressOf OnOptionChange
        AddHandler Me.ChkDevice5.CheckedChanged, AddressOf OnOptionChange
    End Sub

    Private Sub unRegisterOptionHandlers()
        RemoveHandler Me.ChkDevice1.CheckedChanged, AddressOf OnOptionChange
        RemoveHandler Me.ChkDevice2.CheckedChanged, AddressOf OnOptionChange
        RemoveHandler Me.ChkDevice3.CheckedChanged, AddressOf OnOptionChange
        RemoveHandler Me.ChkDevice4.CheckedChanged, AddressOf OnOptionChange
        RemoveHandler Me.ChkDevice5.CheckedChanged, AddressOf OnOptionChange
    End Sub

    ''' <summary>
    ''' Every change marks the selection as the user's own. Only the event of the newly checked
    ''' radio unchecks the others, matched by their Tag values. So each Tag must hold a distinct
    ''' number that CInt can read.
    ''' </summary>
    Private Sub OnOptionChange(ByVal sender As Object, ByVal e As EventArgs)

        Me.m_userSelectedDevice = True
        Dim rb As RadioButton = CType(sender, RadioButton)
        If rb.Checked Then
            Dim rbIdx As Integer = CInt(rb.Tag)
            Dim rbs As RadioButton() = New RadioButton() {Me.ChkDevice1, Me.ChkDevice2, Me.ChkDevice3, Me.ChkDevice4, Me.ChkDevice5}

            ' Detached while unchecking, so the unchecks do not re-enter this handler.
            Me.unRegisterOptionHandlers()

            For Each rad As RadioButton In rbs
                If rad.Tag <> rbIdx Then
                    rad.Checked = False
                End If
            Next

            Me.registerOptionHandlers()
        End If
    End Sub


    ''' <summary>
    ''' Stops event delivery to this form and tells the updater the user ended the process.
    ''' </summary>
    Private Sub FrmUpdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Me.unregisterListener()
        DeviceModel.getInstance.Updater.updateProcessClosedByUser()
    End Sub

    ''' <summary>
    ''' Starts the device search and shows the searching state at once. Any failure is only logged,
    ''' and the form stays open.
    ''' </summary>
    Private Sub FrmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            log.InfoFormat(">> initializing update formular")

            DeviceModel.getInstance.Updater.searchUpdateDevice()

            Me.updateView(False)

        Catch ex As Exception
            log.Error("error while load update form", ex)
        End Try
    End Sub

    Public Delegate Sub UpdateViewDelegate(ByVal offerAllDeviceTypes As Boolean)

    ''' <summary>
    ''' Rebuilds the option rows and button states from the updater in four cases: search running,
    ''' no device, remote-group device, or any other device. offerAllDeviceTypes is True only from
    ''' the first manual click, and offers the device groups to choose from.
    ''' </summary>
    Public Sub updateView(ByVal offerAllDeviceTypes As Boolean)

        Dim d As UpdateViewDelegate
        Dim optionRowCount As Integer

        log.InfoFormat(">> update UpdateForm")

        Try

            ' From another thread the call is posted with BeginInvoke and returns at once, unlike
            ' the event handlers, which use Invoke and wait.
            If Me.pnlOpt2.InvokeRequired Then

                d = New UpdateViewDelegate(AddressOf updateView)
                Me.BeginInvoke(d, New Object() {offerAllDeviceTypes})

            Else

                ' Handlers stay off while Checked is set below, so automatic selection neither
                ' counts as a user choice nor triggers OnOptionChange.
                Me.unRegisterOptionHandlers()


                Me.BtnStart.Visible = True
                Me.BtnRecover.Visible = True
                Me.BtnManual.Visible = True

                Me.pnlOpt1.Visible = False
                Me.pnlOpt2.Visible = False
                Me.pnlOPt3.Visible = False
                Me.pnlOPt4.Visible = False
                Me.pnlOpt5.Visible = False

                Me.pnlOption.SuspendLayout()
                Me.pnlOpt1.SuspendLayout()
                Me.pnlOpt2.SuspendLayout()
                Me.pnlOPt3.SuspendLayout()
                Me.pnlOPt4.SuspendLayout()
                Me.pnlOpt5.SuspendLayout()

                ' All option rows are removed first, so each branch below adds back only the rows
                ' it needs.
                Me.pnlOption.Controls.Remove(Me.pnlOptDevices)
                Me.pnlOption.Controls.Remove(Me.pnlOpt1)
                Me.pnlOption.Controls.Remove(Me.pnlOpt2)
                Me.pnlOption.Controls.Remove(Me.pnlOPt3)
                Me.pnlOption.Controls.Remove(Me.pnlOPt4)
                Me.pnlOption.Controls.Remove(Me.pnlOpt5)

                Me.BtnStart.Enabled = False
                Me.BtnRecover.Enabled = False
                Me.BtnManual.Enabled = False

                ' After a successful update the Start button shows string 4 instead of 3.
                ' StartUpdate checks the same flag and then searches again instead of updating.
                If devicelog.DeviceModel.getInstance().Updater.UpdateSucceed Then
                    Me.BtnStart.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 4)
                Else
                    Me.BtnStart.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 3)
                End If

                Me.BtnRecover.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 5)
                Me.BtnManual.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BtnLng, 7)

                ' Row count passed to layoutForm, which shrinks the head panel by 18% for each row
                ' below four.
                optionRowCount = 1

                ' While searching, only the devices panel is shown and all buttons stay disabled.
                If DeviceModel.getInstance().Updater.SearchRunning Then

                    Me.LblHead1.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 36)
                    Me.pnlOption.Controls.Add(Me.pnlOptDevices)

                Else
                    If DeviceModel.getInstance().Updater.CurrentDevice Is Nothing Then

                        ' Offers four groups: CPAP, AIB, REMOTE and PDB, in rows 1, 2, 3 and 5.
                        ' Row 4 stays hidden, so a leftover check on ChkDevice4 is moved to row 1.
                        If offerAllDeviceTypes Then
                            Me.LblHead1.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 37)
                            Me.ChkDevice5.Text = DeviceGroup.PDB.Name
                            Me.pnlOption.Controls.Add(Me.pnlOpt5)
                            Me.pnlOpt5.Visible = True

                            Me.ChkDevice3.Text = DeviceGroup.REMOTE.Name
                            Me.pnlOption.Controls.Add(Me.pnlOPt3)
                            Me.pnlOPt3.Visible = True

                            Me.ChkDevice2.Text = DeviceGroup.AIB.Name
                            Me.pnlOption.Controls.Add(Me.pnlOpt2)
                            Me.pnlOpt2.Visible = True

                            Me.ChkDevice1.Text = DeviceGroup.CPAP.Name
                            Me.pnlOption.Controls.Add(Me.pnlOpt1)
                            Me.pnlOpt1.Visible = True

                            If Not Me.m_userSelectedDevice Then
                                Me.ChkDevice1.Checked = True
                            ElseIf Me.ChkDevice4.Checked Then
                                Me.ChkDevice1.Checked = True
                            End If

                            optionRowCount = 4

                        Else
                            Me.LblHead1.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 2)

                            ' The one-time "no device" message is skipped when the user cancelled
                            ' the process.
                            If Not DeviceModel.getInstance().Updater.Canceled Then
                                If Not Me.m_shownLastMessage Then
                                    MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 38), MsgBoxStyle.OkOnly, ProgName)
                                End If
                                Me.m_shownLastMessage = True
                            End If

                        End If
                        ' With no device, manual update is the only action available.
                        Me.BtnManual.Enabled = True

                    Else
                        Me.LblHead1.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 2)

                        ' Start is enabled only while neither an update nor a restore runs.
                        ' Recover also needs saved old software.
                        If Not devicelog.DeviceModel.getInstance().Updater.IsUpdateRunning And Not devicelog.DeviceModel.getInstance().Updater.RestoreRunning Then
                            Me.BtnStart.Enabled = True

                            If devicelog.DeviceModel.getInstance().Updater.SavedOldSoftware Then
                                Me.BtnRecover.Enabled = True
                            End If
                        End If

                        ' A remote-group device offers its four variants, so the user can pick the
                        ' target variant.
                        If devicelog.DeviceModel.getInstance().Updater.CurrentDevice.DeviceGroup.ID = DeviceGroup.REMOTE.ID Then

                            Me.ChkDevice4.Text = AcceptedDevices.HULREMOTE.DeviceName
                            Me.pnlOption.Controls.Add(Me.pnlOPt4)
                            Me.pnlOPt4.Visible = True

                            Me.ChkDevice3.Text = AcceptedDevices.VECTORREMOTE.DeviceName
                            Me.pnlOption.Controls.Add(Me.pnlOPt3)
                            Me.pnlOPt3.Visible = True

                            Me.ChkDevice2.Text = AcceptedDevices.TRENDREMOTE.DeviceName
                            Me.pnlOption.Controls.Add(Me.pnlOpt2)
                            Me.pnlOpt2.Visible = True

                            Me.ChkDevice1.Text = AcceptedDevices.SERVICEREMOTE.DeviceName
                            Me.pnlOption.Controls.Add(Me.pnlOpt1)
                            Me.pnlOpt1.Visible = True

                            ' The detected variant is preselected unless the user already chose
                            ' one. After a manual start the detected device wins anyway. If the ID
                            ' matches none of the four, nothing is checked.
                            If Not Me.m_userSelectedDevice Or Me.m_searchByHand Then

                                If devicelog.DeviceModel.getInstance().Updater.CurrentDevice.ID.Equals(AcceptedDevices.SERVICEREMOTE.ID) Then
                                    Me.ChkDevice1.Checked = True
                                ElseIf devicelog.DeviceModel.getInstance().Updater.CurrentDevice.ID.Equals(AcceptedDevices.TRENDREMOTE.ID) Then
                                    Me.ChkDevice2.Checked = True
                                ElseIf devicelog.DeviceModel.getInstance().Updater.CurrentDevice.ID.Equals(AcceptedDevices.VECTORREMOTE.ID) Then
                                    Me.ChkDevice3.Checked = True
                                ElseIf devicelog.DeviceModel.getInstance().Updater.CurrentDevice.ID.Equals(AcceptedDevices.HULREMOTE.ID) Then
                                    Me.ChkDevice4.Checked = True
                                End If

                            End If
                            optionRowCount = 4

                        Else

                            ' Any other group gets one row naming the detected device, checked by
                            ' default.
                            Me.ChkDevice1.Text = devicelog.DeviceModel.getInstance().Updater.CurrentDevice.DeviceName
                            Me.pnlOption.Controls.Add(Me.pnlOpt1)
                            Me.pnlOpt1.Visible = True
                            Me.ChkDevice1.Checked = True
                        End If

                    End If

                    Me.pnlOption.Controls.Add(Me.pnlOptDevices)
                End If

                Me.pnlOption.ResumeLayout()
                Me.pnlOpt1.ResumeLayout()
                Me.pnlOpt2.ResumeLayout()
                Me.pnlOPt3.ResumeLayout()
                Me.pnlOPt4.ResumeLayout()
                Me.pnlOpt5.ResumeLayout()

                ' Reattached only after all programmatic Checked changes above.
                Me.registerOptionHandlers()

                Me.layoutForm(optionRowCount)

            End If

        Catch ex As Exception
            log.ErrorFormat("error while update update form, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing unless the detected device is in the remote group. Otherwise it maps the
    ''' checked row 1–4 to the matching accepted remote device and copies the software version and
    ''' serial number of the detected device onto it. StartUpdate passes the result as the update
    ''' target.
    ''' </summary>
    Private Function getDesiredRemoteDevice() As BreathDevice

        Dim device As BreathDevice = Nothing

        If DeviceModel.getInstance().Updater.CurrentDevice IsNot Nothing Then
            If DeviceModel.getInstance().Updater.CurrentDevice.DeviceGroup.ID = DeviceGroupId.REMOTE Then

                If Me.ChkDevice1.Checked Then
                    device = AcceptedDevices.SERVICEREMOTE
                ElseIf Me.ChkDevice2.Checked Then
                    device = AcceptedDevices.TRENDREMOTE
                ElseIf Me.ChkDevice3.Checked Then
                    device = AcceptedDevices.VECTORREMOTE
                ElseIf Me.ChkDevice4.Checked Then
                    device = AcceptedDevices.HULREMOTE
                End If

                device.SoftwareVersion = DeviceModel.getInstance().Updater.CurrentDevice.SoftwareVersion
                device.SerialNumber = DeviceModel.getInstance().Updater.CurrentDevice.SerialNumber
            End If
        End If

        Return device
    End Function

    ''' <summary>
    ''' Asks for confirmation (39) only while an update or restore runs. No keeps the form open; Yes
    ''' sets the updater's Cancel flag and lets the close go on.
    ''' </summary>
    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If devicelog.DeviceModel.getInstance().Updater.IsUpdateRunning Or devicelog.DeviceModel.getInstance().Updater.RestoreRunning Then

            If MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 39), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
            Else
                devicelog.DeviceModel.getInstance().Updater.Cancel = True
            End If
        End If

    End Sub


    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()

    End Sub


    ''' <summary>
    ''' Mouse position inside PnlUpdate at press time, used to drag the borderless form.
    ''' </summary>
    Private AMausX, AMausY As Single
    Private MDown As Boolean

    Private Sub PnlUpdate_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlUpdate.MouseMove

        If Me.MDown Then
            ' Example: pressed at X 10, now at X 14, so Left grows by 4. The panel moves with the
            ' form, so each move is again measured from the same grip point.
            Me.Left = CInt(Me.Left + e.X - Me.AMausX)
            Me.Top = CInt(Me.Top + e.Y - Me.AMausY)
        End If
    End Sub

    Private Sub PnlUpdate_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlUpdate.MouseDown

        Me.MDown = True
        Me.AMausX = e.X
        Me.AMausY = e.Y
    End Sub

    Private Sub PnlUpdate_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlUpdate.MouseUp

        Me.MDown = False
    End Sub


    ''' <summary>
    ''' Clears the manual and message flags first, so the finish messages of this run are shown.
    ''' </summary>
    Private Sub StartUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnStart.Click

        Me.m_searchByHand = False
        Me.m_shownMessage = False
        Me.m_shownLastMessage = False

        If Not devicelog.DeviceModel.getInstance().Updater.UpdateSucceed Then

            If Me.m_origDevice IsNot Nothing Then
                log.DebugFormat("user pushed start button in order to update device, {0}", Me.m_origDevice.ToString)
            Else
                log.DebugFormat("user pushed start button in order to update undisplayeable device")
            End If

            ' Passes NO_DEVICE_GROUP and no port, so the updater works with the detected device.
            ' For remote devices the chosen variant is passed as the target.
            devicelog.DeviceModel.getInstance().Updater.startUpdate(DeviceGroupId.NO_DEVICE_GROUP, Me.getDesiredRemoteDevice(), Nothing)
        Else

            If Me.m_origDevice IsNot Nothing Then
                log.DebugFormat("user pushed restart button in order to update device, {0}", Me.m_origDevice.ToString)
            Else
                log.DebugFormat("user pushed restart button in order to update undisplayeable device")
            End If

            ' After a successful update the button acts as a restart: it searches again and shows
            ' the searching state.
            devicelog.DeviceModel.getInstance().Updater.searchUpdateDevice()

            Me.updateView(False)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the form stored in Deklarationen.prfrmUpdate to 90% of the main form's height and 70%
    ''' of its width, centred on the main form's size. Example: a 1000×800 main form gives 700×720,
    ''' with Top 400−360=40 and Left 500−350=150.
    ''' </summary>
    Private Sub layoutForm(Optional ByVal deviceCount As Integer = 1)
        'Sizing
        Deklarationen.prfrmUpdate.Height = CInt(Deklarationen.PRFrmMain.Height * 0.9)
        Deklarationen.prfrmUpdate.Width = CInt(Deklarationen.PRFrmMain.Width * 0.7)

        Deklarationen.prfrmUpdate.Top = CInt(Deklarationen.PRFrmMain.Height / 2 - Deklarationen.prfrmUpdate.Height / 2)
        Deklarationen.prfrmUpdate.Left = CInt(Deklarationen.PRFrmMain.Width / 2 - Deklarationen.prfrmUpdate.Width / 2)

        PnlUpdate.Left = 0
        PnlUpdate.Top = 0
        PnlUpdate.Height = Deklarationen.prfrmUpdate.Height
        PnlUpdate.Width = Deklarationen.prfrmUpdate.Width

        LblHeadline.ForeColor = ColorTranslator.FromOle(COLOR_FONT)
        LblHeadline.Font = FontHead
        LblHeadline.Top = CInt(0.01 * PnlUpdate.Height)
        LblHeadline.Left = CInt(PnlUpdate.Width / 2 - LblHeadline.Width / 2)

        PnlHead.Width = CInt(PnlUpdate.Width * 0.9)
        PnlHead.Height = CInt(PnlUpdate.Height * 0.25)
        PnlHead.Top = CInt(0.05 * PnlUpdate.Height)
        PnlHead.Left = CInt(0.05 * PnlUpdate.Width)

        Deklarationen.prfrmUpdate.PnlDevice1.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
        Deklarationen.prfrmUpdate.PnlDevice2.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
        Deklarationen.prfrmUpdate.PnlDevice3.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
        Deklarationen.prfrmUpdate.PnlDevice4.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
        Deklarationen.prfrmUpdate.PnlDevice5.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

        ' Shrinks the head panel by 18% for each row below four. Example: height 200 with one row
        ' becomes 200−3×0.18×200=92, while four rows leave it at 200.
        Me.PnlHead.Height = CInt(Me.PnlHead.Height - (4 - deviceCount) * 0.18 * Me.PnlHead.Height)

        PnlMiddle.Width = CInt(PnlUpdate.Width * 0.9)
        PnlMiddle.Height = CInt(PnlUpdate.Height * 0.07)
        ' The middle panel sits below the head panel, offset by 10% of the total height.
        PnlMiddle.Top = CInt(0.1 * PnlUpdate.Height + PnlHead.Height)
        PnlMiddle.Left = CInt(0.05 * PnlUpdate.Width)

        BtnStart.Height = CInt(PnlMiddle.Height * 0.7)
        BtnRecover.Height = CInt(PnlMiddle.Height * 0.7)
        BtnManual.Height = CInt(PnlMiddle.Height * 0.7)

        BtnStart.Width = CInt(PnlMiddle.Width * 0.17)
        BtnRecover.Width = CInt(PnlMiddle.Width * 0.17)
        BtnManual.Width = CInt(PnlMiddle.Width * 0.17)

        BtnStart.Top = CInt(PnlMiddle.Height / 2 - BtnStart.Height / 2)
        BtnRecover.Top = CInt(PnlMiddle.Height / 2 - BtnStart.Height / 2)
        BtnManual.Top = CInt(PnlMiddle.Height / 2 - BtnStart.Height / 2)
        ' Button centres fall at 1/6, 1/2 and 5/6 of the middle panel's width: Start on the left,
        ' Manual in the middle, Recover on the right.
        BtnStart.Left = CInt(PnlMiddle.Width / 2 - PnlMiddle.Width / 3 - BtnStart.Width / 2)
        BtnManual.Left = CInt(PnlMiddle.Width / 2 - BtnManual.Width / 2)
        BtnRecover.Left = CInt(PnlMiddle.Width / 2 + PnlMiddle.Width / 3 - BtnRecover.Width / 2)

        PnlState.Width = CInt(PnlUpdate.Width * 0.9)
        ' The state panel takes the remaining height. Its top is 0.15H plus head and middle, and
        ' its height is 0.8H minus both, so it ends at 0.95H.
        PnlState.Height = CInt(PnlUpdate.Height - 0.2 * PnlUpdate.Height - PnlMiddle.Height - PnlHead.Height)
        PnlState.Top = CInt(0.15 * PnlUpdate.Height + PnlHead.Height + PnlMiddle.Height)
        PnlState.Left = CInt(0.05 * PnlUpdate.Width)

        TxtInfo.Height = PnlState.Height
        TxtInfo.Width = PnlState.Width

    End Sub

    ''' <summary>
    ''' Restores the saved old software after a Yes to question 27. The outcome arrives through
    ''' OnRestoreFinished.
    ''' </summary>
    Private Sub BtnRecover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRecover.Click

        If (MsgBox(ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 27), MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes) Then
            Return
        End If

        If Me.m_origDevice IsNot Nothing Then
            log.DebugFormat("user pushed restore button in order to update device, {0}", Me.m_origDevice.ToString)
        Else
            log.DebugFormat("user pushed restore button in order to update undisplayeable device")
        End If

        Me.m_searchByHand = False
        Me.m_shownMessage = False
        Me.m_shownLastMessage = False

        devicelog.DeviceModel.getInstance().Updater.restoreOldDeviceSoftware()
    End Sub

    ''' <summary>
    ''' The state flips after every click, even when no type was checked or the dialog was
    ''' cancelled, so clicks alternate between offering types and starting.
    ''' </summary>
    Private Sub BtnManual_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnManual.Click

        Me.handleManualUpdate()
        Me.m_searchByHandState = Not Me.m_searchByHandState
    End Sub

    ''' <summary>
    ''' On the second click, the checked row maps to a device group. Example: with ChkDevice3
    ''' checked, REMOTE.ID is cast to DeviceGroupId and passed with no target device and the port
    ''' chosen in the dialog. Row 4 has no group, so it leaves devType at −1 and nothing starts.
    ''' </summary>
    Private Sub handleManualUpdate()

        Dim devType As Integer = -1

        Me.m_shownMessage = False
        Me.m_shownLastMessage = False

        Try
            If Not Me.m_searchByHandState Then

                log.DebugFormat("user pushed manual button in order to select a device type next")

                Me.updateView(True)
            Else

                Me.m_searchByHand = True

                If Me.ChkDevice1.Checked Then
                    devType = DeviceGroup.CPAP.ID
                End If

                If Me.ChkDevice2.Checked Then
                    devType = DeviceGroup.AIB.ID
                End If

                If Me.ChkDevice3.Checked Then
                    devType = DeviceGroup.REMOTE.ID
                End If

                If Me.ChkDevice5.Checked Then
                    devType = DeviceGroup.PDB.ID
                End If

                If Not devType = -1 Then

                    If Me.m_origDevice IsNot Nothing Then
                        log.DebugFormat("user pushed manual button in order to update device, {0}", Me.m_origDevice.ToString)
                    Else
                        log.DebugFormat("user pushed manual button in order to update undisplayeable device")
                    End If

                    ' Lets pending window messages run, such as the repaint after updateView,
                    ' before the modal dialog blocks.
                    Application.DoEvents()
                    If Me.m_manualUpdateDialog.ShowDialog() = DialogResult.OK Then

                        Dim manualPortInfo As CommDevice
                        Dim message As String

                        manualPortInfo = Me.m_manualUpdateDialog.SelectedPortInfo
                        message = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 32)
                        message += Environment.NewLine + ResourceTools.getResourceString(Deklarationen.PRFrmMain.BootLng, 47)

                        ' The notice made of strings 32 and 47 is shown before the update starts
                        ' on the chosen port.
                        MsgBox(message)

                        DeviceModel.getInstance().Updater.startUpdate(CType(devType, DeviceGroupId), Nothing, manualPortInfo)
                    End If
                End If
            End If
        Catch ex As Exception
            log.Error("error while manual update start", ex)
        End Try

    End Sub

#End Region
End Class
