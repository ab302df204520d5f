
''' <summary>
''' Printing reports. One FrmMain is started as the program starts it and opens
''' tests/data/autotrend.csw, a file the program wrote after reading the stand-in AUTOTREND
''' (stubs/device). The print menu item opens FrmPrint; a timer in the dialog's message loop ticks
''' the boxes and presses OK like a user, and the pages land as a PDF through the CUPS queue of
''' stubs/printer/setup-pdf-printer.sh (run here when the queue is missing). The PDF's text is read
''' with pdftotext (poppler-utils).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class PrintTests

    Private Const Queue As String = "PDF"
    Private Const PdfDir As String = "/var/spool/cups-pdf/out"

    Private Shared frm As FrmMain
    Private Shared repoRoot As String
    Private Shared iniPath As String
    Private Shared savedIni As Byte()

    <OneTimeSetUp>
    Public Sub StartProgramWithFile()
        ' Without language files the program ends its own process: they are installed first.
        repoRoot = ProgramHarness.RepoRoot()
        If Run("lpstat", "-p " & Queue) <> 0 Then
            Run("bash", """" & Path.Combine(repoRoot, "stubs", "printer", "setup-pdf-printer.sh") & """")
        End If
        Assume.That(Run("lpstat", "-p " & Queue), [Is].EqualTo(0), "no printer queue " & Queue)

        ' A clean start: the ini the program ships, so no stored print choices. The program would copy
        ' it and its config from beside its exe, which is the test host here.
        Dim userFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TRENDset")
        iniPath = Path.Combine(userFolder, "TRENDset.ini")
        If Not File.Exists(Path.Combine(userFolder, "TRENDset.exe.config")) Then
            Directory.CreateDirectory(userFolder)
            File.Copy(Path.Combine(repoRoot, "src", "Setup", "TRENDset.exe.config"), Path.Combine(userFolder, "TRENDset.exe.config"))
        End If
        If File.Exists(iniPath) Then
            savedIni = File.ReadAllBytes(iniPath)
        End If
        File.Copy(Path.Combine(repoRoot, "src", "Setup", "TRENDset.ini"), iniPath, True)

        Dim messages As New List(Of String)
        ClickWithDialogs(
            Sub()
                frm = New FrmMain()
                Dim handle As IntPtr = frm.Handle
                GetType(FrmMain).GetMethod("FrmMain_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
                ' What File > Open does once the user has picked the file.
                GetType(FrmMain).GetMethod("OpenFileFromAPath", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {Path.Combine(repoRoot, "tests", "data", "autotrend.csw")})
            End Sub,
            Sub(dialog)
                messages.Add(MessageText(dialog))
                dialog.Close()
            End Sub)
        For Each message As String In messages
            TestContext.Progress.WriteLine("message while opening the file: " & message)
        Next
        Assume.That(devicelog.DeviceModel.getInstance.CurrentDevice, [Is].Not.Null, "the data file did not open")
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgram()
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.LoadingCanceledByUser = True
            frm.Dispose()
        End If
        If savedIni IsNot Nothing Then
            File.WriteAllBytes(iniPath, savedIni)
        ElseIf iniPath IsNot Nothing AndAlso File.Exists(iniPath) Then
            File.Delete(iniPath)
        End If
    End Sub

    Private Shared Function Run(ByVal fileName As String, ByVal args As String, Optional ByRef output As String = Nothing) As Integer
        Dim info As New ProcessStartInfo(fileName, args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using p As Process = Process.Start(info)
            output = p.StandardOutput.ReadToEnd()
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Runs click, which shows modal dialogs. Each dialog that comes up (FrmPrint, a message box) is
    ''' handed to answer once it is visible; answer works it like a user and lets its own buttons
    ''' close it. A dialog still open 20 s later is closed, so the test cannot hang.
    ''' </summary>
    Private Shared Sub ClickWithDialogs(ByVal click As Action, ByVal answer As Action(Of Form))
        Dim seen As New Dictionary(Of Form, DateTime)
        Dim failure As Exception = Nothing
        Dim timer As New Timer()
        timer.Interval = 200
        AddHandler timer.Tick,
            Sub()
                Dim openForms As New List(Of Form)
                For Each openForm As Form In Application.OpenForms
                    openForms.Add(openForm)
                Next
                For Each openForm As Form In openForms
                    If openForm Is frm OrElse Not openForm.Visible OrElse Not openForm.Modal Then Continue For
                    If Not seen.ContainsKey(openForm) Then
                        seen.Add(openForm, DateTime.Now)
                        Dim current As Form = openForm
                        ' Worked after this tick returns, so that the dialogs it opens get ticks too.
                        current.BeginInvoke(New MethodInvoker(
                            Sub()
                                Try
                                    answer(current)
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub))
                    ElseIf DateTime.Now - seen(openForm) > TimeSpan.FromSeconds(20) Then
                        openForm.Close()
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
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in the form's field msgbox_text).</summary>
    Private Shared Function MessageText(ByVal box As Form) As String
        Dim field As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field Is Nothing Then Return box.Text
        Return CStr(field.GetValue(box))
    End Function

    Private Shared Function NewestPdf(ByVal after As DateTime, ByVal waitSeconds As Integer) As String
        ' cups-pdf writes the file once the job has gone through the queue.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(waitSeconds)
        Do
            Dim newest As FileInfo = Nothing
            If Directory.Exists(PdfDir) Then
                For Each f As FileInfo In New DirectoryInfo(PdfDir).GetFiles("*.pdf")
                    If f.LastWriteTime >= after AndAlso f.Length > 0 AndAlso (newest Is Nothing OrElse f.LastWriteTime > newest.LastWriteTime) Then newest = f
                Next
            End If
            Dim jobs As String = Nothing
            Run("lpstat", "-o " & Queue, jobs)
            If newest IsNot Nothing AndAlso jobs.Trim.Length = 0 Then Return newest.FullName
            Threading.Thread.Sleep(500)
        Loop While DateTime.Now < deadline
        Return Nothing
    End Function

    Private Shared Function PdfText(ByVal pdf As String) As String
        Dim text As String = Nothing
        Run("pdftotext", "-layout """ & pdf & """ -", text)
        Return text
    End Function

    Private Shared Function PrintDialogField(Of T)(ByVal dialog As Form, ByVal name As String) As T
        ' Controls (WithEvents) are properties, the others fields.
        Dim member As PropertyInfo = GetType(FrmPrint).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        If member IsNot Nothing Then Return CType(member.GetValue(dialog), T)
        Return CType(GetType(FrmPrint).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), T)
    End Function

    <Test, Order(1)>
    Public Sub Print_AllSectionsOfTheFile_LandInThePdfWithTheDevicesData()
        Dim started As DateTime = DateTime.Now.AddSeconds(-1)
        Dim printer As String = Nothing
        ClickWithDialogs(AddressOf frm.MnuPrint.PerformClick,
            Sub(dialog)
                If TypeOf dialog Is FrmPrint Then
                    Dim choice As ComboBox = PrintDialogField(Of ComboBox)(dialog, "CboPrinterNames")
                    printer = CStr(choice.SelectedItem)
                    ' Every document the dialog offers for this device.
                    For Each box As CheckBox In PrintDialogField(Of CheckBox())(dialog, "ChkBoxList")
                        box.Checked = True
                    Next
                    PrintDialogField(Of Button)(dialog, "BtnOK").PerformClick()
                End If
            End Sub)
        Assert.That(printer, [Is].EqualTo(Queue))

        Dim pdf As String = NewestPdf(started, 30)
        Assert.That(pdf, [Is].Not.Null, "no PDF in " & PdfDir)
        Dim text As String = PdfText(pdf)
        ' The sections, in the program's order, and the data of the device in the file.
        StringAssert.Contains("AT1750-00042", text, "serial number in the page head")
        StringAssert.Contains("Patient Data", text)
        StringAssert.Contains("Device Settings", text)
        StringAssert.Contains("Times and Counters", text)
        StringAssert.Contains("Filter Change Interval", text)
        StringAssert.Contains("Evaluation", text)
        StringAssert.Contains("Recording Period", text)
        StringAssert.Contains("Protocol of the Therapy Calendar", text)
        StringAssert.Contains("Frequency of Central Sleep Apneas", text)

        ' The choices are kept for the next time (ini block 130 is written from them).
        Dim states As Boolean() = CType(GetType(FrmMain).GetField("m_IniData", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), IniData).PrintChkStates
        Assert.That(states, [Is].All.True)
    End Sub

    <Test, Order(2)>
    Public Sub Print_WithNoPrinterInstalled_ShowsTheProgramsMessage()
        Dim printerModel As Printer = CType(GetType(FrmMain).GetField("m_PrinterModel", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), Printer)
        Dim setup As String = """" & Path.Combine(repoRoot, "stubs", "printer", "setup-pdf-printer.sh") & """"
        Dim printers As New List(Of String)
        Dim messages As New List(Of String)
        Dim before As New List(Of String)(Directory.GetFiles(PdfDir))
        Assume.That(Run("bash", setup & " --remove"), [Is].EqualTo(0))
        Try
            ' The printer settings the program has when it starts on a machine without printers.
            printerModel.m_PrintDialog.PrinterSettings = New Drawing.Printing.PrinterSettings()
            ClickWithDialogs(AddressOf frm.TSButtonPrint.PerformClick,
                Sub(dialog)
                    If TypeOf dialog Is FrmPrint Then
                        For Each name As String In PrintDialogField(Of ComboBox)(dialog, "CboPrinterNames").Items
                            printers.Add(name)
                        Next
                        PrintDialogField(Of CheckBox)(dialog, "ChkPatientdata").Checked = True
                        PrintDialogField(Of Button)(dialog, "BtnOK").PerformClick()
                    Else
                        messages.Add(MessageText(dialog))
                        dialog.Close()
                    End If
                End Sub)
        Finally
            Run("bash", setup)
            printerModel.m_PrintDialog.PrinterSettings = New Drawing.Printing.PrinterSettings()
        End Try
        Assert.That(printers, [Is].Empty)
        Assert.That(messages, [Is].EqualTo(New String() {"The Printer is not available."}))
        Threading.Thread.Sleep(3000)
        Assert.That(Directory.GetFiles(PdfDir), [Is].EquivalentTo(before), "no page went anywhere")
    End Sub

    <Test, Order(3)>
    Public Sub Print_DriftTest_FromTheADUDialog_PrintsItsDriftAndDiagram()
        ' The dialog the times and counters view opens at the service level; the readings are what
        ' CalibrationAndTests.PressureValueDetermined reports during the test (measured, set).
        Using aduForm As New FrmADU
            Dim reading As MethodInfo = GetType(FrmADU).GetMethod("OnPressureValueDetermined", BindingFlags.NonPublic Or BindingFlags.Instance)
            reading.Invoke(aduForm, New Object() {4.1F, 4.0F})
            reading.Invoke(aduForm, New Object() {9.8F, 10.0F})
            reading.Invoke(aduForm, New Object() {15.3F, 15.0F})
            Dim started As DateTime = DateTime.Now.AddSeconds(-1)
            Dim messages As New List(Of String)
            Dim printButton As Button = CType(GetType(FrmADU).GetProperty("BtnPrint", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(aduForm), Button)
            aduForm.Show(frm)
            ' As the end of a test run leaves it when there are readings.
            printButton.Enabled = True
            Dim documentsShown As Boolean = True
            ClickWithDialogs(AddressOf printButton.PerformClick,
                Sub(dialog)
                    If TypeOf dialog Is FrmPrint Then
                        documentsShown = PrintDialogField(Of Panel)(dialog, "PnlMiddle").Visible
                        PrintDialogField(Of Button)(dialog, "BtnOK").PerformClick()
                    Else
                        messages.Add(MessageText(dialog))
                        dialog.Close()
                    End If
                End Sub)
            Assert.That(documentsShown, [Is].False, "the print dialog of the drift test lists no documents")
            Assert.That(messages, [Is].Empty)
            Dim pdf As String = NewestPdf(started, 30)
            Assert.That(pdf, [Is].Not.Null, "no PDF in " & PdfDir)
            Dim text As String = PdfText(pdf)
            StringAssert.Contains("ADU Test", text)
            StringAssert.Contains("Max Drift: -0.2/ 0.3 hPa", text)
        End Using
    End Sub

End Class
