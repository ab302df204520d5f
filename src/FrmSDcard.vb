' Shows a dialog that lists either removable drives or patient records from a device file in a
' checkbox ListView, and reports the user's choice to its owner through events. The owner calls
' one of the setViewContent methods to fill the list, uses changeButton to choose which buttons
' appear, and handles OKSelected, StartSelected or CanceledByUser. The ListView handlers allow
' only one checked row at a time, and each row's Tag keeps that row's index in the source list.
' The DeviceFileData instance pushes info-box text and a completion signal into the form, which
' closes it without raising CanceledByUser.
Imports log4net

Imports ObdeRa.common
Imports System.Windows.Forms
Imports System.ComponentModel
Public Class FrmSDcard

#Region "Deklarationen"

    ''' <summary>
    ''' log4net Logger for FrmSDcard
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Passed in by the constructor; its InfoTextUpdated and SDProzessDone events drive the info
    ''' box and the automatic close.
    ''' </summary>
    Private my_DataClassInstance As DeviceFileData

    ''' <summary>
    ''' Starts as True, so any close that does not go through the close button or OnSDProzessDone
    ''' counts as a cancel in FrmSDcard_Closed, including the window's own close box.
    ''' </summary>
    Private m_userCanceled As Boolean = True

    'DeviceList
    Private Structure DeviceListItemTag

        ''' <summary>
        ''' Selected marks the row that the check handlers treat as the single chosen one; Number is
        ''' the row's index in the list the caller passed in.
        ''' </summary>
        Public Sub New(ByVal Selected As Boolean, ByVal Number As Integer)
            m_isSelected = Selected
            m_ItemNumber = Number
        End Sub

        Public Property Selected() As Boolean
            Get
                Return m_isSelected
            End Get
            Set(ByVal value As Boolean)
                m_isSelected = value
            End Set
        End Property

        Public Property ItemNumber() As Integer
            Get
                Return m_ItemNumber
            End Get
            Set(ByVal value As Integer)
                m_ItemNumber = value
            End Set
        End Property

        Private m_isSelected As Boolean
        Private m_ItemNumber As Integer

    End Structure

#End Region

#Region "Events"

    Public Event OKSelected(ByVal rowSelect As Integer)
    Public Event StartSelected(ByVal driveSelect As Integer)
    Public Event CanceledByUser()

#End Region

#Region "properties"

    ''' <summary>
    ''' flag if cancel Button selected by User
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property userCanceled() As Boolean
        Get
            Return m_userCanceled
        End Get
        Set(ByVal value As Boolean)
            m_userCanceled = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal DataClassInstanz As DeviceFileData)
        InitializeComponent()
        Try
            Me.Icon = gui.ViewUtils.GetEmbeddedIcon() 'Icon to Form
            ' Outside service mode PanelAdditional is removed from the form, not just hidden.
            If Not Deklarationen.ServiceMode = ServiceType.IsService Then Me.Controls.Remove(PanelAdditional)

            my_DataClassInstance = DataClassInstanz

            ' Exceptions during setup are only logged, so the form can still appear even if these
            ' event subscriptions never happen.
            registerListener()

        Catch e As Exception
            log.ErrorFormat("error in Construction, " + e.ToString, "FrmSDcard.vb")
        End Try
    End Sub

