' Part of the main form: it resets the "changed" flags on freshly loaded device and patient
' parameters, subscribes the form to device-model, file-data and device events, drives the
' status-strip progress bar from any thread, and builds the left menu.
' getDeviceSpecificViewConstellation starts from seven views and removes some based on device ID,
' software version, data source and EEPROM save type. designLeftPanelMainMenu turns that list into
' buttons in consecutive slots and then resizes them. Most methods catch exceptions and log them
' instead of rethrowing, so callers carry on after a failure.
Imports System.Globalization
Imports System.Threading
Imports FormatLibrary
Imports System.Windows.Forms
Imports Devices = Device.Constants
Imports ObdeRa.common
Imports log4net



Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


#Region "Decleration"

#End Region

#Region "Methods"


#Region "Initialisation"

    ''' <summary>
    ''' Set Changed flag in Para to no, since Devicedata is completely new
    ''' </summary>
    Private Sub setParasToUnchanged()
        Try
            Dim mypara As Device.Parameter()

            ' Reads the array, clears the flags, then assigns it back through the property instead
            ' of relying on in-place changes. An empty array gives UBound -1, so the loop does
            ' nothing; a Nothing array makes UBound throw, and the catch then skips the patient
            ' parameters as well.
            mypara = CType(prDeviceHandle.DevicePara, Device.Parameter())
            For i As Integer = 0 To UBound(mypara)
                ' Only the value 1 is reset; any other non-zero Changed value is left as it is.
                If mypara(i).Changed = 1 Then
                    mypara(i).Changed = 0
                End If
            Next
            prDeviceHandle.DevicePara = CType(mypara, Device.Parameter())

            mypara = CType(prDeviceHandle.PatientPara, Device.Parameter())
            For i As Integer = 0 To UBound(mypara)
                If mypara(i).Changed = 1 Then
                    mypara(i).Changed = 0
                End If
            Next
            prDeviceHandle.PatientPara = CType(mypara, Device.Parameter())
        Catch e As Exception
            ' The error is only logged, so the caller cannot tell that some flags may still be
            ' set.
            log.ErrorFormat("Error in Method: setParasToUnchanged, " + e.ToString, "FrmMain.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Add the Evnethandler to the <see cref="DeviceModel">DeviceModel</see>
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub addEventHandler()
        ' AddHandler does not check for an existing subscription, so calling this method twice
        ' makes each handler run twice per event.
        AddHandler devicelog.DeviceModel.getInstance().OnLogsComplianceTherapyInterpreted, AddressOf Me.OnThreadComplianceTherapyInterpreted
        AddHandler m_deviceFileData.startSDwatchTimer, AddressOf onStartSDwatchTimer
        AddHandler m_deviceFileData.SDformattingStarts, AddressOf onSDFormattingStarts
        AddHandler m_deviceFileData.DataUploadAbort, AddressOf onSDdataUploadAbort
    End Sub

    ''' <summary>
    ''' Contain all events of current Device
    ''' </summary>
    ''' <param name="ClassObject">A <see cref="Device">Device</see> object</param>
    ''' <remarks></remarks>
    Private Sub addCurrentDeviceEvents(ByVal ClassObject As Object)
        Try
            ' A Nothing argument skips the device subscription but still reaches the popup hookup
            ' below.
            If (Not ClassObject Is Nothing) Then
                ' An object that is not a Device makes CType throw, and the shared Try then also
                ' skips the popup subscription.
                Dim CurrentDevice As Device = CType(ClassObject, Device)
                AddHandler CurrentDevice.ChangeView, AddressOf ChangeFrameSelectionByEnum
            End If
            'Trendfile not updated under some condition
            'therapy has been open, parameters have been changed online and uploaded to device, then therapy have been closed,there is no paracheck icon displayed in GUI,but alarmlist still contain date and time that informs us of paramter check and because of this we see parameter check icon that is actually not correct
            If (Not prFrmParameterPopup Is Nothing) Then
                AddHandler prFrmParameterPopup.VisibleChanged, AddressOf OnParameterPopupVisibleChanged
            End If
        Catch e As Exception
            log.ErrorFormat("Error in Method: addCurrentDeviceEvents, " + e.ToString, "FrmMain.vb")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' using to increase progressbar from another thread
    ''' </summary>
    ''' <remarks>Threadsave call</remarks>
    Private Sub raiseStatusProgessbar()
        Try
            ' Called off the UI thread, the method re-enters itself through the synchronous
            ' Invoke, so the calling thread waits until the step is done.
            If Me.StatusStrip1.InvokeRequired Then
                Dim steps As New SetStripProgressBarCallback(AddressOf raiseStatusProgessbar)
                Me.Invoke(steps)
            Else
                ' PerformStep adds Step to Value and stops at Maximum. With max 10 and step 3 the
                ' values are 3, 6, 9, 10, so the fourth call hides the bar.
                Me.ToolStripProgressBar1.PerformStep()
                If Me.ToolStripProgressBar1.Value = Me.ToolStripProgressBar1.Maximum Then
                    ' Already on the UI thread here, so the close runs at once and does not use
                    ' the BeginInvoke path.
                    CloseStatusStripProgressbar()
                End If
            End If
        Catch e As Exception
            log.ErrorFormat("Error in Method: raiseStatusProgessbar, " + e.ToString, "FrmMain.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Initialise and show the progressbar with maximum and steps
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitAndShowToolstripProgressbar(ByVal CommentText As String, ByVal max As Integer, ByVal steps As Integer)
        ' This method does no InvokeRequired check and must run on the UI thread. Value is reset
        ' before Maximum changes so a leftover value is not compared against the new limit. A
        ' steps value equal to max completes the bar with one raiseStatusProgessbar call.
        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = max
        Me.ToolStripProgressBar1.Step = steps
        Me.ToolStripProgressBar1.Visible = True
        Me.ToolStripStatusLabel1.Text = CommentText
        Me.ToolStripStatusLabel1.Visible = True
    End Sub

    ''' <summary>
    ''' Closing the progressbar
    ''' </summary>
    ''' <remarks>Threadsave call</remarks>
    Private Sub CloseStatusStripProgressbar()
        ' Unlike raiseStatusProgessbar, a call from a worker thread is queued with BeginInvoke and
        ' returns at once, so the bar may still be visible when the caller continues.
        If Not Me.StatusStrip1.InvokeRequired Then
            Me.ToolStripProgressBar1.Visible = False
            Me.ToolStripStatusLabel1.Visible = False
        Else
            Dim d As New StatusStripClosingDelegate(AddressOf CloseStatusStripProgressbar)
            Me.BeginInvoke(d)
        End If
    End Sub

#Region "LeftMenuDesign"
    ''' <summary>
    ''' Based on the active device, a minimum device constellation is returned
    ''' </summary>
    ''' <returns>Returns <see cref="List(Of MainViews)">List(Of MainViews)</see></returns>
    ''' <remarks></remarks>
    Private Function getDeviceSpecificViewConstellation(ByVal curDevice As devicedef.BreathDevice) As List(Of MainViews)
        ' Views are listed in the order the left menu shows them. A Nothing device gives an empty
        ' list. If an exception is caught, the function ends without a Return and the caller
        ' receives Nothing.
        Dim ListOfViews As New List(Of MainViews)
        Try
            If curDevice Is Nothing Then
                Return ListOfViews
            End If

            ' Every device starts with these seven views. List.Remove deletes the first match and
            ' does nothing if the view is already gone, so later overlapping removals are
            ' harmless.
            ListOfViews.Add(MainViews.Patient)
            ListOfViews.Add(MainViews.ParameterSettings)
            ListOfViews.Add(MainViews.TherapyCalendar)
            ListOfViews.Add(MainViews.TherapyInformations)
            ListOfViews.Add(MainViews.AlertParameterChanges)
            ListOfViews.Add(MainViews.TherapyStatistics)
            ListOfViews.Add(MainViews.TimesAndCounters)

            ' Device IDs not named in any Case keep all seven views.
            Select Case curDevice.ID
                Case devicedef.AcceptedDevices.AUTOTREND.ID, devicedef.AcceptedDevices.TREND_EVENT.ID
                    ListOfViews.Remove(MainViews.AlertParameterChanges)
                Case devicedef.AcceptedDevices.FLEXTREND.ID, _
                     devicedef.AcceptedDevices.POINT.ID, _
                     devicedef.AcceptedDevices.POINTS20.ID, _
                     devicedef.AcceptedDevices.VIVA2.ID, _
                     devicedef.AcceptedDevices.PRISMA2.ID, _
                     devicedef.AcceptedDevices.MELODY2.ID
                    ' Delete Entry combo box in Alarms  and Patieneinstellungen
                    ListOfViews.Remove(MainViews.AlertParameterChanges)
                    ListOfViews.Remove(MainViews.TherapyStatistics)
                Case devicedef.AcceptedDevices.VECTORETIAUTO.ID, _
                     devicedef.AcceptedDevices.VECTORETAUTO.ID, _
                     devicedef.AcceptedDevices.CARATETIAUTO.ID, _
                     devicedef.AcceptedDevices.TREND2AUTO.ID, _
                     devicedef.AcceptedDevices.VIVA4AUTO.ID, _
                     devicedef.AcceptedDevices.ICARATETIAUTO.ID, _
                     devicedef.AcceptedDevices.VECTORETIFLEX.ID, _
                     devicedef.AcceptedDevices.VECTORETFLEX.ID, _
                     devicedef.AcceptedDevices.CARATETIFLEX.ID, _
                     devicedef.AcceptedDevices.TREND2FLEX.ID, _
                     devicedef.AcceptedDevices.VIVA4FLEX.ID, _
                     devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                     devicedef.AcceptedDevices.PRUEFENPOINT2.ID, _
                     devicedef.AcceptedDevices.POINT2CPAP.ID, _
                     devicedef.AcceptedDevices.CARAAUTOCPAP.ID, _
                     devicedef.AcceptedDevices.CARACPAP.ID, _
                     devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                     devicedef.AcceptedDevices.ATMOVITALCPAP.ID, _
                     devicedef.AcceptedDevices.ATMOIVORYAUTO.ID, _
                     devicedef.AcceptedDevices.ATMOIVORYFLEX.ID
                    ' The branches are tested in order and the first match wins. Because And
                    ' evaluates both sides, DataSource must be set even when the version is below
                    ' 2.14. For example, version 2.14 from SD keeps all seven views, and version
                    ' 2.14 from PDB drops only AlertParameterChanges. A COS device at 2.2 with
                    ' neither source drops two views, leaving five.
                    If (curDevice.SoftwareVersion >= Convert.ToSingle(2.14) And curDevice.DataSource.ID = devicedef.DeviceGroup.SD_Device.ID) Then
                        'nothing to do do let statisitics and alarm and parameter changes
                        'do nothing
                    ElseIf (curDevice.SoftwareVersion >= Convert.ToSingle(2.14) And curDevice.DataSource.ID = devicedef.DeviceGroup.PDB.ID) Then
                        ' nothing to do the device data reset after uploading to device so 
                        'we dont see any list in alrm change
                        ListOfViews.Remove(MainViews.AlertParameterChanges)
                    ElseIf (curDevice.SoftwareVersion >= Convert.ToSingle(2.14) And (curDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS Or curDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS_EDS)) Then
                        ' for the softwares with COS or COS_EDS type EEPROM is no parameter change list
                        ListOfViews.Remove(MainViews.AlertParameterChanges)
                        ListOfViews.Remove(MainViews.TherapyStatistics)

                    Else
                        ' Versions below 2.14, and 2.14 or later with another source and save
                        ' type, lose only AlertParameterChanges, leaving six views.
                        ListOfViews.Remove(MainViews.AlertParameterChanges)
                    End If

                Case devicedef.AcceptedDevices.VECTORETIS20.ID, _
                     devicedef.AcceptedDevices.VECTORETIST20.ID, _
                     devicedef.AcceptedDevices.VECTORETIST30.ID, _
                     devicedef.AcceptedDevices.VECTORETS20.ID, _
                     devicedef.AcceptedDevices.VECTORETST20.ID, _
                     devicedef.AcceptedDevices.VECTORETST30.ID, _
                     devicedef.AcceptedDevices.CARATETIS20.ID, _
                     devicedef.AcceptedDevices.CARATETIST20.ID, _
                     devicedef.AcceptedDevices.CARATETIST30.ID, _
                     devicedef.AcceptedDevices.TREND2S20.ID, _
                     devicedef.AcceptedDevices.TREND2ST20.ID, _
                     devicedef.AcceptedDevices.TREND2ST30.ID, _
                     devicedef.AcceptedDevices.PRISMA4S20.ID, _
                     devicedef.AcceptedDevices.MELODY4ST20.ID, _
                     devicedef.AcceptedDevices.MELODY4ST30.ID, _
                     devicedef.AcceptedDevices.ICARATETIS20.ID, _
                     devicedef.AcceptedDevices.ICARATETIST20.ID, _
                     devicedef.AcceptedDevices.ICARATETIST30.ID, _
                     devicedef.AcceptedDevices.ATMOIVORYS20.ID, _
                     devicedef.AcceptedDevices.ATMOIVORYST20.ID, _
                     devicedef.AcceptedDevices.ATMOIVORYST30.ID, _
                     devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                     devicedef.AcceptedDevices.ATMOVITALS20.ID, _
                     devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                     devicedef.AcceptedDevices.POINT2ST20.ID, _
                     devicedef.AcceptedDevices.POINT2S20.ID, _
                     devicedef.AcceptedDevices.POINT2ST25.ID
                    ' Statistics are removed for this whole group. The alerts view stays only for
                    ' version 2.14 or later read from SD, which leaves six views; otherwise five
                    ' remain.
                    ListOfViews.Remove(MainViews.TherapyStatistics)

                    If (curDevice.SoftwareVersion >= Convert.ToSingle(2.14) And curDevice.DataSource.ID = devicedef.DeviceGroup.SD_Device.ID) Then
                        'nothing to do do let statisitics and alarm and parameter changes
                        'do nothing
                    Else
                        ListOfViews.Remove(MainViews.AlertParameterChanges)
                    End If


                Case devicedef.AcceptedDevices.MELODY.ID, _
                     devicedef.AcceptedDevices.BILEVELST20.ID, _
                     devicedef.AcceptedDevices.BILEVELST25.ID, _
                     devicedef.AcceptedDevices.BILEVELST33.ID, _
                     devicedef.AcceptedDevices.MONOLEVEL.ID, _
                     devicedef.AcceptedDevices.BILEVEL.ID, _
                     devicedef.AcceptedDevices.PRISMA.ID, _
                     devicedef.AcceptedDevices.VIVA.ID
                    ListOfViews.Remove(MainViews.AlertParameterChanges)
                    ListOfViews.Remove(MainViews.TherapyStatistics)
                ' These two devices also lose the calendar, leaving Patient, ParameterSettings,
                ' TherapyInformations and TimesAndCounters.
                Case devicedef.AcceptedDevices.TRENDLIFE.ID, _
                     devicedef.AcceptedDevices.CALYPSO.ID
                    ListOfViews.Remove(MainViews.TherapyCalendar)
                    ListOfViews.Remove(MainViews.AlertParameterChanges)
                    ListOfViews.Remove(MainViews.TherapyStatistics)
            End Select

            ' An SD_INIT source overrides the per-device result for any device. At most Patient,
            ' ParameterSettings and TimesAndCounters remain. The check uses DeviceGroupId.SD_INIT
            ' rather than the DeviceGroup constants used above.
            If (curDevice.DataSource.ID = devicedef.DeviceGroupId.SD_INIT) Then
                ListOfViews.Remove(MainViews.TherapyCalendar)
                ListOfViews.Remove(MainViews.TherapyInformations)
                ListOfViews.Remove(MainViews.AlertParameterChanges)
                ListOfViews.Remove(MainViews.TherapyStatistics)
            End If

            Return ListOfViews
        Catch ex As Exception
            log.ErrorFormat("Error while geting device specific view constellation" + ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Is a left menu bar - it contains a menu button item for all views.
    ''' It dynamically based on the view constellation, resizes left menu buttons and assigns the
    ''' position on the panel
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub designLeftPanelMainMenu()
        Try
            ' The colour is set and the old buttons are cleared before the device check, so
            ' calling again rebuilds the menu without duplicates. With no device, an empty
            ' coloured panel is left.
            PnlRedMenuLeft.BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_COMPANY)
            PnlRedMenuLeft.Controls.Clear()

            If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                ' Exit Sub inside the Try still runs the Finally block, so the form is refreshed
                ' here too.
                Exit Sub
            End If

            ' nr is an Object holding an Integer, so nr + 1 is late-bound and CInt turns it back
            ' into the slot index. Slots are numbered 0 upward with no gaps for skipped views.
            Dim nr As Object = 0

            ' Button positions follow the order of the If blocks below, not the order of the
            ' returned list. For example, if Patient and TherapyCalendar are missing,
            ' ParameterSettings takes slot 0 and TherapyInformations takes slot 1.
            Dim viewConstellation As List(Of MainViews) = getDeviceSpecificViewConstellation(ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice)
            If viewConstellation.Contains(MainViews.Patient) Then
                ' The resource lookup takes a key number and English fallback text, so a missing
                ' translation still produces a caption. The leading 7 is passed unchanged to every
                ' button.
                Dim title As String = ResourceTools.getResourceString(MnuLng, 17, "Patient Data")
                createToolbarButton(7, CInt(nr), PicPatientView, title, MainViews.Patient)
                nr = nr + 1
            End If


            If viewConstellation.Contains(MainViews.ParameterSettings) Then
                Dim title As String = ResourceTools.getResourceString(MnuLng, 18, "Device Settings")
                createToolbarButton(7, CInt(nr), PicSettingsView, title, MainViews.ParameterSettings)
                nr = nr + 1
            End If

            If viewConstellation.Contains(MainViews.TherapyCalendar) Then
                Dim title As String = ResourceTools.getResourceString(MnuLng, 15, "Therapy Calendar")
                createToolbarButton(7, CInt(nr), PicCalendarView, title, MainViews.TherapyCalendar)
                nr = nr + 1
            End If

            If viewConstellation.Contains(MainViews.TherapyInformations) Then
                Dim title As String = ResourceTools.getResourceString(MnuLng, 19, "Data and Events")
                createToolbarButton(7, CInt(nr), PicDataAndEventsView, title, MainViews.TherapyInformations)
                nr = nr + 1
            End If

            If viewConstellation.Contains(MainViews.AlertParameterChanges) Then
                ' The fallback text is spelled as shown; it is used only when resource 40 is
                ' missing.
                Dim title As String = ResourceTools.getResourceString(MnuLng, 40, "Alterts and Parameterchanges")
                createToolbarButton(7, CInt(nr), PicEventsAlarmsView, title, MainViews.AlertParameterChanges)
                nr = nr + 1
            End If

            If viewConstellation.Contains(MainViews.TherapyStatistics) Then
                Dim title As String = ResourceTools.getResourceString(MnuLng, 20, "Statistics")
                createToolbarButton(7, CInt(nr), PicStatisticView, title, MainViews.TherapyStatistics)
                nr = nr + 1
            End If

            If viewConstellation.Contains(MainViews.TimesAndCounters) Then
                Dim title As String = ResourceTools.getResourceString(MnuLng, 21, "Times and Counters")
                createToolbarButton(7, CInt(nr), PicTimesAndCountersView, title, MainViews.TimesAndCounters)
                nr = nr + 1
            End If

            ' Runs once, after the final set of buttons exists.
            ResizeLeftMenuButtons()
        Catch e As Exception
            log.ErrorFormat("Error in Method: designLeftPanelMainMenu, " + e.ToString, "FrmMain.vb")
        Finally
            ' Finally repaints the form on a normal finish, on the early exit and after a logged
            ' error.
            Me.Refresh()
        End Try
    End Sub
#End Region


#End Region

End Class
