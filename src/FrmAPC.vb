' Displays the APC event log of the device held by DeviceModel: a filterable event list on the
' left and a parameter overview on the right. showView rebuilds the left list from APC_EntryList,
' applies the four checkbox filters, builds the right panel from APC_ParameterOverview and then
' selects an entry. Selecting an entry writes its list index to SelectedAPC_Index and refreshes
' the right-hand values. Checkbox states are read from and written back to the IniData given to
' the constructor, and are also pushed into the device logs as a kind-to-Boolean map. Rows built
' in code are found again later by their Name and Tag, so builders and lookups must use the same
' keys.
Imports System.Reflection

Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.installation
Imports ObdeRa.gui

Public Class FrmAPC

    ''' <summary>
    ''' Settings object that supplies the saved checkbox states at construction and receives them
    ''' again on every checkbox change; may be Nothing, in which case both directions are skipped.
    ''' </summary>
    Private m_IniData As IniData

    ''' <summary>
    ''' Fixed order Alert, Delete, Parameter, Time; index i here matches index i of
    ''' IniData.APCchkStates in both reading and writing.
    ''' </summary>
    Private chkBoxList As CheckBox()

    ''' <summary>
    ''' Serial of the device last shown in the right view, used by DeviceChanged so the "no data"
    ''' message appears once per device rather than on every showView.
    ''' </summary>
    Private m_noticedDeviceSerial As SerialNumber

    Private Shared log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New(ByVal myIniData As IniData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.FlowPnlEventInfoRight.Controls.Clear()

        m_IniData = myIniData

        ' Must be built before setCheckedStatusFromIni, which indexes into this array.
        Me.chkBoxList = New CheckBox() {ChkAlert, ChkDelete, ChkParameter, ChkTime}

        setCheckedStatusFromIni()

        ' Set here so DeviceChanged has a serial to compare against before the first
        ' paintRightParameterView.
        m_noticedDeviceSerial = New SerialNumber(String.Empty)
    End Sub

    Public Sub showView()

        Try

            log.DebugFormat("APC  view selected")

            Me.Cursor = Cursors.WaitCursor

            ' Pushes the current filter states into the device logs before anything is drawn.
            setCheckedStatusInDataModel()

            initToolTips()

            ' Rebuilds every row from scratch, then filterAPCeventList hides the kinds whose
            ' checkbox is cleared.
            getAPCdataAndPaintLeftView()

            filterAPCeventList()

            Me.Activate()

            Me.Cursor = Cursors.Arrow
            Me.Show()

            ' Runs after Show and before setLastEventAsSelected, because updateRightParameterView
            ' only fills panels that already exist in FlowPnlEventInfoRight.
            paintRightParameterView()

            setLastEventAsSelected()

            Me.PnlAPCListLeft.Focus()

        Catch ex As Exception
            log.ErrorFormat("Error in method showView " & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub initToolTips()
        Try

            Dim ToolText As String

            ' Each legend icon and its checkbox get the same text, resource ids 29 to 32 in the
            ' PrintLng language, each passed with an English text.
            ToolText = getResourceString(PRFrmMain.PrintLng, 29, "Date and Time changed")
            Me.ToolTip.SetToolTip(Me.PicTime, ToolText)
            Me.ToolTip.SetToolTip(Me.ChkTime, ToolText)

            ToolText = getResourceString(PRFrmMain.PrintLng, 30, "counters reset")
            Me.ToolTip.SetToolTip(Me.PicDelete, ToolText)
            Me.ToolTip.SetToolTip(Me.ChkDelete, ToolText)

            ToolText = getResourceString(PRFrmMain.PrintLng, 31, "Start or Stop of an Alarm")
            Me.ToolTip.SetToolTip(Me.PicAlert, ToolText)
            Me.ToolTip.SetToolTip(Me.ChkAlert, ToolText)

            ToolText = getResourceString(PRFrmMain.PrintLng, 32, "Parameter changes")
            Me.ToolTip.SetToolTip(Me.PicParameter, ToolText)
            Me.ToolTip.SetToolTip(Me.ChkParameter, ToolText)

        Catch ex As Exception
            log.ErrorFormat("Error in method initToolTips", ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the visible row docked lowest in the list; if every row is hidden it selects the row
    ''' at Controls(0) anyway, so the right view still shows values.
    ''' </summary>
    Private Sub setLastEventAsSelected()
        Try

            ' Rows are added with BringToFront and docked Top; docking runs in reverse z-order, so
            ' Controls(0) is the last entry added and sits at the bottom, and this loop walks from
            ' the bottom row upward.
            For Each c As Panel In Me.PnlAPCListLeft.Controls
                If (c.Visible = True) Then
                    Dim p As Panel
                    ' The handler expects the inner info panel, which carries the entry index in
                    ' its Tag, not the outer holder.
                    p = c.Controls("APCinfoPanel")
                    OnAPCeventSelectedClicked(p, Nothing)
                    Exit Sub
                End If
            Next

            If (PnlAPCListLeft.Controls.Count <> 0) Then
                Dim newestEventPanel As Panel
                newestEventPanel = PnlAPCListLeft.Controls(0)
                Dim p As Panel
                p = newestEventPanel.Controls("APCinfoPanel")
                OnAPCeventSelectedClicked(p, Nothing)
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method paintLastEventAsSelected " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the right panel with one row per parameter present in APC_ParameterOverview, in the
    ''' order given by CollectionArrangement, and records the device serial for DeviceChanged.
    ''' </summary>
    Private Sub paintRightParameterView()
        Try

            If DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Return
            End If

            ' Reset right view
            Me.FlowPnlEventInfoRight.Controls.Clear()

            Dim parameterOverview As Hashtable = DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_ParameterOverview

            If (parameterOverview.Count <> 0) Then
                For Each ParaID As APC_Entry_ID In APC_OverviewParameter.CollectionArrangement
                    ' IDs in the arrangement but absent from the overview get no row;
                    ' updateRightParameterView then finds no panel for them and skips them.
                    If (Not parameterOverview(ParaID) Is Nothing) Then
                        Dim Para As APC_OverviewParameter
                        Para = parameterOverview(ParaID)
                        AddNewPanelInFlowPanel(Para.ID, APC_Entry.getTranslatedAPCName(Para.ID), Para.valueText)
                    End If
                Next
            Else
                If DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_EntryList.Count = 0 Then
                    Dim msg As String = getResourceString(PRFrmMain.IniLng, 89, "No APC Data available.")
                    If (DeviceChanged()) Then
                        MsgBox(msg)
                    End If
                End If
            End If

            m_noticedDeviceSerial = New SerialNumber(DeviceModel.getInstance.CurrentDevice.SerialNumber.ToString)

            ' The row widths are only known once all rows are added, so alignment happens after
            ' the loop.
            indentParameterValues()

        Catch ex As Exception
            log.ErrorFormat("Error in method getParaDataAndPaintRightView " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Compares serial strings; if the lookup throws, the Catch falls through and the function
    ''' returns the default False, so no message is shown.
    ''' </summary>
    Private Function DeviceChanged() As Boolean
        Try
            If (m_noticedDeviceSerial.ToString = DeviceModel.getInstance.CurrentDevice.SerialNumber.ToString) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            log.ErrorFormat("Error while getting deviceChangedStatus in method DeviceChanged " & ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Updates existing right-hand rows in place without rebuilding them: each value label gets the
    ''' current text and each row is shown only while its parameter is valid.
    ''' </summary>
    Private Sub updateRightParameterView()
        Try

            If DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Return
            End If

            ' Hidden during the update to avoid a repaint per row; the caller's Finally makes it
            ' visible again.
            Me.FlowPnlEventInfoRight.Visible = False
            Me.Refresh()

            For Each APCpara As APC_OverviewParameter In DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_ParameterOverview.Values
                ' Rows are found by the Name set from the parameter ID in AddNewPanelInFlowPanel.
                Dim paraPanel As Panel = FlowPnlEventInfoRight.Controls(APCpara.ID.ToString())
                If Not paraPanel Is Nothing Then
                    Dim paraValueLabel As Label
                    paraValueLabel = paraPanel.Controls("ParaValue")
                    paraValueLabel.Text = APCpara.valueText
                    If APCpara.isValid = True Then
                        paraPanel.Visible = True
                    Else
                        paraPanel.Visible = False
                    End If
                End If
            Next

        Catch ex As Exception
            log.ErrorFormat("Error in method getParaDataAndPaintRightView " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one row per entry in APC_EntryList, in list order, storing each entry's list
    ''' position so a click can map back to it.
    ''' </summary>
    Private Sub getAPCdataAndPaintLeftView()
        Try

            Me.PnlAPCListLeft.Controls.Clear()

            If DeviceModel.getInstance.CurrentDevice Is Nothing = False Then

                Dim textValue As String
                Dim APCentryList As ArrayList = DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_EntryList

                For Each aEntry As APC_Entry In APCentryList
                    Dim currentEventType As APC_Entry.APC_EventKind = aEntry.EventKind
                    ' IndexOf searches the list, so for entries that compare equal it gives the
                    ' first one's position.
                    Dim APCelementIndex As Integer = APCentryList.IndexOf(aEntry)
                    ' Counter-reset entries show a translated "counter reset" text in place of a
                    ' value, using the same resource id 30 as the Delete tooltip.
                    If currentEventType = APC_Entry.APC_EventKind.DeletedEntry Then
                        textValue = aEntry.CurNameStr + " " + getResourceString(PRFrmMain.PrintLng, 30, "counter reset")
                    Else
                        textValue = aEntry.CurNameStr + " " + aEntry.ValueActualStr
                    End If

                    arrangeNewEventPanel(APCelementIndex, currentEventType, aEntry.CurTimeStamp, textValue)
                Next
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method getAPCdataAndPaintLeftView " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one list row: an outer holder (Tag = event kind, used by the filter) wrapping a white
    ''' info panel named "APCinfoPanel" (Tag = entry index, used on selection) that holds the icon,
    ''' timestamp and text.
    ''' </summary>
    Private Sub arrangeNewEventPanel(ByVal APCelementIndex As Integer, ByVal aEventKind As APC_Entry.APC_EventKind, ByVal aEventTime As Date, ByVal EventText As String)
        Try
            Dim RegularFont As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)

            Dim APCPicture As PictureBox
            APCPicture = New PictureBox()
            APCPicture.BackColor = Color.White

            ' Icons are cloned from the legend picture boxes so each row owns its own Image; a
            ' kind with no case here gets no icon.
            Select Case aEventKind
                Case APC_Entry.APC_EventKind.AlertEntry
                    APCPicture.Image = Me.PicAlert.BackgroundImage.Clone

                Case APC_Entry.APC_EventKind.DeletedEntry
                    APCPicture.Image = Me.PicDelete.BackgroundImage.Clone

                Case APC_Entry.APC_EventKind.ParameterEntry
                    APCPicture.Image = Me.PicParameter.BackgroundImage.Clone

                Case APC_Entry.APC_EventKind.TimeChangeEntry
                    APCPicture.Image = Me.PicTime.BackgroundImage.Clone
            End Select


            ' Fixed x positions 16, 62 and 225 lay icon, date and text out in columns with the
            ' same y of 11 on every row.
            APCPicture.Location = New Point(16, 11)
            APCPicture.Size = New Size(16, 16)

            Dim APCdate As Label
            APCdate = New Label()
            APCdate.AutoSize = True
            APCdate.Location = New Point(62, 11)
            APCdate.Font = RegularFont
            APCdate.Text = aEventTime.ToString

            Dim APCEvent As Label
            APCEvent = New Label()
            APCEvent.AutoSize = True
            APCEvent.Location = New Point(225, 11)
            APCEvent.Font = RegularFont
            APCEvent.Text = EventText

            Dim APCinfoPanel As Panel
            APCinfoPanel = New Panel()
            APCinfoPanel.BackColor = Color.White
            APCinfoPanel.Dock = DockStyle.Fill
            APCinfoPanel.Name = "APCinfoPanel"

            APCinfoPanel.Controls.Add(APCPicture)
            APCinfoPanel.Controls.Add(APCdate)
            APCinfoPanel.Controls.Add(APCEvent)

            APCinfoPanel.Tag = APCelementIndex

            Dim APCHolder As Panel
            APCHolder = New Panel()
            ' A height of 44 minus the 6-pixel bottom padding leaves a 38-pixel info panel and a
            ' 6-pixel gap between rows; the mouse wheel step of 44 matches this height.
            APCHolder.Size = New Size(0, 44)
            APCHolder.Dock = DockStyle.Top
            APCHolder.Padding = New Padding(0, 0, 0, 6)

            APCHolder.Controls.Add(APCinfoPanel)
            APCHolder.Tag = aEventKind

            Me.PnlAPCListLeft.Controls.Add(APCHolder)
            APCHolder.BringToFront()
            ' Date-reference entries are built but hidden; filterAPCeventList has no case for this
            ' kind, so they stay hidden.
            If aEventKind = APC_Entry.APC_EventKind.DatReferenceEntry Then
                APCHolder.Visible = False
            End If

            Me.Refresh()

            'exec mouse events
            AddHandler APCPicture.Click, AddressOf OnAPCeventSelectedClicked
            AddHandler APCdate.Click, AddressOf OnAPCeventSelectedClicked
            AddHandler APCEvent.Click, AddressOf OnAPCeventSelectedClicked
            AddHandler APCinfoPanel.Click, AddressOf OnAPCeventSelectedClicked
            ' Entering a row takes focus to the list, so wheel events reach
            ' PnlAPCListLeft_MouseWheel.
            AddHandler APCHolder.MouseEnter, AddressOf OnAPCEventHolderMouseEnter

        Catch ex As Exception
            log.ErrorFormat("Error in method arrangeNewEventPanel " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one right-hand row named after the parameter ID, with a name label and a value label
    ''' side by side.
    ''' </summary>
    Private Sub AddNewPanelInFlowPanel(ByVal ParaID As APC_Entry_ID, ByVal ParaName As String, ByVal ParaValue As String)

        Try

            Dim RegularFont As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)

            Dim ParameterNameLabel As Label
            ParameterNameLabel = New Label
            ParameterNameLabel.Name = "ParaName"
            ParameterNameLabel.Text = ParaName
            ParameterNameLabel.Font = RegularFont
            ParameterNameLabel.Dock = DockStyle.Left

            ParameterNameLabel.Padding = New Padding(0, 0, 10, 0)
            ' The extra 10 covers the 10-pixel right padding so the name text is not clipped;
            ' indentParameterValues may widen this later.
            ParameterNameLabel.Width = ViewUtils.getTextSize(ParaName, ParameterNameLabel.Font).Width + 10
            ParameterNameLabel.Height = ViewUtils.getTextSize(ParaName, ParameterNameLabel.Font).Height

            Dim ParameterValueLabel As Label
            ParameterValueLabel = New Label
            ParameterValueLabel.Name = "ParaValue"
            ParameterValueLabel.Text = ParaValue
            ParameterValueLabel.Font = RegularFont
            ParameterValueLabel.AutoSize = True
            ParameterValueLabel.Dock = DockStyle.Left
            ParameterValueLabel.Padding = New Padding(0, 0, 10, 0)

            Dim NewPanel As Panel
            NewPanel = New Panel()
            NewPanel.Name = ParaID.ToString()
            NewPanel.BackColor = Me.FlowPnlEventInfoRight.BackColor
            NewPanel.AutoSize = True
            NewPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            ' The value label is added before the name label: Left docking runs in reverse
            ' z-order, so the name is docked first and lands on the left.
            NewPanel.Controls.Add(ParameterValueLabel)
            NewPanel.Controls.Add(ParameterNameLabel)
            NewPanel.MinimumSize = New Size(0, 26)
            NewPanel.Padding = New Padding(0, 6, 0, 0)

            Me.FlowPnlEventInfoRight.Controls.Add(NewPanel)
            ' In a flow panel the order follows the Controls collection; SendToBack keeps each new
            ' row last, preserving the CollectionArrangement order.
            NewPanel.SendToBack()

        Catch ex As Exception
            log.ErrorFormat("Error in method AddNewPanelInFlowPanel " & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Gives every name label the width of the widest one so all values start at the same x; for
    ''' widths 80, 95 and 120, all three become 120.
    ''' </summary>
    Private Sub indentParameterValues()
        Try
            'calculate the Size for all ParameterName like the longest in the rigth scroll panel
            Dim ParameterNameHorizontalSize As Integer
            For Each ParamterContainer As Panel In Me.FlowPnlEventInfoRight.Controls
                Dim ParameterName As Label
                ParameterName = ParamterContainer.Controls("ParaName")
                If Not ParameterName Is Nothing Then
                    If (ParameterNameHorizontalSize < ParameterName.Width) Then
                        ParameterNameHorizontalSize = ParameterName.Width
                    End If
                End If
            Next

            'resize all ParameterNames to equal size so that all Paramtervalue get indented
            For Each ParamterContainer As Panel In Me.FlowPnlEventInfoRight.Controls
                Dim ParameterName As Label
                ParameterName = ParamterContainer.Controls("ParaName")
                If Not ParameterName Is Nothing Then
                    ParameterName.Width = ParameterNameHorizontalSize
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("Error in method indentParameterValues " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Highlights the clicked row in grey, stores its entry index in SelectedAPC_Index and
    ''' refreshes the right-hand values.
    ''' </summary>
    Private Sub OnAPCeventSelectedClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' This hides the list and the right-hand update hides the right panel; the Finally
            ' below shows both again even if a step throws.
            Me.PaintAllAPCeventPanelsAsDeselected()

            Dim SelectedEventPanel As Panel
            If TypeOf (sender) Is Label Or TypeOf sender Is PictureBox Then
                SelectedEventPanel = CType(sender.parent, Panel)
            Else
                SelectedEventPanel = CType(sender, Panel)
            End If

            SelectedEventPanel.BackColor = Color.FromArgb(140, 140, 140)
            Me.Refresh()

            Dim tagValue As Int32
            ' Reads the list position stored in the info panel's Tag by arrangeNewEventPanel.
            tagValue = CType(SelectedEventPanel.Tag, Int32)

            DeviceModel.getInstance.CurrentDevice.DeviceLogs.SelectedAPC_Index = tagValue

            Me.updateRightParameterView()

        Catch ex As Exception
            log.ErrorFormat("error in method OnDeviceSelectedClicked " & ex.ToString, ex.StackTrace)
        Finally
            Me.FlowPnlEventInfoRight.Visible = True
            Me.PnlAPCListLeft.Visible = True
            Me.Refresh()
        End Try

    End Sub
    ''' <summary>
    ''' Shows or hides each row by its holder's Tag kind against the matching checkbox; kinds
    ''' without a case keep their current visibility.
    ''' </summary>
    Private Sub filterAPCeventList()

        Try
            ' Hidden during the loop to avoid relayout per row; the Finally shows it again.
            Me.PnlAPCListLeft.Visible = False
            For Each APCEventPanelWrapper As Panel In Me.PnlAPCListLeft.Controls
                ' APCEventPanel - includes Icon, Time and Eventtext
                Dim EventKind As APC_Entry.APC_EventKind
                EventKind = CType(APCEventPanelWrapper.Tag, APC_Entry.APC_EventKind)
                Select Case EventKind
                    Case APC_Entry.APC_EventKind.AlertEntry
                        APCEventPanelWrapper.Visible = ChkAlert.Checked
                    Case APC_Entry.APC_EventKind.DeletedEntry
                        APCEventPanelWrapper.Visible = ChkDelete.Checked
                    Case APC_Entry.APC_EventKind.ParameterEntry
                        APCEventPanelWrapper.Visible = ChkParameter.Checked
                    Case APC_Entry.APC_EventKind.TimeChangeEntry
                        APCEventPanelWrapper.Visible = ChkTime.Checked
                End Select
            Next

        Catch ex As Exception
            log.ErrorFormat("error in method filterAPCeventList " & ex.ToString, ex.StackTrace)
        Finally
            Me.PnlAPCListLeft.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Resets every info panel to white; the list is left hidden, and OnAPCeventSelectedClicked's
    ''' Finally makes it visible.
    ''' </summary>
    Private Sub PaintAllAPCeventPanelsAsDeselected()

        Try
            Me.PnlAPCListLeft.Visible = False
            For Each APCEventPanelWrapper As Panel In Me.PnlAPCListLeft.Controls
                ' The APCEventPanelWrapper has two child elements. Here only the APCEventPanel is selected
                Dim APCEventPanel As Panel
                APCEventPanel = APCEventPanelWrapper.Controls("APCinfoPanel")
                If APCEventPanel.BackColor <> Color.White Then
                    APCEventPanel.BackColor = Color.White
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("Error in  method PaintAllAPCeventPanelsAsDeselected " & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Loads saved checkbox states without firing the change handlers, which would otherwise
    ''' filter, save and reselect while the form is still being built.
    ''' </summary>
    Private Sub setCheckedStatusFromIni()
        Try
            RemoveHandler Me.ChkAlert.CheckedChanged, AddressOf Me.ChkAlert_CheckedChanged
            RemoveHandler Me.ChkTime.CheckedChanged, AddressOf Me.ChkTime_CheckedChanged
            RemoveHandler Me.ChkDelete.CheckedChanged, AddressOf Me.ChkDelete_CheckedChanged
            RemoveHandler Me.ChkParameter.CheckedChanged, AddressOf Me.ChkParameter_CheckedChanged

            If Not Me.m_IniData Is Nothing Then

                If m_IniData.APCchkStates Is Nothing = False Then

                    For i As Integer = 0 To m_IniData.APCchkStates.Length - 1
                        ' Only True entries are applied; False entries leave the designer's
                        ' initial state unchanged.
                        If m_IniData.APCchkStates(i) = True Then
                            Me.chkBoxList(i).Checked = True
                        End If
                    Next
                End If
            End If

            AddHandler Me.ChkAlert.CheckedChanged, AddressOf Me.ChkAlert_CheckedChanged
            AddHandler Me.ChkTime.CheckedChanged, AddressOf Me.ChkTime_CheckedChanged
            AddHandler Me.ChkDelete.CheckedChanged, AddressOf Me.ChkDelete_CheckedChanged
            AddHandler Me.ChkParameter.CheckedChanged, AddressOf Me.ChkParameter_CheckedChanged

        Catch ex As Exception
            log.ErrorFormat("Error in Method: setCheckedStatus , " & ex.ToString, "FrmPrint.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the four checkbox states into a new array in chkBoxList order and assigns it to the
    ''' settings object.
    ''' </summary>
    Private Sub writeCheckStatesToIni()

        Try
            If Not Me.m_IniData Is Nothing Then

                Dim chkArray() As Boolean
                ' The array starts as Nothing, so this simply allocates one slot per checkbox.
                ReDim Preserve chkArray(Me.chkBoxList.Length - 1)

                For i As Integer = 0 To Me.chkBoxList.Length - 1
                    chkArray(i) = Me.chkBoxList(i).Checked
                Next

                m_IniData.APCchkStates = chkArray
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: writeCheckStates , " & ex.ToString, "FrmPrint.vb")
        End Try
    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Moves focus to ChkTime after a splitter drag so the splitter does not keep keyboard
        ' focus.
        Me.ChkTime.Focus()
    End Sub

    ''' <summary>
    ''' Scrolls one 44-pixel row per wheel event regardless of the wheel delta's size.
    ''' </summary>
    Private Sub PnlAPCListLeft_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlAPCListLeft.MouseWheel

        Me.PnlAPCListLeft.VerticalScroll.SmallChange = 44

        If (Me.PnlAPCListLeft.VerticalScroll.Visible) Then
            If e.Delta < 0 Then
                Me.PnlAPCListLeft.VerticalScroll.Value += Me.PnlAPCListLeft.VerticalScroll.SmallChange
            Else
                ' Clamps upward scrolling at the top; for example, a value of 30 minus 44 would be
                ' negative, so the value becomes 0.
                If Me.PnlAPCListLeft.VerticalScroll.Value - Me.PnlAPCListLeft.VerticalScroll.SmallChange < 0 Then
                    Me.PnlAPCListLeft.VerticalScroll.Value = 0
                Else
                    Me.PnlAPCListLeft.VerticalScroll.Value -= Me.PnlAPCListLeft.VerticalScroll.SmallChange
                End If
            End If
        End If

    End Sub

    Private Sub PnlAPCListLeft_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlAPCListLeft.MouseEnter
        Me.PnlAPCListLeft.Focus()
    End Sub

    Private Sub OnAPCEventHolderMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.PnlAPCListLeft.Focus()
    End Sub

    ''' <summary>
    ''' Each checkbox handler runs the same sequence: filter first, so that setLastEventAsSelected
    ''' picks from the rows that remain visible, then save the states and push them to the model.
    ''' </summary>
    Private Sub ChkTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkTime.CheckedChanged
        Me.ChkTime.Refresh()
        Me.filterAPCeventList()
        Me.writeCheckStatesToIni()
        setCheckedStatusInDataModel()
        Me.setLastEventAsSelected()
    End Sub

    Private Sub ChkAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAlert.CheckedChanged
        Me.ChkTime.Refresh()
        Me.filterAPCeventList()
        Me.writeCheckStatesToIni()
        setCheckedStatusInDataModel()
        Me.setLastEventAsSelected()
    End Sub

    Private Sub ChkDelete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkDelete.CheckedChanged
        Me.ChkTime.Refresh()
        Me.filterAPCeventList()
        Me.writeCheckStatesToIni()
        setCheckedStatusInDataModel()
        Me.setLastEventAsSelected()
    End Sub

    Private Sub ChkParameter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkParameter.CheckedChanged
        Me.ChkTime.Refresh()
        Me.filterAPCeventList()
        Me.writeCheckStatesToIni()
        setCheckedStatusInDataModel()
        Me.setLastEventAsSelected()
    End Sub

    ''' <summary>
    ''' Replaces the model's filter map with a new one from the four checkboxes; if there is no
    ''' current device, the assignment throws and is logged.
    ''' </summary>
    Private Sub setCheckedStatusInDataModel()
        Dim filterMap As Hashtable = New Hashtable()
        Try
            filterMap.Add(APC_Entry.APC_EventKind.AlertEntry, ChkAlert.Checked)
            filterMap.Add(APC_Entry.APC_EventKind.DeletedEntry, ChkDelete.Checked)
            filterMap.Add(APC_Entry.APC_EventKind.ParameterEntry, ChkParameter.Checked)
            filterMap.Add(APC_Entry.APC_EventKind.TimeChangeEntry, ChkTime.Checked)


            DeviceModel.getInstance.CurrentDevice.DeviceLogs.APC_CheckedStates = filterMap
        Catch ex As Exception
            log.ErrorFormat("error in method setCheckedStatusInDataModel " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

End Class