#Region "public methods"

    ''' <summary>
    ''' passing the headline text to the Class
    ''' </summary>
    ''' <param name="comment">the text for headline</param>
    ''' <remarks></remarks>
    Public Sub setHeadLabel(ByVal comment As String)
        LblHead.Text = comment
    End Sub

    ''' <summary>
    ''' passing the caption text to the Class
    ''' </summary>
    ''' <param name="comment">the text for caption</param>
    ''' <remarks></remarks>
    Public Sub setCaption(ByVal comment As String)
        Me.Text = comment
    End Sub

    ''' <summary>
    ''' passing the Driveslist to the ListView
    ''' </summary>
    ''' <param name="DriveList">List of Drives to be inserted into ListView</param>
    ''' <remarks></remarks>
    Public Sub setViewContentForDrives(ByRef DriveList As Queue)

        Dim DriveListItem As ListViewItem
        Dim strDriveListItem As String
        Dim myDeviceListItemTag As DeviceListItemTag
        Dim i As Integer

        Try
            ' Handlers are detached while rows are added and the first row is checked, so those
            ' changes do not run the single-check logic; the Finally block attaches them again
            ' even if filling fails.
            removeEvents()
            setHeadLabel(ResourceTools.getResourceString(PRFrmMain.IniLng, 80, "Following changeable drives found:"))
            ListView.Columns.Add(ResourceTools.getResourceString(PRFrmMain.IniLng, 81, "drive")) 'Headercolumn for Drive

            ' The upper bound is fixed at the queue's starting count, and Dequeue empties the
            ' caller's queue; with 3 drives the loop runs i = 0, 1, 2 and leaves the queue empty.
            For i = 0 To DriveList.Count - 1
                strDriveListItem = DriveList.Dequeue
                DriveListItem = New ListViewItem(strDriveListItem)

                ' ItemNumber records the drive's position in the queue, which is the value later
                ' raised with StartSelected or OKSelected.
                myDeviceListItemTag = New DeviceListItemTag(False, i)
                DriveListItem.Tag = myDeviceListItemTag

                DriveListItem.Checked = False

                ListView.Items.Add(DriveListItem)
            Next
            enableFirstItem(ListView)
            adjustColumnWidth(ListView)

        Catch ex As Exception
            log.Error("error in Method setViewContentForDrives", ex)
        Finally
            addEvents()
        End Try

    End Sub

    ''' <summary>
    ''' passing the Patientslist to the ListView
    ''' </summary>
    ''' <param name="PatientList">List of patients to be inserted into ListView</param>
    ''' <remarks></remarks>
    Public Sub setViewContentForPatients(ByRef PatientList As ArrayList)

        Dim PatientListItem As ListViewItem
        Dim strPatientListItem As String
        Dim myDeviceListItemTag As DeviceListItemTag
        Dim i As Integer
        Dim myPatient As DeviceFileData.PatientDataSet
        Try
            ' Same detach, fill and re-attach sequence as for drives.
            removeEvents()
            ListView.Columns.Add(ResourceTools.getResourceString(PRFrmMain.DeviceLng, 8, "Device"))
            ListView.Columns.Add(ResourceTools.getResourceString(PRFrmMain.PatLng, 26, "Serial Number"))
            ListView.Columns.Add(ResourceTools.getResourceString(PRFrmMain.PatLng, 0, "Patient-ID"))
            ListView.Columns.Add(ResourceTools.getResourceString(PRFrmMain.PatLng, 2, "First Name"))
            ListView.Columns.Add(ResourceTools.getResourceString(PRFrmMain.PatLng, 1, "Last Name"))

            For i = 0 To PatientList.Count - 1


                myPatient = PatientList.Item(i)
                ' Patients whose device name is not accepted get no row, so row positions can
                ' differ from list positions; the tag keeps the PatientList index, so the events
                ' report the original entry, for example 2 when entry 1 was skipped.
                If Not ObdeRa.devicedef.AcceptedDevices.getAcceptedDevice(myPatient.DeviceName) Is Nothing Then

                    PatientListItem = New ListViewItem(ObdeRa.devicedef.AcceptedDevices.getAcceptedDevice(myPatient.DeviceName).DeviceName)

                    myDeviceListItemTag = New DeviceListItemTag(False, i)

                    PatientListItem.Checked = False

                    strPatientListItem = myPatient.SerialNumber
                    ' A record with the serial number "ZZA9900001" is shown with an empty serial
                    ' column.
                    If strPatientListItem = "ZZA9900001" Then strPatientListItem = String.Empty
                    PRFrmMain.Text = ProgName
                    PatientListItem.SubItems.Add(strPatientListItem)
                    PatientListItem.SubItems.Add(myPatient.PatientID)
                    PatientListItem.SubItems.Add(myPatient.FirstName)
                    PatientListItem.SubItems.Add(myPatient.LastName)
                    PatientListItem.Tag = myDeviceListItemTag

                    ListView.Items.Add(PatientListItem)
                End If
            Next
            enableFirstItem(ListView)
            adjustColumnWidth(ListView)
        Catch ex As Exception
            log.Error("error in Method setViewContentForPatients", ex)

        Finally

            addEvents()
        End Try

    End Sub

    ''' <summary>
    ''' enables the first item in ListView
    ''' </summary>
    ''' <param name="ListView"></param>
    ''' <remarks></remarks>
    Private Sub enableFirstItem(ByVal ListView As System.Windows.Forms.ListView)

        ' Runs while the check handlers are detached, so checking row 0 here triggers none of the
        ' single-check logic.
        Dim myDeviceListItemTag As DeviceListItemTag 'Item Selected?
        Dim myCurListItem As DeviceListItemTag 'aktuelles Item
        If ListView.Items.Count > 0 Then

            ListView.Items.Item(0).Checked = True
            ListView.Items.Item(0).Selected = True

            ' Unboxes a copy of the tag, marks it selected and stores it back; without the
            ' write-back the row's tag would stay unselected.
            myCurListItem = CType(ListView.Items.Item(0).Tag, DeviceListItemTag)
            myCurListItem.Selected = True
            ListView.Items.Item(0).Tag = myCurListItem
        End If
    End Sub

    ''' <summary>
    ''' adjusts the headersize to submitted content
    ''' </summary>
    ''' <param name="curDeviceListe">ListView which should be adjusted/formatted</param>
    ''' <remarks></remarks>
    Private Sub adjustColumnWidth(ByVal curDeviceListe As ListView)

        ' Measures text by putting it into a hidden, auto-sized label in the bold font and reading
        ' back the label's width.
        Dim measureLabel As New Label
        Dim measureWidth As Integer()
        Dim myItem, mySubItem As Integer
        Dim complWidth As Integer

        Try
            measureLabel.AutoSize = True            'precondition to measure a tiny test label
            measureLabel.Visible = False            'don't show the measurement 
            measureLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11, FontStyle.Bold)
            Me.Controls.Add(measureLabel)
            ' One slot per column; each slot keeps the widest text seen in that column.
            ReDim measureWidth(curDeviceListe.Columns.Count - 1) 'define arrays for measure Widhts

            'get measured List of WidthWerte from subItems
            For myItem = 0 To curDeviceListe.Items.Count - 1
                For mySubItem = 0 To curDeviceListe.Items.Item(myItem).SubItems.Count - 1
                    measureLabel.Text = curDeviceListe.Items.Item(myItem).SubItems.Item(mySubItem).Text

                    ' Column 0 gets 13 pixels more than its text width; for example, cell widths
                    ' of 60 and 80 in that column give 93.
                    Select Case mySubItem
                        Case 0 'First Label
                            If measureWidth(mySubItem) < (measureLabel.Width + 13) Then
                                measureWidth(mySubItem) = measureLabel.Width + 13
                            End If
                        Case Else 'all other labels
                            If measureWidth(mySubItem) < measureLabel.Width Then
                                measureWidth(mySubItem) = measureLabel.Width
                            End If
                    End Select

                Next
            Next

            'get measured List of WidthWerte from header
            For myItem = 0 To curDeviceListe.Columns.Count - 1
                measureLabel.Text = curDeviceListe.Columns.Item(myItem).Text
                If measureWidth(myItem) < measureLabel.Width Then
                    measureWidth(myItem) = measureLabel.Width
                End If
                curDeviceListe.Columns.Item(myItem).Width = measureWidth(myItem)
                complWidth += curDeviceListe.Columns.Item(myItem).Width
            Next

            PanelContent.Size = New Size(complWidth + 8, PanelContent.Size.Height)
        Catch ex As Exception
            log.Error("error in Method adjustColumnWidth", ex)
        End Try
    End Sub

    ''' <summary>
    ''' change the state of the Button
    ''' </summary>
    ''' <param name="buttonLoad">show loadButton</param>
    ''' <param name="buttonFinish">show finishButton</param>
    ''' <param name="buttonFormat">show formatButton</param>
    ''' <param name="buttonClose">show closeButton</param>
    ''' <param name="buttonCancel">show cancelButton</param>
    ''' <remarks>changes the state of the available Buttons</remarks>
    Public Sub changeButton(ByVal buttonLoad As Boolean, ByVal buttonFinish As Boolean, ByVal buttonFormat As Boolean, ByVal buttonClose As Boolean, ByVal buttonCancel As Boolean)
        BtnOK.Visible = buttonLoad
        BtnFinish.Visible = buttonFinish
        BtnStart.Visible = buttonFormat
        BtnClosebutton.Visible = buttonClose
        BtnCancel.Visible = buttonCancel
        ''''''''''''''''only if all other buttons are Invisible and ONLY closeButton is Visible, then position closebutton
        If Not BtnOK.Visible And Not BtnFinish.Visible And Not BtnStart.Visible And Not BtnCancel.Visible And BtnClosebutton.Visible Then
            BtnClosebutton.Dock = DockStyle.None
            BtnClosebutton.Left = Convert.ToInt32(((PnlButton.Width / 2) - (BtnClosebutton.Width / 2)))
        ElseIf Not BtnOK.Visible And Not BtnFinish.Visible And Not BtnStart.Visible And Not BtnClosebutton.Visible And BtnCancel.Visible Then
            BtnCancel.Dock = DockStyle.None
            BtnCancel.Left = Convert.ToInt32(((PnlButton.Width / 2) - (BtnClosebutton.Width / 2)))
        Else
            BtnClosebutton.Dock = DockStyle.Right
            BtnCancel.Dock = DockStyle.Right
        End If
    End Sub

