
''' <summary>
''' The start of the program and the jobs of the main window that need no device: start
''' dialog, language, displayed events, login/logout, help and about,
''' close and exit. One FrmMain is started as the program starts it; the menu items are clicked
''' with PerformClick, and the modal dialogs they open are worked like a user by a timer that runs
''' in the dialog's own message loop.
''' Needs an X display, MONO_IOMAP=all, and the language files and manuals installed
''' (src/Setup/install.sh, run here when they are missing). The user's
''' Documents/TRENDset/TRENDset.ini is replaced by the shipped one for the run and put back afterwards.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class StartTests

    Private Shared frm As FrmMain
    Private Shared startDialogWidth, startDialogMinimumWidth As Integer
    Private Shared startDialogTitle As String
    Private Shared startErrors As List(Of String)

    <OneTimeSetUp>
    Public Sub StartProgram()
        ' Without language files the program ends its own process, so they are installed first.
        RepoRoot()
        ' The main window is shown as the application shows it: Load builds the views and menus,
        ' Shown starts the automatic search and shows the start dialog modally, which the user
        ' closes here.
        frm = ProgramHarness.StartProgram(True)
        ' What the start writes to the log from here on (the constructor configured log4net).
        Dim startLog As New log4net.Appender.MemoryAppender()
        CType(log4net.LogManager.GetRepository(), log4net.Repository.Hierarchy.Hierarchy).Root.AddAppender(startLog)
        WithDialog(Of FrmStart)(AddressOf frm.Show,
            Function(dialog)
                startDialogWidth = dialog.Width
                startDialogMinimumWidth = dialog.MinimumSize.Width
                startDialogTitle = dialog.Text
                dialog.Close()
                Return True
            End Function)
        ' Errors of the port probing (devicecom) depend on the serial ports of the machine.
        startErrors = New List(Of String)
        For Each logged As log4net.Core.LoggingEvent In startLog.GetEvents()
            If logged.Level >= log4net.Core.Level.Error AndAlso Not logged.LoggerName.StartsWith("ObdeRa.devicecom.") Then
                startErrors.Add(logged.LoggerName & ": " & logged.RenderedMessage)
            End If
        Next
        CType(log4net.LogManager.GetRepository(), log4net.Repository.Hierarchy.Hierarchy).Root.RemoveAppender(startLog)
    End Sub

    <OneTimeTearDown>
    Public Sub PutIniBack()
        StopProgram(frm)
    End Sub

    Private Shared Function LanguageItem(ByVal name As String) As MenuItem
        For Each item As MenuItem In frm.MnuLanguage.MenuItems
            If item.Text = name Then Return item
        Next
        Assert.Fail("no language menu item " & name)
        Return Nothing
    End Function

    <Test, Order(1)>
    Public Sub Start_ShowsMainWindowAndStartDialogAtFullWidthAndClosingItLeavesMainWindowOffline()
        Assert.That(frm.Visible, [Is].True)
        Assert.That(frm.Text, [Is].EqualTo("TRENDset"))
        Assert.That(startDialogTitle, [Is].EqualTo("TRENDset Start"))
        Assert.That(startDialogWidth, [Is].GreaterThanOrEqualTo(startDialogMinimumWidth))
        Assert.That(devicelog.DeviceModel.getInstance().CurrentDevice, [Is].Null)
        ' Loading the views, showing and closing the start dialog log no error.
        Assert.That(startErrors, [Is].Empty)
    End Sub

    <Test, Order(2)>
    Public Sub Language_SwitchesAllTextsAndIsKeptInIni()
        LanguageItem("Deutsch").PerformClick()
        Assert.That(frm.MnuLng(0), [Is].EqualTo("Datei"))
        Assert.That(frm.MnuLanguage.Text, [Is].EqualTo("Sprache"))
        ' The next start reads the choice back from the ini.
        frm.CurrentLanguage = Array.IndexOf(frm.Languages, "English")
        frm.OpenIniFile()
        Assert.That(frm.Languages(frm.CurrentLanguage), [Is].EqualTo("Deutsch"))

        LanguageItem("English").PerformClick()
        Assert.That(frm.MnuLng(0), [Is].EqualTo("File"))
        frm.OpenIniFile()
        Assert.That(frm.Languages(frm.CurrentLanguage), [Is].EqualTo("English"))
    End Sub

    <Test, Order(3)>
    Public Sub EventsLimit_TenSecondsIsKeptInIniAndCancelKeepsIt()
        WithDialog(Of FrmEventsLimit)(AddressOf frm.MnuLimits.PerformClick,
            Function(dialog)
                dialog.RdBtnTenSeconds.Checked = True
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Assert.That(EventLimit, [Is].EqualTo(10))
        Assert.That(devicelog.DeviceLogs.EventFilterMode, [Is].EqualTo(devicelog.EnumEventTimeFilter.TenSeconds))
        EventLimit = 0
        frm.OpenIniFile()
        Assert.That(EventLimit, [Is].EqualTo(10))

        ' Cancel changes neither the limit nor the ini.
        WithDialog(Of FrmEventsLimit)(AddressOf frm.MnuLimits.PerformClick,
            Function(dialog)
                Assert.That(dialog.RdBtnTenSeconds.Checked, [Is].True)
                dialog.RdBtnZeroSeconds.Checked = True
                dialog.BtnCancel.PerformClick()
                Return True
            End Function)
        Assert.That(EventLimit, [Is].EqualTo(10))
        frm.OpenIniFile()
        Assert.That(EventLimit, [Is].EqualTo(10))

        WithDialog(Of FrmEventsLimit)(AddressOf frm.MnuLimits.PerformClick,
            Function(dialog)
                dialog.RdBtnZeroSeconds.Checked = True
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        frm.OpenIniFile()
        Assert.That(EventLimit, [Is].EqualTo(0))
        Assert.That(devicelog.DeviceLogs.EventFilterMode, [Is].EqualTo(devicelog.EnumEventTimeFilter.None))
    End Sub

    <Test, Order(4)>
    Public Sub Login_SetsServiceLevelForMenusAndIniAndLogoutReturnsToUser()
        WithDialog(Of FrmService)(AddressOf frm.MnuLogin.PerformClick,
            Function(dialog)
                dialog.CboLevel.SelectedIndex = 2
                dialog.ChkAuto.Checked = True
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Assert.That(ServiceMode, [Is].EqualTo(2))
        Assert.That(frm.MnuUpdate.Visible, [Is].True)
        Assert.That(devicelog.DeviceLogs.TherapyTimeFilter, [Is].EqualTo(devicelog.EnumTherapyTimeFilter.INTERN))
        ' Kept: the next start opens at the same level.
        ServiceMode = 0
        frm.OpenIniFile()
        Assert.That(ServiceMode, [Is].EqualTo(2))

        frm.MnuLogout.PerformClick()
        Assert.That(ServiceMode, [Is].EqualTo(0))
        Assert.That(frm.MnuUpdate.Visible, [Is].False)
        Assert.That(devicelog.DeviceLogs.TherapyTimeFilter, [Is].EqualTo(devicelog.EnumTherapyTimeFilter.NORMAL))
        frm.OpenIniFile()
        Assert.That(ServiceMode, [Is].EqualTo(0))

        ' Cancel leaves the level as it is.
        WithDialog(Of FrmService)(AddressOf frm.MnuLogin.PerformClick,
            Function(dialog)
                dialog.CboLevel.SelectedIndex = 1
                dialog.BtnCancel.PerformClick()
                Return True
            End Function)
        Assert.That(ServiceMode, [Is].EqualTo(0))
        Assert.That(frm.MnuUpdate.Visible, [Is].False)
    End Sub

    <Test, Order(5)>
    Public Sub Help_OpensManualOfCurrentLanguageAndAboutShowsNameAndVersion()
        ' A stand-in for the system's opener records what it is asked to open.
        Dim fakeBin As String = Path.Combine(Path.GetTempPath(), "starttests_opener_" & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(fakeBin)
        Dim opened As String = Path.Combine(fakeBin, "opened.txt")
        File.WriteAllText(Path.Combine(fakeBin, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(fakeBin, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", fakeBin & ":" & Environment.GetEnvironmentVariable("PATH"))

        Dim openedBy = Function(item As MenuItem) As String
                           If File.Exists(opened) Then File.Delete(opened)
                           item.PerformClick()
                           Dim waited As New Stopwatch()
                           waited.Start()
                           While Not File.Exists(opened) AndAlso waited.ElapsedMilliseconds < 10000
                               Threading.Thread.Sleep(100)
                           End While
                           Threading.Thread.Sleep(200)
                           Return If(File.Exists(opened), File.ReadAllText(opened), Nothing)
                       End Function

        Assert.That(openedBy(frm.MnuHelp), Does.EndWith("Manuals/TRENDset_Manual_English.pdf"))
        LanguageItem("Deutsch").PerformClick()
        Assert.That(openedBy(frm.MnuHelp), Does.EndWith("Manuals/TRENDset_Handbuch_Deutsch.pdf"))
        LanguageItem("English").PerformClick()

        Dim name As String = Nothing, version As String = Nothing
        WithDialog(Of FrmInfo)(AddressOf frm.MnuAbout.PerformClick,
            Function(dialog)
                name = dialog.LblProgName.Text
                version = dialog.LblVersion.Text
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Assert.That(name, [Is].EqualTo("TRENDset"))
        Assert.That(version, Does.StartWith("Version "))
    End Sub

    <Test, Order(6)>
    Public Sub CloseAndExit_DeleteTempFolderAndExitWritesIni()
        Dim temp As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TRENDset", "Temp")
        Directory.CreateDirectory(temp)
        frm.MnuClose.PerformClick()
        Assert.That(Directory.Exists(temp), [Is].False)
        Directory.CreateDirectory(temp)
        frm.TSButtonClose.PerformClick()
        Assert.That(Directory.Exists(temp), [Is].False)

        ' Settings changed without writing the ini are written on the way out, and the next start
        ' reads the whole file back (block 150 comes after the APC block that was never set), also
        ' the popup's corner that a window frame put at -1, -1.
        EventLimit = 10
        FrmParaLocation = New Point(-1, -1)
        FrmParaSize = New Size(366, 758)
        Directory.CreateDirectory(temp)
        frm.MnuExit.PerformClick()
        Assert.That(frm.IsDisposed, [Is].True)
        Assert.That(Directory.Exists(temp), [Is].False)
        EventLimit = 0
        FrmParaLocation = Point.Empty
        FrmParaSize = Size.Empty
        frm.OpenIniFile()
        Assert.That(EventLimit, [Is].EqualTo(10))
        Assert.That(FrmParaLocation, [Is].EqualTo(New Point(-1, -1)))
        Assert.That(FrmParaSize, [Is].EqualTo(New Size(366, 758)))
    End Sub

End Class
