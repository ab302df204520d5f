' Start dialog that lets the user open a file, read an SD card or pick one of the devices reported
' by the parent form's device searcher while it scans ports. The searcher's events may come from
' another thread, so each handler re-posts itself to the UI thread before it adds, replaces or
' removes a device row or advances the progress bar by one step per scanned port. All selectable
' rows are kept in one ordered list with a single selected entry, shared by mouse hover, the Up
' and Down keys and Enter. Choosing a row closes the dialog: file and SD choices are read back
' through SelectedAction, and a device choice is written to the searcher's
' SelectedDeviceIdentityByUser.
Imports System.Reflection
Imports System.Threading
Imports ObdeRa.devicedef
Imports ObdeRa.devicecom
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.gui.ViewUtils

Public Class FrmStart

    ' get logger object for logging
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Parent form whose m_DeviceSearcher raises the events handled here and receives the chosen
    ''' device.
    ''' </summary>
    Private m_ParentFrm As FrmMain
    ''' <summary>
    ''' Reset to NoAction on each Shown; only the file and SD handlers change it, so choosing a
    ''' device or closing without a choice leaves NoAction.
    ''' </summary>
    Private m_SelectedUserAction As UserActions
    ''' <summary>
    ''' Port indices not yet reported by RaiseProgress; the cast in OnSetProgressMaxValue keeps the
    ''' searcher's own list object, so removals here change that list too.
    ''' </summary>
    Private m_PortIndizes As ArrayList
    ''' <summary>
    ''' Selectable rows in navigation order: the file entry, the SD entry, then devices in the order
    ''' they were found; at most one entry has isSelected set, which OnPaintPanelAsSelected and
    ''' PaintPanelAsDeselected maintain together.
    ''' </summary>
    Private m_SelectionPanelScrollList As ArrayList

#Region "public Functionalities"

    Public Sub New(ByVal parent As FrmMain)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'dialog Icon
        Me.Icon = GetEmbeddedIcon()

        'set the labels
        setlabels()
        ' Must be set before registerListener, which subscribes to events of this form's
        ' m_DeviceSearcher.
        m_ParentFrm = parent
        registerListener()


        'create a list of Panels to scroll through
        m_SelectionPanelScrollList = New ArrayList
        ' The file entry starts marked as selected, so the OnPaintPanelAsSelected call below only
        ' paints it and finds no other entry to deselect.
        m_SelectionPanelScrollList.Add(New ScrollPanel(Me.PnlFileOpen, True, PanelKind.FileOpening))
        m_SelectionPanelScrollList.Add(New ScrollPanel(Me.PnlSDLoading, False, PanelKind.SDloading))

        OnPaintPanelAsSelected(PnlFileOpen, Nothing)

    End Sub
    ''' <summary>
    ''' Pairs a selectable row panel with its selection flag and its kind; the kind decides which
    ''' handler Enter calls, and realPanel is matched by reference in getScrollElement.
    ''' </summary>
    Private Class ScrollPanel
        Private m_panel As Panel
        Private m_isSelected As Boolean
        Private m_Kind As PanelKind

        Public Sub New(ByVal aPanel As Panel, ByVal isSelected As Boolean, ByVal aKind As PanelKind)
            m_panel = aPanel
            m_isSelected = isSelected
            m_Kind = aKind
        End Sub

        Public Property isSelected() As Boolean
            Get
                Return m_isSelected
            End Get
            Set(ByVal a As Boolean)

                m_isSelected = a
            End Set
        End Property

        Public ReadOnly Property realPanel() As Panel
            Get
                Return m_panel
            End Get
        End Property

        Public ReadOnly Property Kind() As PanelKind
            Get
                Return m_Kind
            End Get
        End Property

    End Class

    ' <summary>
    ' Sets all Labels in current Language
    ' </summary>
    Private Sub setlabels()
        'Set Language Text on Labels
        Try
            LabelFoundDevices.Text = getResourceString(Deklarationen.PRFrmMain.BootLng, 2, "Found devices")
            LblAction.Text = getResourceString(Deklarationen.PRFrmMain.MnuLng, 1, "Open")
            LblFileOpen.Text = getResourceString(Deklarationen.PRFrmMain.MnuLng, 0, "File")
            LblLoadSD.Text = getResourceString(Deklarationen.PRFrmMain.MnuLng, 37, "Read SD-Card")
            ' The title is overwritten again by initAsDeviceSearchingDialog, which therefore sets
            ' its own title after calling this method.
            Me.Text = Deklarationen.ProgName + " " + getResourceString(Deklarationen.PRFrmMain.DeviceLng, 62, "Start")
            ToolStripStatusLabel.Text = getResourceString(Deklarationen.PRFrmMain.BootLng, 36, "Search Device ...")
        Catch ex As Exception
            log.ErrorFormat("Error in Method setlabels" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub registerListener()
        Try
            ' Each of these handlers checks InvokeRequired itself, so the searcher may raise them
            ' from any thread.
            With m_ParentFrm.m_DeviceSearcher
                AddHandler .NewDevicePortInformation, AddressOf OnDeviceInformationReceived
                AddHandler .SetProgressBarMaxValue, AddressOf OnSetProgressMaxValue
                AddHandler .RaiseProgress, AddressOf Me.OnRaiseProgressPortSteps
            End With

            ' Label, picture and panel of each option share the same handlers, so a click or hover
            ' anywhere on the row acts on the whole row; OnPaintPanelAsSelected resolves a label
            ' or picture sender to its row panel.
            AddHandler LblFileOpen.Click, AddressOf OnFileOpenClicked
            AddHandler LblFileOpen.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler PicOpen.Click, AddressOf OnFileOpenClicked
            AddHandler PicOpen.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler PnlFileOpen.Click, AddressOf OnFileOpenClicked
            AddHandler PnlFileOpen.MouseEnter, AddressOf OnPaintPanelAsSelected

            AddHandler LblLoadSD.Click, AddressOf OnSDloadingClicked
            AddHandler LblLoadSD.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler PicSD.Click, AddressOf OnSDloadingClicked
            AddHandler PicSD.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler PnlSDLoading.Click, AddressOf OnSDloadingClicked
            AddHandler PnlSDLoading.MouseEnter, AddressOf OnPaintPanelAsSelected
        Catch ex As Exception
            log.ErrorFormat("error in Method registerListener " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the dialog into a plain device search view: hides PnlUp, resets the progress bar to
    ''' empty and shows it, and drops every listed row.
    ''' </summary>
    Public Sub initAsDeviceSearchingDialog()
        PnlUp.Visible = False
        setlabels()
        ' Must follow setlabels, which would otherwise overwrite this title.
        Me.Text = getResourceString(Deklarationen.PRFrmMain.MnuLng, 10, "Automatic Device Search")
        Me.ToolStripProgressBar.Value = 0
        Me.StatusStrip1.Visible = True
        ' This also empties the selection list, so the file and SD entries are gone; Up, Down and
        ' Enter then cover only the devices found afterwards.
        clearAllFoundDevices()

    End Sub

#End Region

#Region "private Functionalities"


    Private Sub OnSetProgressMaxValue(ByVal aPortsIndexList As System.Collections.IList)
        Try
            ' Without a window (not shown yet, or closed: ShowDialog destroys it) nothing can be posted;
            ' Windows then reports no invoke required, Mono still does once a window had existed.
            If (StatusStrip1.InvokeRequired = False Or Not StatusStrip1.IsHandleCreated) Then
                m_PortIndizes = CType(aPortsIndexList, ArrayList)
                ' Example: 3 ports and a Step of 10 give a Maximum of 30, so each reported port
                ' adds one step of 10.
                Me.ToolStripProgressBar.Maximum = m_PortIndizes.Count * Me.ToolStripProgressBar.Step
                ' With no ports the Maximum is 0, which the bar has already reached, so the status
                ' strip is hidden at once.
                If (ToolStripProgressBar.Maximum <= ToolStripProgressBar.Value) Then
                    Me.StatusStrip1.Visible = False
                    Me.Refresh()
                End If
            Else
                ' Posts the same call to the UI thread and returns without waiting; the re-entered
                ' call then takes the first branch.
                BeginInvoke(New ProgressBarMaxValueSettingDelegate(AddressOf OnSetProgressMaxValue), New Object() {aPortsIndexList})
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler OnSetProgressMaxValue " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnRaiseProgressPortSteps(ByVal curPortIndex As Integer)
        Try
            If (StatusStrip1.InvokeRequired = False Or Not StatusStrip1.IsHandleCreated) Then
                ' Progress is only counted while the strip is shown; once it is hidden, later
                ' reports just refresh the form.
                If (StatusStrip1.Visible) Then
                    ' Steps only for indices still pending, so a port reported twice or never
                    ' announced adds no step.
                    If (m_PortIndizes.Contains(curPortIndex)) Then
                        Me.ToolStripProgressBar.PerformStep()
                        m_PortIndizes.Remove(curPortIndex)
                    End If

                    tryToHideProgressView()
                End If
                Me.Refresh()
            Else
                BeginInvoke(New ProgressViewRaisingWithInfoDelegate(AddressOf OnRaiseProgressPortSteps), New Object() {curPortIndex})
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler OnRaiseProgressPortSteps " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub tryToHideProgressView()
        Try
            ' The 200 ms pause runs on the UI thread and blocks it before the strip disappears.
            If (Me.ToolStripProgressBar.Value >= Me.ToolStripProgressBar.Maximum) Then
                Thread.Sleep(200)
                Me.StatusStrip1.Visible = False
            Else
                ' Every pending port has reported but the bar is not yet full: one more step is
                ' taken, and a later call that finds the bar full hides the strip.
                If (m_PortIndizes.Count = 0) Then
                    Me.ToolStripProgressBar.PerformStep()
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Method tryToHideProgressView " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnDeviceInformationReceived(ByVal aDevicePCPortInformation As DeviceIdentity)
        Try
            If (PnlDevices.InvokeRequired = False Or Not PnlDevices.IsHandleCreated) Then
                ' Only new or changed devices get a row; canDevicePanelBeAdded may also remove a
                ' stale row for the same port.
                If (Me.canDevicePanelBeAdded(aDevicePCPortInformation)) Then
                    Me.arrangeNewDevicePanel(aDevicePCPortInformation)
                End If
            Else
                BeginInvoke(New DeviceDetectedDelegate(AddressOf OnDeviceInformationReceived), New Object() {aDevicePCPortInformation})
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler OnDeviceInformationReceived " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub resizeThisDialog()
        Try
            ' Requests a fixed size; SetBoundsCore then raises the width to the form's minimum
            ' width or the widest visible top- or bottom-docked control, whichever is larger.
            Me.Size = New System.Drawing.Size(498, 240)
        Catch ex As Exception
            log.ErrorFormat("Error in Method resizeThisDialog " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog sizes itself (AutoSize, GrowAndShrink) to its top-docked panels. Windows gives it
    ''' the width of the widest such panel and never less than MinimumSize; Mono's layout counts no
    ''' width for top-docked panels and ignores a form's MinimumSize, so the same rule is kept here.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ' Example: a requested width of 250 with a MinimumSize width of 300 becomes 300, and grows
        ' further if a docked control needs more.
        width = Math.Max(width, Me.MinimumSize.Width)
        For Each curControl As Control In Me.Controls
            If curControl.Visible And (curControl.Dock = DockStyle.Top Or curControl.Dock = DockStyle.Bottom) Then
                ' PreferredSize is a client size; SizeFromClientSize adds the frame so it can be
                ' compared with the form's outer width.
                width = Math.Max(width, Me.SizeFromClientSize(curControl.PreferredSize).Width)
            End If
        Next
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub


    ''' <summary>
    ''' Matches rows by port first, then by serial. Same port with no serial removes the old row and
    ''' returns False. Same port with the same serial returns False. Same port with another serial
    ''' removes the old row and returns True. An unknown port returns True only with a serial.
    ''' Nothing returns False, and an exception is logged and the result so far returned.
    ''' </summary>
    Private Function canDevicePanelBeAdded(ByVal aDeviceIdentity As DeviceIdentity) As Boolean
        Dim result As Boolean = False
        Dim isDeviceNewFound = True
        Try
            If Not aDeviceIdentity Is Nothing Then
                Dim portInfo As CommDeviceInfo = aDeviceIdentity.ComInfo
                Dim serialNumber As SerialNumber = aDeviceIdentity.SerialNumber

                Dim foundDevices As New ArrayList
                ' The rows are copied first because clearDevicePanel removes from
                ' PnlAllFoundDevices.Controls inside the loop.
                foundDevices.AddRange(Me.PnlAllFoundDevices.Controls)

                For Each devicepanel As Panel In foundDevices
                    ' Each row wrapper carries its DeviceIdentity in Tag, set by
                    ' arrangeNewDevicePanel.
                    If (Not devicepanel.Tag Is Nothing) Then
                        Dim curDevice As DeviceIdentity = CType(devicepanel.Tag, DeviceIdentity)

                        If (curDevice.ComInfo.Equals(portInfo)) Then
                            isDeviceNewFound = False
                            If (serialNumber Is Nothing) Then
                                Me.clearDevicePanel(devicepanel)
                                result = False
                            Else
                                If (curDevice.SerialNumber.Equals(serialNumber)) Then : result = False
                                Else
                                    Me.clearDevicePanel(devicepanel)
                                    result = True
                                End If
                            End If
                        End If
                    End If
                Next

                'no old port info match was found --> create new port info in list
                If (isDeviceNewFound And Not serialNumber Is Nothing) Then
                    result = True
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method canDevicePanelBeAdded " & ex.ToString(), ex.StackTrace)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Removes one device row and its selection entry; if that row was selected, the selection
    ''' moves to the first remaining device row, or else to the file entry if it is still listed.
    ''' </summary>
    Private Sub clearDevicePanel(ByVal aDevicePanelToErase As Panel)
        Try
            Me.PnlAllFoundDevices.Controls.Remove(aDevicePanelToErase)

            ' The selection list holds the inner row panel, which is the wrapper's first child,
            ' not the wrapper itself.
            Dim scrollDevicePanel As ScrollPanel = getScrollElement(CType(aDevicePanelToErase.Controls(0), Panel))
            If (scrollDevicePanel.isSelected) Then
                If (PnlAllFoundDevices.Controls.Count > 0) Then
                    ' This must happen before the entry is removed below: selecting the new row
                    ' deselects this one through getScrollElement, which needs the entry still
                    ' listed.
                    OnPaintPanelAsSelected(PnlAllFoundDevices.Controls(0).Controls(0), Nothing)
                Else
                    If (Not getScrollElement(PnlFileOpen) Is Nothing) Then
                        OnPaintPanelAsSelected(PnlFileOpen, Nothing)
                    End If
                End If
            End If
            Me.m_SelectionPanelScrollList.Remove(scrollDevicePanel)

            Me.resizeThisDialog()
        Catch ex As Exception
            log.ErrorFormat("error in Method clearDevicePanel " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the entry by reference and returns Nothing when the panel is not listed, as with the
    ''' file and SD panels after clearAllFoundDevices.
    ''' </summary>
    Private Function getScrollElement(ByVal aPanel As Panel) As ScrollPanel
        Try
            For Each curScrollPanel As ScrollPanel In Me.m_SelectionPanelScrollList
                If (curScrollPanel.realPanel Is aPanel) Then
                    Return curScrollPanel
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error in Method getScrollElement " + ex.ToString, ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Private Sub clearAllFoundDevices()
        Try
            Me.PnlAllFoundDevices.Controls.Clear()
            ' Clears every entry, the file and SD ones included, not only the device rows.
            Me.m_SelectionPanelScrollList.Clear()
            Me.resizeThisDialog()
        Catch ex As Exception
            log.ErrorFormat("error in Method clearAllFoundDevices " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row: picture and name docked left, serial number docked right, inside a grey
    ''' panel that fills a top-docked wrapper holding the identity in Tag.
    ''' </summary>
    Private Sub arrangeNewDevicePanel(ByVal curDeviceIdentity As DeviceIdentity)
        Try
            Dim PicDeviceCur As New PictureBox
            PicDeviceCur.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
            PicDeviceCur.Dock = System.Windows.Forms.DockStyle.Left
            PicDeviceCur.Image = Me.PicDevice.Image
            PicDeviceCur.InitialImage = Nothing
            PicDeviceCur.Location = New System.Drawing.Point(5, 2)
            PicDeviceCur.Padding = New System.Windows.Forms.Padding(0, 3, 0, 5)
            PicDeviceCur.Size = New System.Drawing.Size(16, 24)

            Dim LblDeviceCur As New Label
            LblDeviceCur.AutoSize = True
            LblDeviceCur.Dock = System.Windows.Forms.DockStyle.Left
            LblDeviceCur.Location = New System.Drawing.Point(21, 2)
            LblDeviceCur.Padding = New System.Windows.Forms.Padding(5, 5, 0, 5)
            LblDeviceCur.Size = New System.Drawing.Size(66, 23)
            LblDeviceCur.Text = curDeviceIdentity.DeviceName

            Dim LblSNUmberCur As New Label
            LblSNUmberCur.AutoSize = True
            LblSNUmberCur.Dock = System.Windows.Forms.DockStyle.Right
            LblSNUmberCur.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
            Dim sn As Object = getResourceString(Deklarationen.PRFrmMain.PatLng, 26, "Serial Number")
            ' SerialNumber is not Nothing here, since canDevicePanelBeAdded returns True only when
            ' a serial is present.
            LblSNUmberCur.Text = sn + ": " + curDeviceIdentity.SerialNumber.ToString()

            Dim PnlDeviceCur As New Panel
            PnlDeviceCur.BackColor = System.Drawing.Color.FromArgb(240, 240, 240)
            PnlDeviceCur.Location = New System.Drawing.Point(18, 0)
            PnlDeviceCur.Dock = System.Windows.Forms.DockStyle.Fill
            PnlDeviceCur.Padding = New System.Windows.Forms.Padding(5, 2, 2, 2)

            PnlDeviceCur.Controls.Add(PicDeviceCur)
            PnlDeviceCur.Controls.Add(LblDeviceCur)
            PnlDeviceCur.Controls.Add(LblSNUmberCur)

            ' Docking follows reverse z-order; sending the picture to the back docks it first, so
            ' it sits at the far left, before the name label.
            PicDeviceCur.SendToBack()
            ' Registered before the selection call below, because OnPaintPanelAsSelected looks the
            ' panel up in this list.
            Me.m_SelectionPanelScrollList.Add(New ScrollPanel(PnlDeviceCur, False, PanelKind.DeviceOpening))

            ' Checked before the wrapper is added, so a count of 0 means this is the first device
            ' row; it takes the selection from whichever entry had it.
            If (Me.PnlAllFoundDevices.Controls.Count = 0) Then
                OnPaintPanelAsSelected(PnlDeviceCur, Nothing)
            End If

            Dim PnlAllFoundDevicesCur As New Panel
            PnlAllFoundDevicesCur.Dock = System.Windows.Forms.DockStyle.Top
            PnlAllFoundDevicesCur.Location = New System.Drawing.Point(0, 27)
            PnlAllFoundDevicesCur.Size = New System.Drawing.Size(403, 32)
            PnlAllFoundDevicesCur.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
            PnlAllFoundDevicesCur.Controls.Add(PnlDeviceCur)
            PnlAllFoundDevicesCur.Tag = curDeviceIdentity
            PnlAllFoundDevices.Controls.Add(PnlAllFoundDevicesCur)

            ' Bringing the top-docked wrapper to the front docks it last, so it stacks below the
            ' earlier rows and the on-screen order matches the list order.
            PnlAllFoundDevicesCur.BringToFront()
            Me.Refresh()

            AddHandler PicDeviceCur.Click, AddressOf OnDeviceSelectedClicked
            AddHandler PicDeviceCur.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler LblDeviceCur.Click, AddressOf OnDeviceSelectedClicked
            AddHandler LblDeviceCur.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler LblSNUmberCur.Click, AddressOf OnDeviceSelectedClicked
            AddHandler LblSNUmberCur.MouseEnter, AddressOf OnPaintPanelAsSelected
            AddHandler PnlDeviceCur.Click, AddressOf OnDeviceSelectedClicked
            AddHandler PnlDeviceCur.MouseEnter, AddressOf OnPaintPanelAsSelected

            resizeThisDialog()
        Catch ex As Exception
            log.ErrorFormat("Error in Method arrangeNewDevicePanel " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnFileOpenClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Recorded before Close; FormClosing still runs after this.
            m_SelectedUserAction = UserActions.FileLoading
            Me.Close()
        Catch ex As Exception
            log.ErrorFormat("error in method OnFileOpenClicked " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub OnSDloadingClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            m_SelectedUserAction = UserActions.SDLoading
            Me.Close()
        Catch ex As Exception
            log.ErrorFormat("error in method OnSDloadingClicked " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the inner row panel or any of its children: a child resolves to its parent panel,
    ''' whose parent wrapper holds the DeviceIdentity in Tag.
    ''' </summary>
    Private Sub OnDeviceSelectedClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim curDevicePanel As Panel
            If (TypeOf sender Is Label Or TypeOf sender Is PictureBox) Then
                curDevicePanel = CType(sender.parent, Panel)
            Else
                curDevicePanel = CType(sender, Panel)
            End If
            Dim parentPanel As Panel = CType(curDevicePanel.Parent, Panel)
            Dim curSelectedDeviceByUser As DeviceIdentity = CType(parentPanel.Tag, DeviceIdentity)
            With m_ParentFrm.m_DeviceSearcher
                .SelectedDeviceIdentityByUser = curSelectedDeviceByUser
            End With
            Me.Close()
        Catch ex As Exception
            log.ErrorFormat("error in method OnDeviceSelectedClicked " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub FrmStart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim alreadyDone As Boolean = False
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Enter acts on the selected entry through the same handlers as a click,
                    ' passing the inner row panel as sender.
                    For Each curScrollPanel As ScrollPanel In Me.m_SelectionPanelScrollList
                        If (curScrollPanel.isSelected) Then
                            Select Case curScrollPanel.Kind
                                Case PanelKind.FileOpening
                                    OnFileOpenClicked(curScrollPanel.realPanel, Nothing)
                                Case PanelKind.SDloading
                                    OnSDloadingClicked(curScrollPanel.realPanel, Nothing)
                                Case PanelKind.DeviceOpening
                                    OnDeviceSelectedClicked(curScrollPanel.realPanel, Nothing)
                            End Select
                        End If
                    Next

                    e.Handled = True
                Case Keys.Down
                    ' With one entry or none there is nothing to move to, and the key is left
                    ' unhandled.
                    If (Me.m_SelectionPanelScrollList.Count <= 1) Then
                        Exit Sub
                    End If

                    Dim pastSelected As Boolean = False
                    Dim preView As Panel
                    ' Selects the entry after the selected one; if the last entry or no entry is
                    ' selected, the first entry (preView) is taken. Example: with file, SD and one
                    ' device listed and SD selected, Down selects the device, and pressing it
                    ' again selects the file entry.
                    For Each curScrollPanel As ScrollPanel In Me.m_SelectionPanelScrollList
                        If (preView Is Nothing) Then
                            preView = curScrollPanel.realPanel
                        End If
                        If (pastSelected) Then
                            OnPaintPanelAsSelected(curScrollPanel.realPanel, Nothing)
                            alreadyDone = True

                            Exit For
                        End If

                        If (curScrollPanel.isSelected) Then
                            pastSelected = True
                        End If
                    Next

                    If Not alreadyDone Then
                        OnPaintPanelAsSelected(preView, Nothing)
                    End If
                    e.Handled = True
                Case Keys.Up
                    ' alreadyDone starts False for every key, so each branch can use it as its own
                    ' flag.
                    If (Me.m_SelectionPanelScrollList.Count <= 1) Then
                        Exit Sub
                    End If
                    Dim prePreView As Panel

                    ' Selects the entry before the selected one. When the first entry is selected,
                    ' prePreView ends the loop holding the last entry, so the selection wraps.
                    ' Example: with file, SD and one device listed and the file entry selected, Up
                    ' selects the device.
                    For Each curScrollPanel As ScrollPanel In Me.m_SelectionPanelScrollList
                        If (curScrollPanel.isSelected) Then
                            If Not prePreView Is Nothing Then
                                OnPaintPanelAsSelected(prePreView, Nothing)
                                alreadyDone = True
                            Else
                                'There is no panel before it in the list that can be selected
                            End If
                        End If
                        prePreView = curScrollPanel.realPanel
                    Next
                    If Not alreadyDone Then
                        OnPaintPanelAsSelected(prePreView, Nothing)
                    End If

                    e.Handled = True
                Case Else
                    e.Handled = False
            End Select
        Catch ex As Exception
            log.ErrorFormat("Error in method FrmStart_KeyDown " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub FrmStart_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            'this method is s saftey-net to inform about user-closing this dialog
            'because at this dialog-state there is no need to prepare something to close
            m_ParentFrm.LoadingCanceledByUser = True
        Catch ex As Exception
            log.ErrorFormat("error while tried to handle closing event " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub FrmStart_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Runs each time the form is shown, so a choice from an earlier showing is not reported
        ' again.
        m_SelectedUserAction = UserActions.NoAction

        With m_ParentFrm.m_DeviceSearcher
            .SelectedDeviceIdentityByUser = Nothing
        End With

    End Sub

    ''' <summary>
    ''' Hover and keyboard both select through this method. It paints the row grey and, if the row
    ''' was not already selected, deselects the previously selected entry and marks this one,
    ''' keeping a single selection.
    ''' </summary>
    Private Sub OnPaintPanelAsSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim curPanelParent As Panel
            If (TypeOf sender Is Label Or TypeOf sender Is PictureBox) Then
                curPanelParent = CType(sender.parent, Panel)
            Else
                curPanelParent = CType(sender, Panel)
            End If

            curPanelParent.BackColor = Color.FromArgb(140, 140, 140)
            ' Only picture boxes get the row colour; labels inside the row are left unchanged.
            For Each curLabelPictureControl As Control In curPanelParent.Controls
                If (TypeOf curLabelPictureControl Is PictureBox) Then
                    Dim curPictureBox As PictureBox = CType(curLabelPictureControl, PictureBox)
                    curPictureBox.BackColor = Color.FromArgb(140, 140, 140)
                End If
            Next

            ' An already selected row is only repainted; the constructor relies on this for the
            ' file entry.
            If (getScrollElement(curPanelParent).isSelected = False) Then
                For Each scrollPanel As ScrollPanel In m_SelectionPanelScrollList
                    If (scrollPanel.isSelected) Then
                        PaintPanelAsDeselected(scrollPanel.realPanel)
                        Exit For
                    End If
                Next
                getScrollElement(curPanelParent).isSelected = True
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler OnPaintPanelAsSelected " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Paints a row white and clears its flag; the panel must still be in the selection list for
    ''' the flag to be found.
    ''' </summary>
    Private Sub PaintPanelAsDeselected(ByVal curPanel As Panel)
        Try
            curPanel.BackColor = Color.FromArgb(255, 255, 255)
            For Each curLabelPictureControl As Control In curPanel.Controls
                If (TypeOf curLabelPictureControl Is PictureBox) Then
                    Dim curPictureBox As PictureBox = CType(curLabelPictureControl, PictureBox)
                    curPictureBox.BackColor = Color.FromArgb(255, 255, 255)
                End If
            Next
            getScrollElement(curPanel).isSelected = False
        Catch ex As Exception
            log.ErrorFormat("error in Eventhandler OnPaintPanelAsDeselected " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "public Properties and types"

    ''' <summary>
    ''' Tells the Enter key which handler runs for an entry.
    ''' </summary>
    Public Enum PanelKind
        FileOpening
        SDloading
        DeviceOpening
    End Enum

    ''' <summary>
    ''' NoAction is also what remains after choosing a device or closing without a choice.
    ''' </summary>
    Public Enum UserActions
        NoAction
        FileLoading
        SDLoading
    End Enum

    Public ReadOnly Property SelectedAction() As UserActions
        Get
            Return m_SelectedUserAction
        End Get
    End Property

#End Region

End Class