#End Region

#Region "EventHandler"

    ''' <summary>
    ''' load Button was selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Try
            ' The value sent is the ItemNumber of the checked row, which is the index in the
            ' caller's list, not the row position.
            RaiseEvent OKSelected(getCheckIndex())
        Catch ex As Exception
            log.Error("error in Eventhandler BtnLoad_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' format Button was selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click
        Try
            RaiseEvent StartSelected(getCheckIndex())
        Catch ex As Exception
            log.Error("error in Eventhandler BtnFormat_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' close Button was selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnClosebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClosebutton.Click
        Try
            ' Clearing the flag before Close keeps FrmSDcard_Closed from raising CanceledByUser
            ' after a normal close.
            userCanceled = False
            Me.Close()
        Catch ex As Exception
            log.Error("error in Eventhandler BtnClosebutton_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' checks which line/item was selected
    ''' </summary>
    ''' <returns>index of selected Item/Line</returns>
    ''' <remarks></remarks>
    Private Function getCheckIndex() As Integer

        Dim ItemNumber As Integer
        Dim myItemSelect As DeviceListItemTag
        Dim i As Integer

        Try
            For i = 0 To ListView.Items.Count - 1
                If ListView.Items.Item(i).Checked Then
                    myItemSelect = CType(ListView.Items.Item(i).Tag, DeviceListItemTag)
                    ItemNumber = myItemSelect.ItemNumber
                    Exit For
                End If
            Next

        Catch ex As Exception
            log.Error("error in Method getCheckIndex", ex)
        End Try
        Return ItemNumber
    End Function

    ''' <summary>
    ''' is Called on Close-Event of Form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmSDcard_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' The flag decides whether the owner hears about a cancel; it is False only after the
        ' close button or OnSDProzessDone.
        If userCanceled Then RaiseEvent CanceledByUser()

    End Sub

    ''' <summary>
    ''' cancel Button was selected
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Try
            ' Set again here in case a handler had already cleared it, so this close is always
            ' reported as a cancel.
            userCanceled = True
            Me.Close()
        Catch ex As Exception
            log.Error("error in Eventhandler BtnCancel_Click in File FrmSDcard", ex)
        End Try
    End Sub

    ''' <summary>
    ''' EventHandler for DeviceListe ItemChecked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeviceListe_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView.ItemCheck

        Dim myCurSelectItem As DeviceListItemTag
        Dim i As Integer

        Try
            removeEvents()
            ' Unchecked as the old value means the user is checking a row, so every other row is
            ' cleared first.
            If e.CurrentValue = CheckState.Unchecked Then
                For i = 0 To ListView.Items.Count - 1
                    ListView.Items.Item(i).Checked = False

                    myCurSelectItem = ListView.Items.Item(i).Tag
                    myCurSelectItem.Selected = False
                    ListView.Items.Item(i).Tag = myCurSelectItem

                Next
            Else
                For i = 0 To ListView.Items.Count - 1
                    If ListView.Items.Item(i).Checked Then
                        myCurSelectItem = ListView.Items.Item(i).Tag
                        myCurSelectItem.Selected = True
                        ListView.Items.Item(i).Tag = myCurSelectItem
                    End If
                Next
            End If
        Catch ex As Exception
            log.Error("error in EventHandler DeviceListe_ItemCheck", ex)
        Finally
            addEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Runs after a check state has changed. Any row that is unchecked but still marked Selected is
    ''' checked again, so the user cannot leave the list with no checked row.
    ''' </summary>
    Private Sub DeviceListe_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView.ItemChecked
        Dim mySelectItem As DeviceListItemTag
        Dim i As Integer
        Try
            removeEvents()
            ' Selecting the row that was just checked keeps the highlight on the chosen row;
            ' handlers are detached, so this does not trigger ListView_ItemSelectionChanged again.
            e.Item.Selected = True
            For i = 0 To ListView.Items.Count - 1

                mySelectItem = ListView.Items.Item(i).Tag
                If Not ListView.Items.Item(i).Checked And mySelectItem.Selected Then
                    ListView.Items.Item(i).Checked = True
                End If
            Next
        Catch ex As Exception

        Finally
            addEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Clicking a row checks it, which starts the ItemCheck and ItemChecked logic above, so
    ''' selecting a row and checking it have the same effect.
    ''' </summary>
    Private Sub ListView_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView.ItemSelectionChanged
        e.Item.Checked = True
    End Sub

    ''' <summary>
    ''' adds all Eventhandler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub addEvents()
        AddHandler ListView.ItemCheck, AddressOf DeviceListe_ItemCheck
        AddHandler ListView.ItemChecked, AddressOf DeviceListe_ItemChecked
        AddHandler ListView.ItemSelectionChanged, AddressOf ListView_ItemSelectionChanged
    End Sub

    ''' <summary>
    ''' removes all Eventhandler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub removeEvents()
        RemoveHandler ListView.ItemCheck, AddressOf DeviceListe_ItemCheck
        RemoveHandler ListView.ItemChecked, AddressOf DeviceListe_ItemChecked
        RemoveHandler ListView.ItemSelectionChanged, AddressOf ListView_ItemSelectionChanged
    End Sub

    ''' <summary>
    ''' sets the button captions to actual language
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmSDcard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Captions come from language resources, with the given English text used as the fallback.
        BtnOK.Text = ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
        BtnFinish.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 6, "finish")
        BtnStart.Text = ResourceTools.getResourceString(PRFrmMain.ADULng, 1, "start")
        BtnClosebutton.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 2, "close")
        BtnCancel.Text = ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "cancel")
    End Sub

    ''' <summary>
    ''' Eventhandler to keep Button always in middle of Form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmSDcard_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Keeps the button panel centred horizontally after each resize; only X changes, for
        ' example 500 - 100 = 400 for a 500-pixel form and a 200-pixel panel.
        PnlButton.Location = New Point(CInt(Me.Width / 2 - PnlButton.Width / 2), PnlButton.Location.Y)
    End Sub

    ''' <summary>
    ''' Init and Show Toolstripprogressbar
    ''' </summary>
    ''' <param name="CommentText"></param>
    ''' <param name="max"></param>
    ''' <param name="steps"></param>
    ''' <remarks></remarks>
    Public Sub InitAndShowToolstripProgressbar(ByVal CommentText As String, ByVal max As Integer, ByVal steps As Integer)
        ' Value is reset before the new Maximum is set, so a leftover value from an earlier run
        ' does not carry over.
        ToolStripProgressBar1.Value = 0

        ToolStripProgressBar1.Maximum = max
        ToolStripProgressBar1.Step = steps
        ToolStripProgressBar1.Visible = True

        ToolStripStatusLabel1.Text = CommentText
        ToolStripStatusLabel1.Visible = True
    End Sub

    ''' <summary>
    ''' Refresh StatusbarProgrssbar
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub raiseStatusProgessbar()
        ' Advances by the Step set in InitAndShowToolstripProgressbar; the bar does not go past
        ' Maximum.
        ToolStripProgressBar1.PerformStep()
    End Sub

    ''' <summary>
    ''' Change Max value of progressbar
    ''' </summary>
    ''' <param name="adjustValue"></param>
    ''' <remarks></remarks>
    Public Sub changeToolstripprogeressMaxvalue(ByVal adjustValue As Integer)

        ' Adds to the current maximum; a negative value lowers it, for example 10 + (-3) = 7.
        ToolStripProgressBar1.Maximum += adjustValue

    End Sub

    ''' <summary>
    ''' Close and hide Toolstripprogressbar
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseToolstripProgressbar()
        ToolStripProgressBar1.Visible = False
        ToolStripStatusLabel1.Visible = False
    End Sub

    Private Sub registerListener()
        ' Both handlers run on whichever thread the data class raises these events from.
        AddHandler my_DataClassInstance.InfoTextUpdated, AddressOf Me.UpdateInfoboxContent
        AddHandler my_DataClassInstance.SDProzessDone, AddressOf Me.OnSDProzessDone
    End Sub

    Private Sub UpdateInfoboxContent()
        ' The whole text is copied from the data class each time. Refresh repaints at once, and
        ' ScrollToCaret moves to the caret.
        Me.InfoBox.Text = my_DataClassInstance.InfoBoxText
        Me.Refresh()
        Me.InfoBox.ScrollToCaret()
    End Sub

    Private Sub OnSDProzessDone()
        ' A finished process closes the form without raising CanceledByUser.
        Me.userCanceled = False
        Me.Close()
    End Sub

#End Region

End Class
