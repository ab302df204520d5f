
''' <summary>
''' SD card jobs (read, initialise / write parameters, format, delete alerts) through
''' the program's own menus and toolbar on a card made and mounted by stubs/sdcard/make-card.sh (a
''' loop-mounted image at a mount point named THERAPY-SD; needs root). The program's dialogs are
''' answered from a timer on the test thread while they are shown.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class SdCardTests

    ''' <summary>The card's folder: no digits (the program reads a file's number from all digits of its path).</summary>
    Private Const CARD_DIR As String = "/tmp/obdera-sdcard-test"
    Private Const DEVDATA As String = CARD_DIR & "/THERAPY-SD/DEVDATA"

    Private m_main As FrmMain
    ''' <summary>Texts of the message boxes answered while a step ran.</summary>
    Private m_messages As New List(Of String)
    ''' <summary>What to answer in a message box (its button text).</summary>
    Private m_answer As String = "OK"
    ''' <summary>Picks the patient in FrmSDcard; Nothing leaves the dialog open for the step to handle.</summary>
    Private m_sdCardAction As Action(Of FrmSDcard)
    Private m_activated As New List(Of Form)

#Region "program and card"

    <OneTimeSetUp>
    Public Sub StartProgram()
        RemoveCard()
        Dim otherCards As List(Of String) = IO.DriveInfo.GetDrives().Select(Function(d) d.Name).Where(Function(n) n.EndsWith("/THERAPY-SD") OrElse n.EndsWith("/DATABOX")).ToList()
        Assert.That(otherCards, Iz.Empty, "another card is mounted; the program reads the first card it finds")
        ' The start dialog (FrmStart) is closed unanswered, as a user who starts without a source;
        ' messages while the program starts (e.g. about its settings file) are confirmed.
        m_sdCardAction = Nothing
        Dim timer As Windows.Forms.Timer = StartAnswering()
        m_main = New FrmMain()
        m_main.Show()
        Wait(60000, Function() m_main.Visible AndAlso Not Application.OpenForms.OfType(Of FrmStart)().Any() AndAlso m_closedStart)
        timer.Stop()
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgram()
        RemoveCard()
        If m_main IsNot Nothing Then
            m_main.m_SDwatchTimer.Stop()
            m_main.Hide()
        End If
    End Sub

    <TearDown>
    Public Sub PullCard()
        m_main.m_SDwatchTimer.Stop()
        RemoveCard()
    End Sub

    Private Shared Function Script() As String
        Dim folder As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While folder IsNot Nothing AndAlso Not IO.File.Exists(IO.Path.Combine(folder.FullName, "stubs/sdcard/make-card.sh"))
            folder = folder.Parent
        End While
        Return IO.Path.Combine(folder.FullName, "stubs/sdcard/make-card.sh")
    End Function

    Private Shared Function RunScript(ByVal arguments As String) As String
        Dim start As New ProcessStartInfo("bash", """" & Script() & """ --dir " & CARD_DIR & " " & arguments)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.RedirectStandardError = True
        start.EnvironmentVariables("OBDERA_EXE") = GetType(FrmMain).Assembly.Location
        Using p As Process = Process.Start(start)
            Dim output As String = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            Assert.That(p.ExitCode, Iz.EqualTo(0), output)
            Return output
        End Using
    End Function

    Private Shared Sub MakeCard(ByVal arguments As String)
        RunScript(arguments)
    End Sub

    Private Shared Sub RemoveCard()
        RunScript("--remove")
    End Sub

    Private Const ANNA As String = "--patient vett2,serial=VAT0000815,first=Anna,last=Berg,id=P-A"
    Private Const CARL As String = "--patient vett2,serial=VAT0000999,first=Carl,last=Dorn"

#End Region

#Region "answering the dialogs"

    Private m_closedStart As Boolean

    Private Function StartAnswering() As Windows.Forms.Timer
        m_messages.Clear()
        Dim timer As New Windows.Forms.Timer()
        timer.Interval = 100
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
        Return timer
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Visible Then Continue For
            If TypeOf form Is FrmStart Then
                m_closedStart = True
                form.Close()
            ElseIf TypeOf form Is FrmSDcard Then
                Dim card As FrmSDcard = CType(form, FrmSDcard)
                If Not m_activated.Contains(form) Then
                    ' The window system raises Activated when the dialog gets the focus; an X
                    ' server without a window manager never does, so it is raised here once.
                    m_activated.Add(form)
                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
                ElseIf m_sdCardAction IsNot Nothing Then
                    Dim action As Action(Of FrmSDcard) = m_sdCardAction
                    m_sdCardAction = Nothing
                    action(card)
                End If
            ElseIf form.GetType().Name = "MessageBoxForm" Then
                Dim text As Object = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
                m_messages.Add(CStr(text))
                For Each button As Button In form.Controls.OfType(Of Button)()
                    If button.Text = m_answer OrElse (m_answer <> "No" AndAlso button.Text = "OK") Then
                        button.PerformClick()
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>Runs a user action (a click) with the dialogs answered, and waits for what follows.</summary>
    Private Sub RunAction(ByVal action As Action, ByVal sdCard As Action(Of FrmSDcard))
        m_sdCardAction = sdCard
        Dim timer As Windows.Forms.Timer = StartAnswering()
        Try
            action()
            Wait(2000)
        Finally
            timer.Stop()
        End Try
    End Sub

    Private Const SERIAL_COLUMN As Integer = 1
    Private Const FIRST_NAME_COLUMN As Integer = 3

    ''' <summary>FrmSDcard: collect a column of the listed rows, check the row with the value there and press OK.</summary>
    Private Shared Function ChoosePatient(ByVal value As String, ByVal rows As List(Of String), Optional ByVal column As Integer = FIRST_NAME_COLUMN) As Action(Of FrmSDcard)
        Return Sub(card As FrmSDcard)
                   For Each item As ListViewItem In card.ListView.Items
                       rows.Add(item.SubItems(column).Text)
                   Next
                   For Each item As ListViewItem In card.ListView.Items
                       If item.SubItems(column).Text = value Then item.Checked = True
                   Next
                   card.BtnOK.PerformClick()
               End Sub
    End Function

    Private ReadOnly Property CurrentPatient As DeviceFileData.PatientDataSet
        Get
            Return DeviceFileData.RunningInstance.CurrentPatient
        End Get
    End Property

    Private Shared Function WaitForCalendar() As Boolean
        Return Wait(20000, Function() devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing AndAlso
                                        devicelog.DeviceModel.getInstance().CurrentDevice.DeviceLogs.ComplianceDaysList IsNot Nothing AndAlso
                                        devicelog.DeviceModel.getInstance().CurrentDevice.DeviceLogs.ComplianceDaysList.Count > 0)
    End Function

