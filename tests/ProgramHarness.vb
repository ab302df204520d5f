''' <summary>
''' What the tests that drive the program from its start share: the stand-in device
''' (stubs/device/run-device.sh) on a port of a test's own, the program's main window started as
''' the program starts it with the user's TRENDset.ini set aside, and the program's message boxes
''' answered by a timer in the dialogs' own message loop, which records their texts.
''' Needs an X display, MONO_IOMAP=all, root (the stand-in makes serial ports in /dev) and the
''' stand-in's pty shim preloaded: LD_PRELOAD=/tmp/obdera-standin/libptyshim.so (run
''' stubs/device/run-device.sh once to build it).
''' </summary>
Friend Module ProgramHarness

    ''' <summary>Texts of the message boxes the program showed since the last ClearMessages.</summary>
    Private ReadOnly messages As New List(Of String)
    ''' <summary>Button pressed in the next message boxes ("OK", "Yes", "No", "Cancel").</summary>
    Private answer As String = "OK"
    Private closer As Timer
    Private iniPath As String
    Private savedIni As Byte()

    ''' <summary>The repository's folder (the one holding src/Setup/install.sh); the language files and manuals installed.</summary>
    Public Function RepoRoot() As String
        Dim dir As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir.FullName, "src", "Setup", "install.sh"))
            dir = dir.Parent
        End While
        Assume.That(dir, [Is].Not.Null, "src/Setup/install.sh not found")
        Dim common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not File.Exists(Path.Combine(common, "TRENDset", "Languages", "English.Asw.Pap")) OrElse
           Not Directory.Exists(Path.Combine(common, "TRENDset", "Manuals")) Then
            RunShell("sh """ & Path.Combine(dir.FullName, "src", "Setup", "install.sh") & """")
        End If
        Return dir.FullName
    End Function

    Public Sub RunShell(ByVal command As String)
        Dim info As New ProcessStartInfo("bash", "-c '" & command.Replace("'", "'\''") & " >/dev/null 2>&1'")
        info.UseShellExecute = False
        Using p As Process = Process.Start(info)
            p.WaitForExit(180000)
        End Using
    End Sub

    Private Function StandIn(ByVal workDir As String) As String
        Return "STANDIN_WORK=" & workDir & " """ & Path.Combine(RepoRoot(), "stubs", "device", "run-device.sh") & """ "
    End Function

    ''' <summary>
    ''' Starts the stand-in device (a folder of stubs/device/devices, or a folder path used in
    ''' place) on port, fresh, and returns the folder of its state files.
    ''' </summary>
    Public Function StartStandIn(ByVal device As String, ByVal port As String, ByVal workDir As String, Optional ByVal options As String = "") As String
        Assume.That(Environment.GetEnvironmentVariable("LD_PRELOAD"), [Is].Not.Null.And.Contains("ptyshim"), "the stand-in's pty shim must be preloaded")
        RunShell(StandIn(workDir) & """" & device & """ --port " & port & " --background --quiet " & options)
        Assume.That(File.Exists(port), [Is].True, "the stand-in did not start")
        If Directory.Exists(device) Then Return device
        Return Path.Combine(workDir, Path.GetFileName(port), "state-" & device)
    End Function

    ''' <summary>A fresh copy of the stand-in device stubs/device/devices/NAME in folder, for StartStandIn to use in place; returns folder.</summary>
    Public Function CopyOfDevice(ByVal device As String, ByVal folder As String) As String
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        For Each f As String In Directory.GetFiles(Path.Combine(RepoRoot(), "stubs", "device", "devices", device))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Return folder
    End Function

    ''' <summary>Runs run-device.sh with options (--stop, --unplug, --replug) for the stand-in on port.</summary>
    Public Sub StandInCommand(ByVal options As String, ByVal port As String, ByVal workDir As String)
        RunShell(StandIn(workDir) & options & " --port " & port)
    End Sub

    ''' <summary>
    ''' The user's TRENDset.ini is set aside and replaced by the one the installed program
    ''' leaves, the message boxes are answered from now on, and FrmMain is created. Unless
    ''' withStartDialog, it is loaded and shown as the program does, without the start dialog
    ''' that Shown opens (its automatic search would probe every port of the machine), and the
    ''' search that Load starts is cancelled as closing the start dialog does.
    ''' </summary>
    Public Function StartProgram(Optional ByVal withStartDialog As Boolean = False) As FrmMain
        iniPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TRENDset", "TRENDset.ini")
        savedIni = If(File.Exists(iniPath), File.ReadAllBytes(iniPath), Nothing)
        Directory.CreateDirectory(Path.GetDirectoryName(iniPath))
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "TRENDset.ini"), iniPath, True)
        closer = New Timer()
        closer.Interval = 150
        AddHandler closer.Tick, AddressOf AnswerMessageBoxes
        closer.Start()

        Dim frm As New FrmMain()
        If withStartDialog Then Return frm
        Dim handle As IntPtr = frm.Handle
        GetType(FrmMain).GetMethod("FrmMain_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
        Dim shownHandler As [Delegate] = [Delegate].CreateDelegate(GetType(EventHandler), frm, "FrmMain_Shown")
        GetType(Form).GetEvent("Shown").RemoveEventHandler(frm, shownHandler)
        frm.Show()
        EndSearch(frm)
        Return frm
    End Function

    ''' <summary>Cancels a running device search as closing the start dialog does, and waits for its end.</summary>
    Public Sub EndSearch(ByVal frm As FrmMain)
        frm.LoadingCanceledByUser = True
        Dim join As New Threading.Thread(AddressOf frm.m_DeviceSearcher.joinWithAllSearchingThreads)
        join.Start()
        join.Join(60000)
        frm.LoadingCanceledByUser = False
    End Sub

    ''' <summary>Communication - manual search: the port dialog, port chosen, OK.</summary>
    Public Sub ConnectManually(ByVal frm As FrmMain, ByVal port As String)
        WithDialog(Of FrmComPorts)(AddressOf frm.MnuMSearch.PerformClick,
            Function(dialog)
                Dim index As Integer = -1
                For i As Integer = 0 To dialog.CboComPorts.Items.Count - 1
                    If CStr(dialog.CboComPorts.Items(i)).StartsWith(port) Then index = i
                Next
                Assert.That(index, [Is].GreaterThanOrEqualTo(0), port & " not offered")
                dialog.CboComPorts.SelectedIndex = index
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
    End Sub

    ''' <summary>Service login: the level chosen in the login dialog, OK.</summary>
    Public Sub Login(ByVal frm As FrmMain, ByVal level As Integer)
        WithDialog(Of FrmService)(AddressOf frm.MnuLogin.PerformClick,
            Function(dialog)
                dialog.CboLevel.SelectedIndex = level
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Assert.That(ServiceMode, [Is].EqualTo(level))
    End Sub

    ''' <summary>Closes the port and the main window, stops answering and puts the user's ini back.</summary>
    Public Sub StopProgram(ByVal frm As FrmMain)
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.LoadingCanceledByUser = True
            Try
                devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.stopTimer(True)
                devicelog.DeviceModel.getInstance().PortCommunication.close()
            Catch
            End Try
            ' A log worker of the last read reports to the form through Invoke: it is stopped, and a
            ' report it already sent is let through, so that it does not wait on a form that is gone.
            devicelog.DeviceModel.getInstance().cancelLogsDetermining()
            For i As Integer = 1 To 50
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Next
            frm.Dispose()
        End If
        If closer IsNot Nothing Then closer.Dispose()
        If savedIni IsNot Nothing Then
            File.WriteAllBytes(iniPath, savedIni)
        ElseIf iniPath IsNot Nothing Then
            File.Delete(iniPath)
        End If
    End Sub

    ''' <summary>
    ''' Answers the program's message boxes (Mono's MessageBox is a form of its own) with the
    ''' button named in answer and keeps their texts.
    ''' </summary>
    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        Try
            For Each openForm As Form In Application.OpenForms
                If openForm.GetType().Name = "MessageBoxForm" AndAlso openForm.Visible Then
                    Dim fld As FieldInfo = openForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    SyncLock messages
                        messages.Add(If(fld IsNot Nothing, CStr(fld.GetValue(openForm)), openForm.Text))
                    End SyncLock
                    Dim pressed As Boolean = False
                    For Each ctl As Control In openForm.Controls
                        If TypeOf ctl Is Button AndAlso ctl.Text.Replace("&", "") = answer Then
                            DirectCast(ctl, Button).PerformClick()
                            pressed = True
                            Exit For
                        End If
                    Next
                    If Not pressed Then openForm.Close()
                    Exit For
                End If
            Next
        Catch ex As Exception
            SyncLock messages
                messages.Add("(closer: " & ex.Message & ")")
            End SyncLock
        End Try
    End Sub

    Public Sub ClearMessages(Optional ByVal pressed As String = "OK")
        SyncLock messages
            messages.Clear()
        End SyncLock
        answer = pressed
    End Sub

    Public Function AllMessages() As String
        SyncLock messages
            Return String.Join(" | ", messages.ToArray())
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs click, which shows a modal dialog of type T; work is called on every tick while the
    ''' dialog is up until it returns True; a dialog still open after timeoutMs is closed.
    ''' </summary>
    Public Function WithDialog(Of T As Form)(ByVal click As Action, ByVal work As Func(Of T, Boolean), Optional ByVal timeoutMs As Integer = 25000) As T
        Dim seen As T = Nothing
        Dim failure As Exception = Nothing
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim timer As New Timer()
        timer.Interval = 200
        AddHandler timer.Tick,
            Sub()
                For Each openForm As Form In Application.OpenForms
                    If TypeOf openForm Is T AndAlso openForm.Visible Then
                        seen = DirectCast(openForm, T)
                        Dim done As Boolean = True
                        Try
                            done = work(seen) OrElse watch.ElapsedMilliseconds > timeoutMs
                        Catch ex As Exception
                            failure = ex
                        End Try
                        If done Then
                            timer.Stop()
                            If seen.Visible AndAlso seen.Modal Then seen.Close()
                        End If
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Try
            click()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("while working the dialog", failure)
        Assert.That(seen, [Is].Not.Null, GetType(T).Name & " was not shown")
        Return seen
    End Function

    ''' <summary>
    ''' Keeps the message loop going for ms milliseconds, or until until() holds; whether it holds.
    ''' </summary>
    Public Function Wait(ByVal ms As Integer, Optional ByVal until As Func(Of Boolean) = Nothing) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < ms AndAlso (until Is Nothing OrElse Not until())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return until Is Nothing OrElse until()
    End Function

End Module
