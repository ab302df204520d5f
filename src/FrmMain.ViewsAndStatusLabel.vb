' Part of the main MDI form that creates its four full-size child views, switches between them,
' guards the statistics view against large day selections, shows the connection status label and
' clears per-device state. createViews must run before showMainView, which uses the view fields
' without checking them. The statistic case goes through ShowStatistic, which asks
' CancelIfToMuchDaysSelected and may fall back to the therapy calendar. CancelIfToMuchDaysSelected
' and SetStatusLabel read the current device from the DeviceModel singleton. Most methods catch
' exceptions and log them, or report them only when Debugvar is set, rather than passing them on.
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.communication
Imports log4net

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'gecachter Wert, der Information enthält, ob von aktuellem Gerät schon die Therapieinfoseite angezeigt wurde
    'Zweck: Daten des Geräts werden angezeigt, Benutzer wählt da eine neue Therapie, danach wird die Detailseite der Therapie angezeigt
    'fehler bisher: hat man ein während eines Datenrefresh eine neue defekte (Nullbytes) Therapie vom Gerät erhalten, wurden
    'beim danach angezeigten Detailseite alle vorherigen Waveformdaten gelöscht, damit hätte der Benutzer die Werte der guten Therapie
    'verloren

    Private Sub createViews()
        ' Each view is created only while its field is Nothing, so repeated calls keep the
        ' existing instances; all share one Try, so if one constructor throws, the views after it
        ' stay Nothing and only a log entry is left.
        Try
            If m_therapyCalendarView Is Nothing Then
                ' Each TherapyCheck entry is passed as a Boolean that is True for any non-zero
                ' value.
                m_therapyCalendarView = New gui.FrmTherapyCalendar(TherapyCheck(0) <> 0, TherapyCheck(1) <> 0)
                m_therapyCalendarView.MdiParent = Me
                ' Borderless and docked to fill, each child covers the whole MDI client area.
                m_therapyCalendarView.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                m_therapyCalendarView.Dock = DockStyle.Fill

            End If
            If m_therapyInformationsView Is Nothing Then
                m_therapyInformationsView = New gui.FrmTherapyInformations()
                m_therapyInformationsView.MdiParent = Me
                m_therapyInformationsView.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                m_therapyInformationsView.Dock = DockStyle.Fill


            End If
            If m_statisticView Is Nothing Then
                m_statisticView = New gui.FrmTherapyStatistic()
                m_statisticView.MdiParent = Me
                m_statisticView.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                m_statisticView.Dock = DockStyle.Fill


            End If
            If m_APCView Is Nothing Then
                m_APCView = New FrmAPC(m_IniData)
                m_APCView.MdiParent = Me
                m_APCView.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                m_APCView.Dock = DockStyle.Fill
            End If
        Catch ex As Exception
            log.Error("error, tried to create Views in Method: createViews" + ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Expects createViews to have filled the matching field; there is no Try here, so a Nothing
    ''' view throws to the caller and the wait cursor set below is not reset.
    ''' </summary>
    Private Sub showMainView(ByVal selectedView As MainViews)
        Me.Cursor = Cursors.WaitCursor

        Select Case selectedView
            Case MainViews.TherapyCalendar
                m_therapyCalendarView.Location = New Point(0, 0)
                m_therapyCalendarView.Size = Me.ClientSize
                m_therapyCalendarView.showView()
            Case MainViews.TherapyInformation
                ' Records that the information page was shown for the current device, for the
                ' cached flag described in the comment above.
                m_therInfoViewOfCurDeviceAlreadyShown = True
                m_therapyInformationsView.Location = New Point(0, 0)
                m_therapyInformationsView.Size = Me.ClientSize
                m_therapyInformationsView.showView()
            Case MainViews.TherapyStatistic
                m_statisticView.Location = New Point(0, 0)
                m_statisticView.Size = Me.ClientSize
                ' The statistic view is not shown directly but through the day-count check in
                ' ShowStatistic.
                ShowStatistic()
            Case MainViews.APC
                m_APCView.Location = New Point(0, 0)
                m_APCView.Size = Me.ClientSize
                m_APCView.showView()
        End Select
        Me.Cursor = Cursors.Arrow

    End Sub

    Private Sub ShowStatistic()
        Try
            ' When the user cancels, the calendar is selected instead, so they can reduce the
            ' selected days there.
            If CancelIfToMuchDaysSelected() = True Then
                ChangeFrameSelectionByEnum(MainViews.TherapyCalendar)
            Else

                m_statisticView.showView()

            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method ShowStatistic " & ex.ToString(), ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the user clicks Cancel in the warning; a device of another source, 30
    ''' or fewer selected days, clicking OK or any exception all give False.
    ''' </summary>
    Public Function CancelIfToMuchDaysSelected() As Boolean

        Try
            If DeviceLog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                ' Only DATAbox (PDB) and SD_Device sources are counted; Or evaluates both
                ' comparisons.
                If DeviceLog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.PDB Or _
                     DeviceLog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
                    Dim PRTherapy As New ArrayList
                    PRTherapy = DeviceLog.DeviceModel.getInstance().CurrentDevice.DeviceLogs.THStherapyDaysList
                    Dim countSelectedPRDays As Integer = 0


                    For Each therapyDay As DeviceLog.TherapyDay In PRTherapy
                        If therapyDay.Selected = True Then
                            countSelectedPRDays += 1
                        End If
                    Next
                    ' The limit is strict: with 30 selected days there is no prompt, with 31 the
                    ' dialog appears.
                    If countSelectedPRDays > 30 Then
                        Dim msg As String = ResourceTools.getResourceString(PRFrmMain.StatLng, 100, "More than ??A Days where selected. This may take several minutes, depending on the number of selected days. To reduce the number of selected therapies in the Therapy Calendar, click CANCEL.")
                        ' The resource text holds the placeholder "??A", which is swapped for the
                        ' same limit of 30 used in the test above.
                        msg = msg.Replace("??A", 30.ToString)

                        If MessageBox.Show(msg, Deklarationen.ProgName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then
                            Return True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method CheckSelectedDaysAndShowWarning " & ex.ToString(), ex.StackTrace)
        End Try

        Return False
    End Function

    'setzt den Status (Online, Offline, DATAbox-Archive) oben rechts
    Public Sub SetStatusLabel()
        Try
            ' Red "Offline" is set first as the default, so any state and source pairing not
            ' listed below keeps it; for example OnlineStateOn with SD_Device shows "Offline".
            PRFrmMain.LblOnline.Visible = True
            PRFrmMain.LblOnline.Text = "Offline"
            PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_RED)

            If DeviceLog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                ' Undefined state means an archive or unconnected device, and every case there
                ' stays red; only OnlineStateOn gives green.
                Select Case DeviceLog.DeviceModel.getInstance().CurrentDevice.OnlineState
                    Case devicedef.OnlineState.OnlineStateUndef
                        Select Case DeviceLog.DeviceModel.getInstance().CurrentDevice.DataSource.ID
                            Case DeviceGroupId.CPAP ' CPAP
                                PRFrmMain.LblOnline.Text = "Offline"
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                            Case DeviceGroupId.PDB ' DATABox
                                PRFrmMain.LblOnline.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 79, "DATAbox-Archive")
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                            Case DeviceGroupId.SD_Device
                                PRFrmMain.LblOnline.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 88, "SD-Card-Archive")
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        End Select
                    Case devicedef.OnlineState.OnlineStateOn
                        Select Case DeviceLog.DeviceModel.getInstance().CurrentDevice.DataSource.ID
                            Case DeviceGroupId.CPAP ' CPAP
                                PRFrmMain.LblOnline.Text = "Online"
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_GREEN)
                            Case DeviceGroupId.PDB ' DATABox
                                PRFrmMain.LblOnline.Text = "DATAbox SD-Card"
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_GREEN)
                            Case DeviceGroupId.SD  'Smart Card Reader
                                PRFrmMain.LblOnline.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 39, "SD-Card")
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_GREEN)
                            Case DeviceGroupId.SD_INIT  'SD-INIT 
                                PRFrmMain.LblOnline.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 43, "SD-INIT")
                                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_GREEN)
                        End Select
                End Select
            Else
                PRFrmMain.LblOnline.Text = "Offline"
                PRFrmMain.LblOnline.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            End If

            ' Centres the label vertically in PnlTop and horizontally within PnlRedMenuLeft's
            ' width; "/" yields a Double that is rounded on assignment, e.g. a panel of 50 and a
            ' label of 17 give 16.5, which rounds to even 16.
            PRFrmMain.LblOnline.Top = (PRFrmMain.PnlTop.Height - PRFrmMain.LblOnline.Height) / 2
            PRFrmMain.LblOnline.Left = (PRFrmMain.PnlRedMenuLeft.Width - PRFrmMain.LblOnline.Width) / 2

        Catch ex As Exception
            log.ErrorFormat("Error in method SetStatusLabel " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the form-level device and patient fields so a newly connected device starts from
    ''' empty values.
    ''' </summary>
    Public Sub ReSetValues()
        Try
            ' Memory is released only when data was shown before, and TherapyData is cleared with
            ' it.
            If TherapyData Then  'Daten löschen wenn vorher schon einmal Daten angezeigt wurden 
                Memory = Nothing
                TherapyData = False
            End If

            If Not prDeviceHandle Is Nothing Then
                ' Blanks the name, software version and serial number stored on the device handle.
                prDeviceHandle.PrDeviceName = "" : prDeviceHandle.PrSWVersion = 0 : prDeviceHandle.PrSerialNumber = "" 'auf xds austragen
            End If

            DeviceID = Nothing
            PatientData = Nothing
            CheckScrollBar = False
            ' Calls engageCurPort on the DeviceModel's PortCommunication after the device fields
            ' are cleared.
            DeviceLog.DeviceModel.getInstance().PortCommunication.engageCurPort()


            If prFrmTimesCounters IsNot Nothing Then
                ' Stops the counter form's timer.
                prFrmTimesCounters.TimerNow.Enabled = False 'kein Alarm 
            End If
            Return
        Catch ex As Exception
            ' The exception is shown only in debug mode; otherwise it is discarded and the method
            ' ends normally.
            If Debugvar Then ErrorMessage("ReSetValues, " & ex.ToString, "FrmMain.vb")
        End Try

        Return
    End Sub
    ''' <summary>
    ''' Replaces only the first occurrence of StringE in StringGes and always skips exactly three
    ''' characters after the match.
    ''' </summary>
    Public Function Replace(ByVal StringE As String, ByVal StringGes As String, ByVal StringNew As String) As String
        'Diese Funktion soll alle Werte im String StringGes durch StringNew ersetzen
        Dim InStringPos As Long
        Dim ReplaceString, TStr As String

        Try

            ' InStr is 1-based and returns 0 when StringE is absent; in that case ReplaceString is
            ' never assigned and the function returns Nothing.
            InStringPos = InStr(StringGes, StringE)
            If InStringPos <> 0 Then
                TStr = Strings.Left(StringGes, InStringPos - 1)
                TStr = TStr & StringNew
                ' Example: StringE "??A", StringGes "More than ??A Days", StringNew "30": InStr
                ' gives 11, Left takes the 10 characters "More than ", and Mid from position 14
                ' adds " Days", giving "More than 30 Days".
                ReplaceString = TStr & Mid(StringGes, InStringPos + 3)
            End If

            ' Assigning to the function name sets the return value; when an exception is caught,
            ' the function returns Nothing.
            Replace = ReplaceString
        Catch ex As Exception
            If Debugvar Then ErrorMessage("Replace, " & ex.ToString, "FrmMain.vb")
        End Try

    End Function

End Class
