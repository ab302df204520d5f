' Loads the user-interface strings of one language file into per-section string arrays on the main
' form, and locates and prepares the ini configuration. ReadIniFile lists the language files found
' under the common application data folder into Languages, copies the ini and exe.config from the
' startup folder into a folder under My Documents when IsIniFileInMyDocumentsDir reports False,
' and then calls OpenIniFile. ReadLanguageFile takes an index into that Languages array, so
' Languages must be filled first. It parses the chosen file section by section, checks minimum
' entry counts, then raises LanguageChanged and refreshes device resources. A missing file ends
' the process outright, while other errors are logged and shown in a message box.
Imports System.IO
Imports log4net
Imports System.Text.RegularExpressions

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the whole file has been parsed, the minimum section sizes hold and
    ''' listeners have been notified; any exception leaves the default False. Number indexes
    ''' Languages, so an index outside that array throws and ends in the Catch below.
    ''' </summary>
    Public Function ReadLanguageFile(ByVal Number As Integer) As Boolean
        Dim Text() As String   'Text aus Language-File (einzelne Zeilen)
        Dim ErrorVar As Boolean
        Dim Start As Integer
        Dim allLines() As String
        Dim Progpath As String

        Try
            '******** Öffnet das angeforderte File zum lesen ********
            Progpath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + Deklarationen.ProgName + "\Languages\"
            If Strings.Right(Progpath, 1) <> "\" Then
                Progpath = Progpath & "\"
            End If
            Progpath += Me.Languages(Number) + ".Asw.Pap"

            ' Without the file there are no strings to show, so the process is killed instead of
            ' going on with empty arrays. The Open below is therefore reached only when the file
            ' exists.
            If Not (System.IO.File.Exists(Progpath)) Then
                log.InfoFormat("error couldn't find language files,  Function ReadLanguageFile(...) {0}", Progpath)
                MsgBox("Error, language file not found. Maybe you installed this software from a network. Please install from a local folder.", MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                Dim runningProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()

                runningProcess.Kill() 'Makes the Program crash.
            End If
            Dim langFile As FileStream = System.IO.File.Open(Progpath, FileMode.Open, FileAccess.Read)
            'Erstellen eines TextReader, um die Datei zu lesen.
            Dim sr As New StreamReader(langFile)
            '******** LESE DIE PARAMETER DES LADE-FILES AUS ********
            Dim i, f As Integer

            'liest die gesamte Datei  Zeilenweise
            Do
                ' The array grows by one slot per read. ReadLine returns Nothing at end of file,
                ' and that Nothing is stored as well, so the last element of Text is always
                ' Nothing and the loop condition tests the element just written.
                ReDim Preserve Text(i)
                Text(i) = sr.ReadLine

                i += 1
            Loop While (Text(i - 1) IsNot Nothing)

            langFile.Close()

            For f = 0 To UBound(Text)
                'Sucht nach Befehlen, welche mit # anfangen: ignoriere!
                If Len(Text(f)) > 0 And InStr(Text(f), "#") <> 1 Then
                    ReDim Preserve allLines(Start)

                    allLines(Start) = Text(f)
                    Start += 1
                End If
            Next

            Dim j As Integer
            Dim result As String
            Dim value As Long
            ' Scans for section headers starting at index 1, so allLines(0) is never matched as a
            ' header. Each section is a header such as [10], then a line holding the entry count
            ' N, then N lines of the form number, whitespace, text. Lines that are not a known
            ' header are passed over.
            For j = 1 To UBound(allLines)
                result = allLines(j)
                Select Case result
                    Case "[10]"      'Menue Items
                        ' CLng throws on a non-numeric count line. Start becomes N - 1, the upper
                        ' bound of the target array, so a count of 16 gives MnuLng(0 To 15). Each
                        ' entry's own number, not its position, picks the slot. parseLine sets -1
                        ' when the number is missing, and that or any number above N - 1 raises an
                        ' index error. Fewer than N lines after the count also throws, by reading
                        ' past the end of allLines.
                        Start = CLng(allLines(j + 1)) - 1  'Anzahl Einträge
                        ReDim MnuLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            ' result is passed both as the line (ByVal, so copied first) and as
                            ' the text output, so afterwards it holds only the text after the
                            ' number.
                            parseLine(result, value, result)
                            MnuLng(value) = result
                        Next f
                        ' Skips the count line and the entries. With the header at j = 5 and N =
                        ' 3, the entries sit at 7, 8 and 9, j becomes 5 + 2 + 2 = 9, and Next
                        ' moves on to 10, the first line after the section. Every case below ends
                        ' with the same jump.
                        j += Start + 2 'für jede neue Kategorie
                    Case "[20]"      'Button Items
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim BtnLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            BtnLng(value) = result
                        Next
                        j += Start + 2
                    Case "[100]"     'Form Device Patient
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim PatLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            PatLng(value) = result
                        Next
                        j += Start + 2
                    Case "[200]"    '[200] Form String Device Box
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim DeviceLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            DeviceLng(value) = result
                        Next
                        j += Start + 2
                    Case "[220]"   '[220] Form String Language Box
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim LngLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            LngLng(value) = result
                        Next
                        j += Start + 2
                    Case "[300]"   '[300] Form String Night Mode Box
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim NightLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            NightLng(value) = result
                        Next
                        j += Start + 2
                    Case "[400]"   '[400] Data Form
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim DataLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            DataLng(value) = result
                        Next
                        j += Start + 2
                    Case "[500]"   '[500] Statistics Form
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim StatLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            StatLng(value) = result
                        Next
                        j += Start + 2
                    Case "[600]"   '[600] Service Form
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim ServiceLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            ServiceLng(value) = result
                        Next
                        j += Start + 2
                    Case "[650]"   '[650] ADU Control
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim ADULng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            ADULng(value) = result
                        Next
                        j += Start + 2
                    Case "[700]"   '[700] Main Form
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim MainLng(Start)
                        For f = 0 To Start
                            ' Unlike the other sections, Main Form entries are stored by position
                            ' without parseLine, so each line is kept verbatim, including any
                            ' leading number.
                            MainLng(f) = allLines(f + j + 2)
                        Next
                        j += Start + 2
                    Case "[750]"   '[750] Print Module
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim PrintLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            PrintLng(value) = result
                        Next
                        j += Start + 2
                    Case "[800]"  '= Ini File  [8xx] ev. für das spätere Aufteilen des Ini File
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim IniLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            IniLng(value) = result
                        Next
                        j += Start + 2
                    Case "[810]"     '= BootUp Device
                        Start = CLng(allLines(j + 1)) - 1
                        ReDim BootLng(Start)
                        For f = 0 To Start
                            result = allLines(f + j + 2)
                            parseLine(result, value, result)
                            BootLng(value) = result
                        Next
                        j += Start + 2
                End Select
            Next
            ' These are the minimum upper bounds the file must reach; BtnLng, for example, needs a
            ' count of at least 5, which gives UBound 4. A section missing from the file leaves
            ' its array as it was before this call, and UBound of an unallocated array throws into
            ' the Catch.
            If UBound(BtnLng) < 4 Then ErrorVar = True
            If UBound(LngLng) < 9 Then ErrorVar = True
            If UBound(NightLng) < 18 Then ErrorVar = True
            If UBound(MnuLng) < 15 Then ErrorVar = True
            If UBound(PrintLng) < 14 Then ErrorVar = True
            If UBound(IniLng) < 32 Then ErrorVar = True
            If UBound(BootLng) < 28 Then ErrorVar = True
            ' End terminates the application at once, so an outdated file never reaches the event
            ' below.
            If ErrorVar = True Then
                MsgBox("The language file isn't the right version. Please change it.", MsgBoxStyle.OkOnly, Deklarationen.ProgName)
                End
            End If

            ' Raised only after every section has been filled, so handlers read the new strings.
            ' The resource update runs after the handlers.
            RaiseEvent LanguageChanged() ' Informiert Formen, dass sich die Sprache geändert hat.

            'update languages of resources
            devicelog.DeviceModel.getInstance().Updater.updateResources()
            ReadLanguageFile = True

        Catch ex As Exception
            ' Any failure ends here, whether from a bad index or count or from an unreadable file.
            ' Sections parsed before the error keep their new contents, so the strings can be left
            ' partly replaced.
            log.InfoFormat("error couldn't find language files,  Function catched in ReadLanguageFile(...)" + ex.ToString() + "searched in ProgPath: {0}", Progpath)
            MsgBox("Error while reading language file. Please contact the service.", MsgBoxStyle.Exclamation, Deklarationen.ProgName)
            If Debugvar = True Then
                ErrorMessage("ReadLanguageFile, " + ex.ToString(), "FrmMain.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Splits one entry such as "12   Save file" into number 12 and text "Save file". The regex
    ''' matches the leading digits plus the whitespace after them. That match's length is cut off,
    ''' and the rest is trimmed to give the text. When the line does not start with digits and
    ''' whitespace, the match is empty and the whole trimmed line becomes the text. Integer.Parse
    ''' then fails on the empty string, so number stays -1. Digits too large for an Integer also
    ''' leave -1.
    ''' </summary>
    Private Sub parseLine(ByVal line As String, ByRef number As Integer, ByRef text As String)
        ' line enshould look like: "1 some text"
        ' seperate the number from the text
        Dim regex As New Regex("^\d+\s+") ' 1 or more numbers followed by 1 or more spaces
        Dim substring As String = regex.Match(line).Groups(0).ToString()
        text = line.Substring(substring.Length).Trim()
        number = -1
        Try
            number = Integer.Parse(substring.Trim())
        Catch e As Exception
            ' don't care
        End Try
    End Sub

    ''' <summary>
    ''' Fills Languages with the base name of every *.Asw.Pap file and places an ini copy under My
    ''' Documents when needed, then runs OpenIniFile. No return type is declared and no result is
    ''' assigned, so callers receive Nothing.
    ''' </summary>
    Public Overloads Function ReadIniFile()
        Dim Progpath_ini As String

        Try
            '********************************************************
            '************* Liest die Language Files *****************
            '********************************************************
            Progpath_ini = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + Deklarationen.ProgName + "\Languages\"

            If Strings.Right(Progpath_ini, 1) <> "\" Then
                Progpath_ini = Progpath_ini & "\"
            End If

            Dim dir As New DirectoryInfo(Progpath_ini)
            Dim fi As FileInfo()
            If dir.Exists Then
                ' GetFiles returns an empty array when nothing matches, giving Languages(0 To -1),
                ' and ReadLanguageFile then fails on any index. The name up to the first dot
                ' becomes the language name: in "English.Asw.Pap" the dot is at position 8, so
                ' Left keeps the 7 characters "English".
                fi = dir.GetFiles("*.Asw.Pap")
                ReDim Languages(0 To fi.GetLength(0) - 1)
                For n As Integer = 0 To fi.GetLength(0) - 1
                    Dim FileName As String = fi(n).Name
                    Dim point As Integer
                    point = InStr(FileName, ".", CompareMethod.Text)
                    Languages(n) = Strings.Left(FileName, point - 1)
                Next
            Else
                ' A missing Languages folder is fatal: the error is reported and the process is
                ' killed.
                ErrorMessage("error, can't read the Language Files", "FrmMain.vb")
                log.Error("error couldn't find Language Files, in Function ReadIniFile()  ProgPath: " + Progpath_ini)
                Dim runningProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()

                runningProcess.Kill() 'Makes the Program crash.
            End If
            '********************************************************
            Progpath_ini = System.Windows.Forms.Application.StartupPath

            If Strings.Right(Progpath_ini, 1) <> "\" Then
                Progpath_ini = Progpath_ini & "\"
            End If

            Progpath_ini = Progpath_ini & ProgName & ".ini"

            '********** überprüft ob das File auf dieser HD auch vorhanden ist **********
            If IsIniFileInMyDocumentsDir() = False Then
                If System.IO.File.Exists(Progpath_ini) Then

                    Dim Progpath_Config2 As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    Progpath_Config2 = Progpath_Config2 & "\" + ProgName

                    ' CreateDirectory does nothing if the folder already exists, and Copy with
                    ' True overwrites an existing file of the same name.
                    Directory.CreateDirectory(Progpath_Config2)
                    log.InfoFormat("ini-File was not found, new directory created,  Function ReadIniFile()  ProgPath: {0}", Progpath_Config2)
                    System.IO.File.Copy(Progpath_ini, Progpath_Config2 + "\" + ProgName + ".ini", True)
                    log.InfoFormat("ini File copyed from ProgPath: {0}   to ProgPath: {1} done in Function ReadIniFile()", Progpath_ini, Progpath_Config2)
                    'Exe Config File
                    Progpath_ini = System.Windows.Forms.Application.StartupPath

                    If Strings.Right(Progpath_ini, 1) <> "\" Then
                        Progpath_ini = Progpath_ini & "\"
                    End If

                    ' Unlike a missing ini, a missing exe.config is reported but does not stop
                    ' startup.
                    Progpath_ini = Progpath_ini & ProgName & ".exe.config"
                    If System.IO.File.Exists(Progpath_ini) Then
                        System.IO.File.Copy(Progpath_ini, Progpath_Config2 + "\" + ProgName + ".exe.config", True)
                        log.InfoFormat("exe.config File copyed from ProgPath: {0}   to ProgPath: {1} done in Function ReadIniFile()", Progpath_ini, Progpath_Config2)
                    Else
                        log.Error("error couldn't find Log4Net Config File,  Function ReadIniFile()  ProgPath: {0}" + Progpath_ini)
                        MsgBox("Error while reading Log4Net Config File in method ReadIniFile,   FrmMain.vb", MsgBoxStyle.Exclamation, ProgName)
                    End If
                Else
                    ' Without a startup ini there is nothing to copy, so the process is killed.
                    log.Error("error couldn't find INI Files,  Function ReadIniFile()  ProgPath: {0}" + Progpath_ini)
                    MsgBox("Error while reading Ini File in method ReadIniFile,   FrmMain.vb", MsgBoxStyle.Exclamation, ProgName)
                    Dim runningProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()

                    runningProcess.Kill() 'Makes the Program crash.
                End If
            End If

            ' Runs after any copying above, whether or not a copy was made.
            OpenIniFile()
        Catch ex As Exception
            ' An exception raised before OpenIniFile, such as a failed directory creation or copy,
            ' skips OpenIniFile entirely.
            log.Error("error while accessing File catched in method ReadIniFile  " + ex.ToString + " searched in ProgPath: " + Progpath_ini, ex)
            MsgBox("Error while accessing File in method ReadIniFile,   FrmMain.vb", MsgBoxStyle.Exclamation, ProgName)
        End Try
    End Function

End Class
