' Stores the form's settings in a binary INI file made of tagged blocks, and writes received
' device data into a device file made of blocks. OpenIniFile reads Personal\ProgName\ProgName.ini
' block by block into shared fields: language, service mode, units, event limit, graph selections
' and main-form bounds. When the trailing checksum does not match, it calls WriteIniFile, which
' rewrites every block from those same fields. Reader and writer must therefore agree on block
' ids, block order, space terminators and what goes into the checksum sum. SaveFile patches the
' property block, builds a default data block when none was received, writes five blocks through
' writeDataBlock and passes their byte layouts on for a checksum.
Option Explicit On

Imports log4net
Imports System.IO
Imports ObdeRa.Iface
Imports ObdeRa.common
Imports de.quateno.Util
Imports ObdeRa.devicelog

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    '----------- private variables ------------------------------------------------------


    '----------- public variables -------------------------------------------------------
    'Container for language dll
    'Counter for language selection
    ' Container for button labels
    ' Container for label/text labels and Messagebox

    ' Array to remember PrintChk.State if user choose to deactivate
    ' Array to remember APCchk.State if user choose to deactivate
    ' Array to remember TherapyChk.State if user choose to deactivate
    ' Array to remember StatisticChk.State if user choose to deactivate


    'For possible Modes
#Region "Logger"
#End Region


    'Read loadExchangeFlags from INI-File for possible Modes 
    'changes may be necessary due to changing modes!
    Public Sub OpenIniFile()
        Dim IniPath As String
        Dim SwitchToFactory As Boolean = False
        Dim Checksum As Byte
        Dim FileHandle As FileStream
        Dim FileReader As BinaryReader

        Dim ival As Int16
        Dim i As Integer
        Dim BlockId As Byte
        Dim CalculatedCheckSum As Integer
        Dim DataByte As Byte
        Dim tmpStr As String
        Dim Iterator As Integer
        ' load Default Language
        Dim LngName As String = "English"

        Try

            ' These are the starting sizes for the flag arrays. A block with no value bytes leaves
            ' its array at this length with every entry 0. WriteIniFile writes StatisticCheck and
            ' TherapyCheck back at whatever length they end up with.
            ReDim PrintCheck(15)
            ReDim StatisticCheck(7)
            ReDim TherapyCheck(1)
            ' Block 145 may hold no value bytes (written while the APC filters were never set); the
            ' four APC flags then read as unset instead of failing on an empty array.
            ReDim APCCheck(3)

            ' English is selected first so that CurrentLanguage has a value when the file is
            ' missing or has no block 100. If English is not in Languages, CurrentLanguage keeps
            ' its previous value.
            For Iterator = 0 To UBound(Languages)
                If StrComp(LngName, Languages(Iterator), vbTextCompare) = 0 Then
                    CurrentLanguage = Iterator
                    Exit For
                End If
            Next

            ' ugly hack, concat pathanme later without '\'
            IniPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & ProgName & "\"
            If Microsoft.VisualBasic.Right(IniPath, 1) <> "\" Then IniPath = IniPath & "\"
            IniPath = IniPath & ProgName & ".ini"
            Try
                ' File.Open with FileMode.Open throws FileNotFoundException or
                ' DirectoryNotFoundException when the file or folder is missing. Both are
                ' IOExceptions, so control goes to the defaults below.
                FileHandle = File.Open(IniPath, FileMode.Open)

            Catch exc As IOException
                log.InfoFormat("error while searching File catched in Function OpenIniFile()  " & exc.ToString() & " searched in ProgPath: {0}", IniPath)
                ' An empty file is created and closed, and the defaults are set in memory only. If
                ' nothing writes the file before the next OpenIniFile, the first ReadByte there
                ' hits end of stream and the outer Catch logs it. If the folder itself is missing,
                ' File.Create throws and the outer Catch logs that instead.
                FileHandle = File.Create(IniPath, 3)
                ServiceMode = 0
                EventLimit = 0
                'load default settings
                TherapyCheck(0) = 1
                TherapyCheck(1) = 1
                StatisticCheck(0) = 1
                StatisticCheck(6) = 1
                FileHandle.Close()
                Exit Sub
            End Try

            FileReader = New BinaryReader(FileHandle)

            ' Blockparser
            '-------------
            CalculatedCheckSum = 0
            ' Each block is a one-byte id followed by its values, and every byte read, ids
            ' included, is added to CalculatedCheckSum. An id with no Case is summed, and the byte
            ' after it is then read as the next id. A file that ends before block 200 makes
            ' ReadByte throw EndOfStreamException; the outer Catch logs it, and the blocks already
            ' applied stay in effect.
            Do
                BlockId = FileReader.ReadByte
                CalculatedCheckSum += BlockId

                Select Case BlockId

                    Case 100
                        ' Last Language
                        tmpStr = ""
                        ' Characters are read up to and including a space, so a language name
                        ' cannot itself contain one. ChrW of a byte and AscW back give the same
                        ' value from 0 to 255, matching what WriteIniFile summed. Example:
                        ' "English " adds 69+110+103+108+105+115+104+32 = 746.
                        Do
                            tmpStr = tmpStr & ChrW(FileReader.ReadByte)
                            CalculatedCheckSum += AscW(Microsoft.VisualBasic.Right(tmpStr, 1))
                        Loop Until Microsoft.VisualBasic.Right(tmpStr, 1) = " "
                        tmpStr = Trim(tmpStr)
                        ' An unknown name leaves the English choice, or the earlier one, in place.
                        For Iterator = 0 To UBound(Languages)
                            If StrComp(tmpStr, Languages(Iterator), vbTextCompare) = 0 Then
                                CurrentLanguage = Iterator
                                Exit For
                            End If
                        Next


                    Case CONST_INTERN : ' Mode. Intern   105
                        ' Every non-space byte overwrites ServiceMode, so when there are several
                        ' value bytes the last one wins. With none, ServiceMode keeps its earlier
                        ' value.
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then ServiceMode = CInt(DataByte)

                        Loop Until DataByte = 32
                        ' Mode 2 selects the INTERN therapy-time filter; every other mode, 0
                        ' included, selects NORMAL.
                        If ServiceMode = 2 Then
                            DeviceLogs.TherapyTimeFilter = EnumTherapyTimeFilter.INTERN
                        Else
                            DeviceLogs.TherapyTimeFilter = EnumTherapyTimeFilter.NORMAL
                        End If
                        ' This line only ever sets ServiceAuto to True, so a stored mode of 0
                        ' leaves ServiceAuto as it was before the call.
                        If ServiceMode <> 0 Then ServiceAuto = True
                    Case 110 : ' Property E-Mail gives also the Recipient for alarm Mail
                        '----------------------------------------
                        tmpStr = ""
                        ' The value string is read and summed so that the checksum and the
                        ' position of the next block id stay correct. The text itself is not
                        ' stored anywhere.
                        Do
                            tmpStr = tmpStr & ChrW(FileReader.ReadByte)
                            CalculatedCheckSum += AscW(Microsoft.VisualBasic.Right(tmpStr, 1))
                        Loop Until Microsoft.VisualBasic.Right(tmpStr, 1) = " "
                        tmpStr = Trim(tmpStr)
                        If tmpStr = "" Then
                        Else
                        End If
                    Case 115 ' Property Unit Weights ( if is inch or pounds or kg )
                        '----------------------------------------
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            ' The last non-space byte wins. When the patient form exists,
                            ' WriteIniFile stores 1 here if prFrmPatient.RBtnLb is checked and 0
                            ' otherwise.
                            If DataByte <> 32 Then UnitWeight = DataByte
                        Loop Until DataByte = 32
                    Case 120 ' Property Unit Height ( if is foot or cm ) for Patient entered al Value
                        '----------------------------------------
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then UnitHeight = DataByte
                        Loop Until DataByte = 32
                    Case 125
                        ' restriction max events follo time
                        '----------------------------------------
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then EventLimit = DataByte
                        Loop Until DataByte = 32
                        ' update Form and method variables
                        If EventLimit = 10 Then
                            ' Only the value 10 turns on the TenSeconds event filter. Any other
                            ' stored value, for example 5, is reset to 0 and the filter set to
                            ' None, so WriteIniFile later writes 0. If the block had no value
                            ' byte, the old EventLimit is what gets tested.
                            DeviceLogs.EventFilterMode = EnumEventTimeFilter.TenSeconds
                        Else
                            EventLimit = 0
                            DeviceLogs.EventFilterMode = EnumEventTimeFilter.None
                        End If

                    Case 130 ' graphics available
                        '-------------------------------
                        i = 0
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then
                                ' ReDim Preserve sets the length to i+1 for each value byte, so
                                ' after the loop PrintCheck has exactly as many entries as bytes
                                ' read; 12 bytes, for example, shrink the 16-entry default to 12.
                                ' With no bytes it stays at 16 zeros. A flag value of 32 cannot be
                                ' stored because 32 ends the block.
                                ReDim Preserve PrintCheck(i)
                                PrintCheck(i) = CInt(DataByte)
                                i += 1
                            End If
                        Loop Until DataByte = 32
                        ' convert selection Byte to selection boolean
                        Dim tmpWerte(PrintCheck.Length - 1) As Boolean
                        ' Any nonzero byte means checked. The booleans go to
                        ' m_IniData.PrintChkStates, which WriteIniFile writes back as 0/1 bytes.
                        For i = 0 To PrintCheck.Length - 1
                            If PrintCheck(i) = 0 Then
                                tmpWerte(i) = False
                            Else
                                tmpWerte(i) = True
                            End If
                        Next
                        m_IniData.PrintChkStates = tmpWerte


                    Case 135
                        ' Statistic graphics available
                        '-------------------------------
                        i = 0
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then
                                ' These grow the same way as PrintCheck but are kept as integers
                                ' and written back with CByte. Each value must therefore stay
                                ' within 0 to 255 and must not be 32, the terminator.
                                ReDim Preserve StatisticCheck(i)
                                StatisticCheck(i) = CInt(DataByte)
                                i += 1
                            End If
                        Loop Until DataByte = 32

                    Case 140
                        ' Therapy graphic available
                        '------------------------------
                        i = 0
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then
                                ' Same growth as above. With no value bytes, both TherapyCheck
                                ' entries stay 0.
                                ReDim Preserve TherapyCheck(i)
                                TherapyCheck(i) = CInt(DataByte)
                                i += 1
                            End If
                        Loop Until DataByte = 32
                    Case 145
                        ' APCgraph available
                        '--------------------------------
                        i = 0
                        Do
                            DataByte = FileReader.ReadByte
                            CalculatedCheckSum += DataByte
                            If DataByte <> 32 Then
                                ReDim Preserve APCCheck(i)
                                APCCheck(i) = CInt(DataByte)
                                i += 1
                            End If
                        Loop Until DataByte = 32

                        ' convert selection Byte to selection boolean
                        Dim tmpWerte(APCCheck.Length - 1) As Boolean
                        ' APCCheck is converted like PrintCheck into m_IniData.APCchkStates. With
                        ' no value bytes that gives four False entries.
                        For i = 0 To APCCheck.Length - 1
                            If APCCheck(i) = 0 Then
                                tmpWerte(i) = False
                            Else
                                tmpWerte(i) = True
                            End If
                        Next
                        m_IniData.APCchkStates = tmpWerte

                    Case 150
                        ' Default Mainform Location and Size
                        '----------------------------------------
                        ival = FileReader.ReadInt16
                        ' Each value is read as the signed little-endian Int16 that BinaryWriter
                        ' writes, so a corner above or left of the screen (-1) comes back as
                        ' written. The whole value is summed, as the writer sums it: X = 300
                        ' (bytes 44, 1) adds 300, and 300 mod 256 = 44.
                        CalculatedCheckSum += ival
                        FrmParaLocation.X = ival
                        ival = FileReader.ReadInt16
                        CalculatedCheckSum += ival
                        FrmParaLocation.Y = ival

                        ' Width and Height follow X and Y with no terminator byte, so this block
                        ' always has exactly 8 value bytes.
                        ival = FileReader.ReadInt16
                        CalculatedCheckSum += ival
                        FrmParaSize.Width = ival
                        ival = FileReader.ReadInt16
                        CalculatedCheckSum += ival
                        FrmParaSize.Height = ival

                    Case 200
                        ' Checksum
                        '----------------------------------------
                        Checksum = FileReader.ReadByte
                        ' The block id 200 has already been added, matching WriteIniFile, which
                        ' adds 200 before taking the remainder. Example: a running sum of 5000
                        ' gives 5000 mod 256 = 136, which must equal the stored byte.
                        CalculatedCheckSum = CalculatedCheckSum Mod 256
                        If Checksum <> CalculatedCheckSum Then SwitchToFactory = True
                End Select

            Loop Until BlockId = 200

            FileHandle.Close()
            ' On a mismatch the file is closed first and then rewritten from the current fields.
            ' Those fields already hold every block parsed before the checksum.
            If SwitchToFactory Then WriteIniFile()
        Catch exc As Exception
            ' Any other failure lands here, including end of stream and exceptions that
            ' WriteIniFile does not catch. It is logged and the method returns normally.
            log.Error("error while accessing INI-File catched in Function OpenIniFile()   searched in ProgPath: {0}" & IniPath, exc)
        End Try
    End Sub

    'Sub IniFile writing
    '--------------------------------------------------------------------------------------
    'read actual settings from Form and write to INI-Filedirectly at Progam Exit
    'changes may be necessary due to changing modes!
    Public Function WriteIniFile()
        Dim Checksum As Byte
        Dim FileHandle As FileStream
        Dim FileWriter As BinaryWriter
        Dim ival As Int16
        Dim i As Integer

        Dim CalculatedCheckSum As Integer
        Dim DataByte As Byte

        ' First Delete the old file
        '----------------------------
        Dim IniPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & ProgName & "\"

        If Microsoft.VisualBasic.Right(IniPath, 1) <> "\" Then IniPath = IniPath & "\"
        IniPath = IniPath & ProgName & ".ini"
        Dim DataChar As Char
        Dim StrBuffer As String
        Dim ii As Integer
        Try
            ' File.OpenWrite does not truncate an existing file, so the old file is deleted first.
            ' Otherwise a shorter new file would keep stale bytes after its checksum.
            If File.Exists(IniPath) Then
                File.Delete(IniPath)
            End If
            ' Open File. Create Binary Writer
            '---------------------------------
            FileHandle = File.OpenWrite(IniPath)
            FileWriter = New BinaryWriter(FileHandle)


            ' Block 0  some Locations
            '--------------------------------
            ' Last selected Language
            '-------------------------------
            Checksum = 100
            ' Blocks are written in the order 100, CONST_INTERN, 110, 115, 120, 125, 130, 135,
            ' 140, 145, 150, 200. Each id and each value byte is added to CalculatedCheckSum as it
            ' is written, and every value list except block 150 ends with a space.
            FileWriter.Write(Checksum)
            CalculatedCheckSum = Checksum
            StrBuffer = Languages(CurrentLanguage)
            If Languages IsNot Nothing Then
                ' Each character is written as one raw byte, and CByte throws for a character code
                ' above 255. Language names must therefore stay within that range and contain no
                ' space, which OpenIniFile treats as the end of the name.
                For ii = 0 To Languages(CurrentLanguage).Length - 1
                    DataByte = CByte(AscW(Microsoft.VisualBasic.Left(StrBuffer, 1)))

                    StrBuffer = Microsoft.VisualBasic.Right(StrBuffer, StrBuffer.Length - 1)

                    CalculatedCheckSum = CalculatedCheckSum + DataByte
                    FileWriter.Write(DataByte)
                Next
            End If

            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            ' BinaryWriter.Write(Char) encodes with its default UTF-8 encoding, which writes a
            ' space as the single byte 32 that OpenIniFile looks for.
            FileWriter.Write(DataChar)
            ' Last selected Mode
            '---------------------------------
            Checksum = CONST_INTERN
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            ' Without ServiceAuto the stored mode is 0, so the next OpenIniFile does not set
            ' ServiceAuto and picks the NORMAL filter.
            If ServiceAuto = True Then
                DataByte = CByte(ServiceMode)
            Else
                DataByte = 0
            End If
            CalculatedCheckSum = CalculatedCheckSum + DataByte
            FileWriter.Write(DataByte)
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)
            '--------------------------------------
            Checksum = 110
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum

            '  changes  activate Only
            '-------------------------------------
            Dim tmpStr = "0"
            ' Block 110 always holds the single character 0 (byte 48), followed by a space.
            StrBuffer = tmpStr
            For ii = 0 To tmpStr.Length - 1
                DataByte = CByte(AscW(Microsoft.VisualBasic.Left(StrBuffer, 1)))
                StrBuffer = Microsoft.VisualBasic.Right(StrBuffer, StrBuffer.Length - 1)
                CalculatedCheckSum = CalculatedCheckSum + DataByte
                FileWriter.Write(DataByte)
            Next

            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)

            ' Unit
            '--------------------------------
            Checksum = 115
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            ' Without the patient form, the value loaded by OpenIniFile is written back unchanged.
            ' CByte throws if UnitWeight, or UnitHeight below, is outside 0 to 255.
            If prFrmPatient Is Nothing Then
                DataByte = CByte(UnitWeight)
            Else
                If prFrmPatient.RBtnLb.Checked Then
                    DataByte = 1
                Else
                    DataByte = 0
                End If
            End If

            CalculatedCheckSum = CalculatedCheckSum + DataByte
            FileWriter.Write(DataByte)
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)
            '--------------------------------------------
            Checksum = 120
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            If prFrmPatient Is Nothing Then
                DataByte = CByte(UnitHeight)
            Else
                If prFrmPatient.RBtnIn.Checked Then
                    DataByte = 1
                Else
                    DataByte = 0
                End If
            End If
            CalculatedCheckSum = CalculatedCheckSum + DataByte
            FileWriter.Write(DataByte)
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)
            ' Events
            '--------------------------------
            Checksum = 125
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            ' CByte throws for values outside 0 to 255; after reading block 125, OpenIniFile
            ' leaves only 0 or 10 here. With EventLimit 10, this block adds 125+10+32 = 167 to the
            ' sum.
            DataByte = CByte(EventLimit)
            CalculatedCheckSum = CalculatedCheckSum + DataByte
            FileWriter.Write(DataByte)
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)

            ' selected available graphics
            Checksum = 130
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            ' convert selection boolean to selection Byte
            If (m_IniData.PrintChkStates IsNot Nothing) Then
                ' Convert.ToInt32 turns True into 1 and False into 0. A Nothing array writes no
                ' value bytes, and OpenIniFile then keeps its 16 default zeros.
                For i = 0 To CInt(m_IniData.PrintChkStates.Length - 1)
                    DataByte = CByte(Convert.ToInt32(m_IniData.PrintChkStates(i)))
                    CalculatedCheckSum = CalculatedCheckSum + DataByte
                    FileWriter.Write(DataByte)
                Next
            End If
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)

            ' selected available Statisticgraphics
            Checksum = 135
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            If (StatisticCheck IsNot Nothing) Then
                ' These are written as the raw integers OpenIniFile read. A value outside 0 to 255
                ' makes CByte throw OverflowException, which the IOException handler below does
                ' not catch, so it goes to the caller.
                For i = 0 To UBound(StatisticCheck)
                    DataByte = CByte(StatisticCheck(i))
                    CalculatedCheckSum = CalculatedCheckSum + DataByte
                    FileWriter.Write(DataByte)
                Next
            End If
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)

            ' selected available Therapygraphics
            Checksum = 140
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            If (TherapyCheck IsNot Nothing) Then
                For i = 0 To UBound(TherapyCheck)
                    DataByte = CByte(TherapyCheck(i))
                    CalculatedCheckSum = CalculatedCheckSum + DataByte
                    FileWriter.Write(DataByte)
                Next
            End If
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)

            ' selected available APCgraphics
            Checksum = 145
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            If (m_IniData.APCchkStates IsNot Nothing) Then
                For i = 0 To CInt(m_IniData.APCchkStates.Length - 1)
                    DataByte = CByte(Convert.ToInt32(m_IniData.APCchkStates(i)))
                    CalculatedCheckSum = CalculatedCheckSum + DataByte
                    FileWriter.Write(DataByte)
                Next
            End If
            DataChar = CChar(" ")
            CalculatedCheckSum = CalculatedCheckSum + AscW(DataChar)
            FileWriter.Write(DataChar)

            ' Main Form location
            '--------------------------------
            Checksum = 150
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            ' CType to Int16 throws OverflowException outside -32768 to 32767. Negative
            ' coordinates are summed as negative numbers, which is how OpenIniFile sums them when
            ' reading them back.
            ival = CType(FrmParaLocation.X, Int16)
            CalculatedCheckSum = CalculatedCheckSum + ival
            FileWriter.Write(ival)
            ival = CType(FrmParaLocation.Y, Int16)
            CalculatedCheckSum = CalculatedCheckSum + ival
            FileWriter.Write(ival)

            ival = CType(FrmParaSize.Width, Int16)
            CalculatedCheckSum = CalculatedCheckSum + ival
            FileWriter.Write(ival)
            ival = CType(FrmParaSize.Height, Int16)
            CalculatedCheckSum = CalculatedCheckSum + ival
            FileWriter.Write(ival)

            ' Set checksum
            '-------------------------------------
            Checksum = 200
            FileWriter.Write(Checksum)
            CalculatedCheckSum = CalculatedCheckSum + Checksum
            ' The remainder is taken after adding the id 200, as OpenIniFile expects. Example: a
            ' sum of 5000 is written as 136.
            Checksum = CByte(CalculatedCheckSum Mod 256)
            FileWriter.Write(Checksum)

        Catch exc As IOException
            ' Only IOExceptions are caught here. Other exceptions, such as OverflowException from
            ' CByte or CType, reach the caller after Finally runs.
            log.Error("error while accessing File catched in method WriteIniFile  " & exc.ToString() & " searched in ProgPath: {0}")
        Finally
            ' Memory  and resourcen cleanup
            '-------------------------------------
            If Not FileHandle Is Nothing Then
                ' FileHandle is still Nothing if Delete or OpenWrite failed, hence the check.
                ' Closing the FileStream flushes its buffer and releases the file whether or not
                ' the writes succeeded.
                FileHandle.Close()
            End If
        End Try

    End Function


    'Writing received Device-Info into device file
    Private Function SaveFile(ByVal FilePath As String, ByVal FileBlocks As ArrayList) As Boolean
        Dim _result As Boolean = False
        Dim filestream As FileStream = Nothing
        Dim writer As BinaryWriter
        Try
            Dim msg As String = ObdeRa.common.ResourceTools.getResourceString(IniLng, 13, "File")
            Dim detail As String = ObdeRa.common.ResourceTools.getResourceString(IniLng, 63, "Saving data file")

            Dim ButtonCaption As String = ObdeRa.common.ResourceTools.getResourceString(BtnLng, 3, "Cancel")
            ' There are six progress steps: one raised before any writing and one after each of
            ' the five blocks.
            Dim Maximum As Integer = 6
            Dim loadfromFile As Boolean = False
            RaiseEvent SetProgressView(msg, detail, Maximum, ButtonCaption, loadfromFile)
            RaiseEvent ShowProgressView()
            RaiseEvent RaiseProgressBar()

            ' FileBlocks must hold at least five byte arrays in this order. A missing entry or
            ' wrong type throws, is logged below, and the function returns False.
            Dim infodata As Byte() = CType(FileBlocks(0), Byte())
            Dim datas As Byte() = CType(FileBlocks(1), Byte())
            Dim errordatas As Byte() = CType(FileBlocks(2), Byte())
            Dim operatingdatas As Byte() = CType(FileBlocks(3), Byte())
            Dim settingsdatas As Byte() = CType(FileBlocks(4), Byte())



            filestream = File.Create(FilePath)
            writer = New BinaryWriter(filestream)

            ' Properties
            '----------------------------------------------------------------------------------------------------------------
            'writing length of Properties:  108 
            'writing each Property   Value:  21  ==>  211
            'writing checksum:   211  mod  256  =  211

            'write Property Object Length 
            If infodata(0) <> 3 Then
                ' When the first byte is not 3, the first three bytes are replaced by the
                ' little-endian bytes of 5, namely 5, 0, 0, so infodata(0) becomes 5.
                Dim tmpBytes As Byte() = BitConverter.GetBytes(5)
                Array.Copy(tmpBytes, infodata, 3)
            End If
            ' CType of the string "0" to Byte parses it as a number, so byte 4 becomes 0, not the
            ' character code 48.
            infodata(4) = CType("0", Byte)

            Dim version As String = GetProductVersion()

            Dim positions() As String = version.Split(CType(".", Char))
            ' The version string needs at least three dot-separated numeric parts. Example: 2.3.15
            ' gives 2*1000 + 3*100 + 15 = 2315, copied as four little-endian bytes to indexes 5 to
            ' 8. That copy needs infodata to hold at least 9 bytes.
            Dim tmp As Integer = CType(positions(0), Integer) * 1000 + CType(positions(1), Integer) * 100 + CType(positions(2), Integer)
            Dim TmpBytes2 As Byte() = BitConverter.GetBytes(tmp)
            TmpBytes2.CopyTo(infodata, 5)

            ' The protocol version becomes a two-byte Int16 at indexes 9 and 10. The array is
            ' first grown to 11 bytes if it is shorter, keeping its content.
            Dim tmpBytes3 As Byte() = BitConverter.GetBytes(Convert.ToInt16(DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion))
            If (infodata.Length < 11) Then ReDim Preserve infodata(10)
            tmpBytes3.CopyTo(infodata, 9)

            If datas Is Nothing Then
                ' With no data block received, a 64-byte block is built: ID bytes from offset 0,
                ' the software version times 1000 as three bytes at 29 to 31 (1.25 gives 1250),
                ' and the serial number at 32 to 47.
                ReDim datas(63)
                Dim conversionbuff As Byte() = ByteTools.getBytes(Convert.ToInt32(DeviceModel.getInstance().CurrentDevice.SoftwareVersion * 1000F), 3)
                datas(29) = conversionbuff(0)
                datas(30) = conversionbuff(1)
                datas(31) = conversionbuff(2)
                Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
                Dim id As Byte() = encoding.GetBytes(DeviceModel.getInstance().CurrentDevice.ID)
                Array.Copy(id, datas, id.Length)
                Dim servicenumber As Byte() = encoding.GetBytes(DeviceModel.getInstance().CurrentDevice.SerialNumber.ToString())
                ' ReDim Preserve pads the serial number with zero bytes or cuts it to exactly 16
                ' bytes, so the 16-byte copy always has enough source bytes.
                ReDim Preserve servicenumber(15)
                Array.Copy(servicenumber, 0, datas, 32, 16)
            End If


            ' Blocks are written in the order 108, 109, 110, 111, 100. An empty or Nothing array
            ' writes nothing and puts Nothing into the list passed on below.
            Dim propertiesView As Byte() = writeDataBlock(writer, 108, infodata)
            RaiseEvent RaiseProgressBar()
            Dim dataBytes As Byte() = writeDataBlock(writer, 109, datas)
            RaiseEvent RaiseProgressBar()
            Dim errDataBytes As Byte() = writeDataBlock(writer, 110, errordatas)
            RaiseEvent RaiseProgressBar()
            Dim operatingDataBytes As Byte() = writeDataBlock(writer, 111, operatingdatas)
            RaiseEvent RaiseProgressBar()
            Dim settingsDataBytes As Byte() = writeDataBlock(writer, 100, settingsdatas)
            RaiseEvent RaiseProgressBar()

            ' The stream is closed before the path is handed to getAndWriteChecksum, so all block
            ' bytes are in the file by then. The five layouts go with it, in write order.
            If Not filestream Is Nothing Then filestream.Close()
            Dim updatedContentVector As New ArrayList
            updatedContentVector.Add(propertiesView)
            updatedContentVector.Add(dataBytes)
            updatedContentVector.Add(errDataBytes)
            updatedContentVector.Add(operatingDataBytes)
            updatedContentVector.Add(settingsDataBytes)
            m_deviceFileData.getAndWriteChecksum(FilePath, updatedContentVector)
            _result = True
        Catch exception As Exception
            ' Any failure is logged with the path and the function returns False. Either way, the
            ' progress view is closed in Finally.
            log.ErrorFormat("error while save device data to file: {0}, err: {1}, stack: {2}", FilePath, exception.Message, exception.StackTrace)
        Finally
            RaiseEvent CloseProgressView()
        End Try
        Return _result
    End Function


    ''' <summary>
    ''' Writes one block as a two-byte little-endian Int16 id, a four-byte Int32 length and the
    ''' data, and returns the same layout as an array. Example: id 109 with 64 bytes writes 6D 00,
    ''' then 40 00 00 00, then the 64 bytes, 70 bytes in all. A Nothing or empty array writes
    ''' nothing and returns Nothing.
    ''' </summary>
    Private Function writeDataBlock(ByVal filewriter As BinaryWriter, ByVal Identifyer As Int16, ByVal memory As Byte()) As Byte()
        Dim RowViewContainer As Byte()
        If (Not memory Is Nothing) Then
            If (memory.Length > 0) Then
                filewriter.Write(Identifyer)
                filewriter.Write(memory.Length)
                filewriter.Write(memory)
                Dim tmpLength As Integer = 0
                ' ReDim with upper bound Length + 6 gives Length + 7 elements: 2 id bytes, 4
                ' length bytes, the data, and one trailing zero byte that is not in the file.
                ReDim RowViewContainer(memory.Length + 6)
                Dim StartValueBytes() As Byte = BitConverter.GetBytes(Identifyer)
                StartValueBytes.CopyTo(RowViewContainer, 0)
                tmpLength = (memory.Length)
                Dim newbytes2() As Byte = BitConverter.GetBytes(tmpLength)
                newbytes2.CopyTo(RowViewContainer, 2)
                memory.CopyTo(RowViewContainer, 6)

            End If
        End If
        Return RowViewContainer
    End Function
End Class