#End Region

    ''' <summary>
    ''' The toolbar's SD button lists the card's patients; the chosen one's therapy reaches the
    ''' calendar and its device the main window; pulling the card makes the watch timer close
    ''' the session.
    ''' </summary>
    <Test>
    Public Sub ReadCard_ShowsChosenPatientsTherapy_ThenClosesWhenCardIsPulled()
        MakeCard(ANNA & " " & CARL)
        Dim rows As New List(Of String)
        RunAction(Sub() m_main.TSButtonSDreading.PerformClick(), ChoosePatient("Carl", rows))

        Assert.That(rows, Iz.EquivalentTo(New String() {"Anna", "Carl"}), "FrmSDcard lists both patients")
        Assert.That(WaitForCalendar(), Iz.True, "compliance days of the card reach the calendar")
        Assert.That(CurrentPatient.SerialNumber, Iz.EqualTo("VAT0000999"))
        Assert.That(devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID, Iz.EqualTo(devicedef.DeviceGroupId.SD_Device))
        Assert.That(m_main.Text, Does.EndWith(" - VAT0000999"), "the main window names the card's device")
        Assert.That(m_main.m_SDwatchTimer.Enabled, Iz.True, "the watch timer runs while the card is read")

        RemoveCard()
        Dim timer As Windows.Forms.Timer = StartAnswering()
        Try
            Assert.That(Wait(5000, Function() m_messages.Count > 0), Iz.True, "a message tells that the card is gone")
        Finally
            timer.Stop()
        End Try
        Assert.That(m_messages(0), Iz.EqualTo(common.ResourceTools.getResourceString(PRFrmMain.IniLng, 77, "No SD-Card found.")))
        Assert.That(CurrentPatient, Iz.Null, "the session of the card is closed")
    End Sub

    ''' <summary>
    ''' A damaged file is set aside as *.cs~ and named in the program's report; the intact
    ''' files are still read.
    ''' </summary>
    <Test>
    Public Sub DamagedFile_IsSetAsideAsCsTilde_AndNamed()
        MakeCard(ANNA & " --corrupt")
        Dim report As String = Nothing
        RunAction(Sub() m_main.MnuSDsearch.PerformClick(),
                  Sub(card As FrmSDcard)
                      report = DeviceFileData.RunningInstance.InfoBoxText
                      Assert.That(card.ListView.Items.Count, Iz.EqualTo(1), "the intact file is listed")
                      card.BtnCancel.PerformClick()
                  End Sub)

        Dim damaged As String = DEVDATA & "/DAT00002.csw"
        Assert.That(IO.File.Exists(damaged), Iz.False)
        Assert.That(IO.File.Exists(DEVDATA & "/DAT00002.cs~"), Iz.True)
        Assert.That(IO.File.Exists(DEVDATA & "/DAT00001.csw"), Iz.True)
        Assert.That(report, Does.Contain("changed to cs~: " & damaged))
    End Sub

    ''' <summary>
    ''' Sending parameters of a card's patient writes PAR00001.csw (made by the PC) into DEVDATA;
    ''' reading the card again finds it among the patient's files.
    ''' </summary>
    <Test>
    Public Sub SendParametersToSD_WritesPar00001_ReadBackWithThePatient()
        MakeCard(ANNA)
        Dim rows As New List(Of String)
        RunAction(Sub() m_main.TSButtonSDreading.PerformClick(), ChoosePatient("Anna", rows))
        Assert.That(WaitForCalendar(), Iz.True)

        ' The VetT2 family sends from the times and counters view.
        RunAction(Sub() m_main.MnuTimes.PerformClick(), Nothing)
        Assert.That(prFrmTimesCounters.BtnSend.Visible, Iz.True, "the view offers sending")
        RunAction(Sub() prFrmTimesCounters.BtnSend.PerformClick(), Nothing)
        Dim par As String = DEVDATA & "/PAR00001.csw"
        Assert.That(IO.File.Exists(par), Iz.True, "PAR00001.csw written")
        ' SaveFile stores the product version, which it needs as four numbers (a.b.c.d).
        Assert.That(DeviceFileData.RunningInstance.IsFileChecksumCorrect(par), Iz.True, "PAR00001.csw complete; product version " & Application.ProductVersion)
        Dim fileId() As Byte = IO.File.ReadAllBytes(par).Skip(6).Take(11).ToArray()
        Assert.That(fileId(0), Iz.EqualTo(5), "file version 5")
        Assert.That(CInt(fileId(4)), Iz.EqualTo(CInt(DeviceFileData.FileSource.createdByPC)), "made by the PC")

        rows.Clear()
        RunAction(Sub() m_main.TSButtonSDreading.PerformClick(), ChoosePatient("VAT0000815", rows, SERIAL_COLUMN))
        Assert.That(rows, Iz.EquivalentTo(New String() {"VAT0000815"}), "the PAR file belongs to the card's patient")
        Assert.That(CurrentPatient.getPARfileList().Cast(Of String)().Select(Function(f) IO.Path.GetFileName(f.Replace("\"c, "/"c))), Iz.EquivalentTo(New String() {"PAR00001.csw"}))
    End Sub

    ''' <summary>
    ''' A patient of whom the card holds only the PAR file the PC wrote (its DAT file gone) is read
    ''' as init data: the parameters that cannot be initialised get their defaults, byte 199 the
    ''' EEPROM save type's default.
    ''' </summary>
    <Test>
    Public Sub ParFileAlone_IsReadAsInitData_WithTheSaveTypesDefault()
        MakeCard(ANNA)
        Dim rows As New List(Of String)
        RunAction(Sub() m_main.TSButtonSDreading.PerformClick(), ChoosePatient("Anna", rows))
        Assert.That(WaitForCalendar(), Iz.True)
        RunAction(Sub() m_main.MnuTimes.PerformClick(), Nothing)
        RunAction(Sub() prFrmTimesCounters.BtnSend.PerformClick(), Nothing)
        Assert.That(IO.File.Exists(DEVDATA & "/PAR00001.csw"), Iz.True, "PAR00001.csw written")
        IO.File.Delete(DEVDATA & "/DAT00001.csw")

        rows.Clear()
        RunAction(Sub() m_main.TSButtonSDreading.PerformClick(), ChoosePatient("VAT0000815", rows, SERIAL_COLUMN))
        Assert.That(rows, Iz.EquivalentTo(New String() {"VAT0000815"}))
        Assert.That(CurrentPatient.IsInitParaData, Iz.True, "only the PAR file is left")
        Assert.That(CInt(CurrentPatient.memoryDevicePara(199)), Iz.EqualTo(CInt(Device.DevicePara(ParaNames.EEPROMSaveType).Def)))
    End Sub

    ''' <summary>
    ''' Initialising starts with formatting a removable drive. Mono reports no drive as
    ''' removable (DriveType comes from the file system type), so on this machine the dialog
    ''' finds none, the initialisation ends there and the empty card stays empty.
    ''' </summary>
    <Test>
    Public Sub InitialiseEmptyCard_EndsAtTheDriveChoice_WhenNoDriveIsRemovable()
        MakeCard("")
        Dim head As String = Nothing
        Dim cancelVisible As Boolean
        RunAction(Sub() m_main.MnuSDInit.PerformClick(),
                  Sub(card As FrmSDcard)
                      head = card.LblHead.Text
                      cancelVisible = card.BtnCancel.Visible
                      card.BtnCancel.PerformClick()
                  End Sub)
        Assert.That(head, Iz.EqualTo(common.ResourceTools.getResourceString(PRFrmMain.IniLng, 72, "No removable medium found.")))
        Assert.That(cancelVisible, Iz.True)
        Assert.That(IO.Directory.GetFiles(DEVDATA), Iz.Empty, "nothing written on the card")
        Assert.That(Application.OpenForms.OfType(Of FrmSDinit)().Any(), Iz.False, "FrmSDinit is not reached")
    End Sub

    ''' <summary>
    ''' Formatting lists removable drives only; on this machine there is none, the dialog says
    ''' so and the card is left as it was.
    ''' </summary>
    <Test>
    Public Sub Format_FindsNoRemovableDrive_AndLeavesTheCard()
        MakeCard(ANNA)
        Dim head As String = Nothing
        RunAction(Sub() m_main.MnuSDFormat.PerformClick(),
                  Sub(card As FrmSDcard)
                      head = card.LblHead.Text
                      Assert.That(card.BtnClosebutton.Visible, Iz.True)
                      card.BtnClosebutton.PerformClick()
                  End Sub)
        Assert.That(head, Iz.EqualTo(common.ResourceTools.getResourceString(PRFrmMain.IniLng, 72, "No changeable drives found.")))
        Assert.That(IO.File.Exists(DEVDATA & "/DAT00001.csw"), Iz.True)
    End Sub

    ''' <summary>
    ''' An APC file without the APC-ignore block (the rest and the checksum intact) is read as
    ''' valid: it is not set aside as *.cs~ and its events reach the alerts view.
    ''' </summary>
    <Test>
    Public Sub ApcFileWithoutIgnoreBlock_IsReadAndNotSetAside()
        MakeCard("--patient ""vett2,software=2.140,param_blocks=61 52 64 23,first=Anna"" --apc")
        Dim apc As String = DEVDATA & "/APC00001.csw"
        Dim bytes As Byte() = IO.File.ReadAllBytes(apc)
        Dim pos As Integer = 0
        While BitConverter.ToInt16(bytes, pos) <> &H1F4
            pos += 6 + BitConverter.ToInt32(bytes, pos + 2)
        End While
        Dim rest As List(Of Byte) = bytes.ToList()
        rest.RemoveRange(pos, 6 + BitConverter.ToInt32(bytes, pos + 2))
        ' The last four bytes hold the sum of all bytes before them.
        Dim sum As Integer = rest.Take(rest.Count - 4).Sum(Function(b) CInt(b))
        rest.RemoveRange(rest.Count - 4, 4)
        rest.AddRange(BitConverter.GetBytes(sum))
        IO.File.WriteAllBytes(apc, rest.ToArray())

        RunAction(Sub() m_main.MnuSDsearch.PerformClick(), ChoosePatient("Anna", New List(Of String)))
        Assert.That(WaitForCalendar(), Iz.True)
        Assert.That(IO.File.Exists(apc), Iz.True, "APC00001.csw is not set aside")
        RunAction(Sub() m_main.MnuAlertsNEvents.PerformClick(), Nothing)
        For Each box As CheckBox In New CheckBox() {m_main.m_APCView.ChkAlert, m_main.m_APCView.ChkDelete, m_main.m_APCView.ChkParameter, m_main.m_APCView.ChkTime}
            box.Checked = True
        Next
        Assert.That(ListedEvents(m_main.m_APCView).Count, Iz.EqualTo(5), "stubs/device/devices/vett2/apc.txt")
    End Sub

    ''' <summary>The rows the alerts view lists (shown, oldest first): time and text.</summary>
    Private Shared Function ListedEvents(ByVal view As FrmAPC) As List(Of String)
        Return view.PnlAPCListLeft.Controls.Cast(Of Control)().Reverse().Where(Function(row) row.Visible).Select(Function(row) String.Join(" | ", row.Controls("APCinfoPanel").Controls.OfType(Of Label)().Select(Function(l) l.Text))).ToList()
    End Function

    ''' <summary>
    ''' The alerts and parameter changes of a card made as the README says (a VetT2 device from
    ''' software 2.14 on, its device folder's apc.txt) are listed at their times with their texts;
    ''' the filter boxes show only the kinds checked; deleting, after the Yes, removes the card's APC
    ''' file (its DAT file stays) and empties the list.
    ''' </summary>
    <Test>
    Public Sub AlertsView_ListsTheCardsEvents_FiltersThem_AndDeleteEmptiesIt()
        MakeCard("--patient ""vett2,software=2.140,param_blocks=61 52 64 23,first=Anna"" --apc")
        Dim rows As New List(Of String)
        RunAction(Sub() m_main.MnuSDsearch.PerformClick(), ChoosePatient("Anna", rows))
        Assert.That(WaitForCalendar(), Iz.True)
        RunAction(Sub() m_main.MnuAlertsNEvents.PerformClick(), Nothing)
        Dim view As FrmAPC = m_main.m_APCView
        For Each box As CheckBox In New CheckBox() {view.ChkAlert, view.ChkDelete, view.ChkParameter, view.ChkTime}
            box.Checked = True
        Next
        Dim day As Func(Of Integer, String, String) = Function(d, t) Date.Today.AddDays(d).Add(TimeSpan.Parse(t)).ToString()
        Dim parameter As String = day(-6, "21:30:00") & " | Max. Pressure 13.0 hPa"
        Dim alertOn As String = day(-5, "23:12:10") & " | Alarm Mask active"
        Dim alertOff As String = day(-5, "23:14:40") & " | Alarm Mask inactive"
        Dim counter As String = day(-3, "08:00:00") & " | Filter Age counters reset"
        Dim clock As String = day(-2, "20:15:00") & " | Time 21:15:00"
        Assert.That(ListedEvents(view), Iz.EqualTo(New String() {parameter, alertOn, alertOff, counter, clock}), "stubs/device/devices/vett2/apc.txt")

        view.ChkAlert.Checked = False
        view.ChkTime.Checked = False
        Assert.That(ListedEvents(view), Iz.EqualTo(New String() {parameter, counter}), "alerts and time changes filtered out")

        Assert.That(m_main.MnuSD_APCdelete.Visible, Iz.True, "offered for an SD source")
        Dim apc As String = DEVDATA & "/APC00001.csw"
        Assert.That(IO.Path.GetFileName(CurrentPatient.getAPCfileName().Replace("\"c, "/"c)), Iz.EqualTo("APC00001.csw"))
        m_answer = "Yes"
        Try
            RunAction(Sub() m_main.MnuSD_APCdelete.PerformClick(), Nothing)
        Finally
            m_answer = "OK"
        End Try
        Assert.That(m_messages.Count, Iz.EqualTo(1), "one question, no error")
        Assert.That(IO.File.Exists(apc), Iz.False)
        Assert.That(IO.File.Exists(DEVDATA & "/DAT00001.csw"), Iz.True)
        view.ChkAlert.Checked = True
        view.ChkTime.Checked = True
        Assert.That(ListedEvents(view), Iz.Empty, "the deleted APC file's events")
    End Sub

End Class
