' Stands in for the therapy device writing its files to the SD card: a device with the card
' inserted writes DEVDATA\DATnnnnn.csw (its identity, parameters, therapy memory and patient block)
' and APCnnnnn.csw (its alerts and parameter changes). The device's side comes from the device
' stand-in (../device: device.ini, parameters.txt, patient.txt, therapy.txt of a device folder);
' each file is closed with the program's own checksum writer (DeviceFileData.getAndWriteChecksum).
' The PAR files are not made here: the program writes them (SD initialisation, sending to SD).
'
' Usage: mono SdCardMaker.exe DEVDATA_FOLDER [--patient SPEC]... [--apc] [--corrupt]
'   SPEC = DEVICE_FOLDER[,first=F][,last=L][,id=I][,params=SIZE][,KEY=VALUE]...   (one patient
'          each, e.g. ../device/devices/vett2; params: size of the parameter block on the card,
'          default 220; KEY=VALUE overrides a device.ini setting, e.g. serial=S, software=2.140;
'          without --patient the card is empty: DEVDATA only)
'   --apc      also an APCnnnnn.csw for the last patient with the alerts/parameter changes of its
'              device folder's apc.txt
'   --corrupt  also a DAT file whose contents do not match its checksum (a damaged file)

Imports ObdeRa

Namespace SdCardStandIn

    Public Module Maker

        Private Const TAG_FILEID As Short = &H6C
        Private Const TAG_DEVICEID As Short = &H6D
        Private Const TAG_DEVICEPARA As Short = &H6E
        Private Const TAG_THERAPYDATA As Short = &H6F
        Private Const TAG_PATIENTDATA As Short = &H64
        Private Const TAG_APCDATA As Short = &H190
        Private Const TAG_APC_IGNORE As Short = &H1F4
        Private Const TAG_APC_POINTER As Short = &H1F5
        ''' <summary>FileID byte 4: the file was written by the device (DeviceFileData.FileSource.createdByDevice).</summary>
        Private Const SOURCE_DEVICE As Byte = 4

        Private ReadOnly m_numbers As New Dictionary(Of String, Integer)

        Public Function Main(ByVal args As String()) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: SdCardMaker.exe DEVDATA_FOLDER [--patient DEVICE_FOLDER[,first=F][,last=L][,id=I][,params=SIZE][,KEY=VALUE]...]... [--apc] [--corrupt]")
                Return 2
            End If
            Dim devdata As String = args(0)
            Dim specs As New List(Of String)
            Dim apc As Boolean = False
            Dim corrupt As Boolean = False
            Dim i As Integer = 1
            While i < args.Length
                Select Case args(i)
                    Case "--patient"
                        i += 1 : specs.Add(args(i))
                    Case "--apc"
                        apc = True
                    Case "--corrupt"
                        corrupt = True
                    Case Else
                        Console.Error.WriteLine("unknown argument: " & args(i))
                        Return 2
                End Select
                i += 1
            End While
            Directory.CreateDirectory(devdata)

            If specs.Count = 0 AndAlso (apc OrElse corrupt) Then
                Console.Error.WriteLine("--apc and --corrupt need a --patient")
                Return 2
            End If
            Dim last As DeviceStandIn.DeviceState = Nothing
            Dim lastFile As String = Nothing
            For Each spec As String In specs
                last = LoadPatient(spec)
                lastFile = WriteDat(devdata, last)
                Console.WriteLine("{0}: {1} {2}", lastFile, last.ID, last.Serial)
            Next
            If apc Then
                Dim apcFile As String = WriteApc(devdata, last, specs.Last().Split(","c)(0), lastFile)
                Console.WriteLine("{0}: alerts and parameter changes of {1} {2}", apcFile, last.ID, last.Serial)
            End If
            If corrupt Then
                ' The same file as the last one, with one byte of the therapy memory changed after
                ' the checksum was written (as a card pulled while the device wrote).
                Dim damaged As String = WriteDat(devdata, last)
                Dim bytes As Byte() = File.ReadAllBytes(damaged)
                File.SetAttributes(damaged, FileAttributes.Normal)
                bytes(bytes.Length \ 2) = CByte(bytes(bytes.Length \ 2) Xor &H5A)
                File.WriteAllBytes(damaged, bytes)
                Console.WriteLine("{0}: damaged copy of {1}", damaged, lastFile)
            End If
            Return 0
        End Function

        ''' <summary>The device's state from a device folder (copied, so the folder stays as it is).</summary>
        Private Function LoadPatient(ByVal spec As String) As DeviceStandIn.DeviceState
            Dim parts As String() = spec.Split(","c)
            Dim work As String = Path.Combine(Path.GetTempPath(), "sdcard-maker-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(work)
            For Each f As String In Directory.GetFiles(parts(0))
                If Not f.EndsWith(".bin") Then File.Copy(f, Path.Combine(work, Path.GetFileName(f)))
            Next
            Dim settingOverrides As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For k As Integer = 1 To parts.Length - 1
                Dim eq As Integer = parts(k).IndexOf("="c)
                Dim key As String = parts(k).Substring(0, eq)
                Dim value As String = parts(k).Substring(eq + 1)
                If {"first", "last", "id", "params"}.Contains(key.ToLowerInvariant()) Then names(key) = value Else settingOverrides(key) = value
            Next
            Dim state As New DeviceStandIn.DeviceState(work)
            state.Load(settingOverrides, True)
            ' patient block: 0..63 patient ID, 64..127 last name, 128..191 first name (UTF-16LE)
            If names.ContainsKey("id") Then PutText(state.Patient, 0, 64, Encoding.Unicode.GetBytes(names("id")))
            If names.ContainsKey("last") Then PutText(state.Patient, 64, 64, Encoding.Unicode.GetBytes(names("last")))
            If names.ContainsKey("first") Then PutText(state.Patient, 128, 64, Encoding.Unicode.GetBytes(names("first")))
            ' the device writes its clock (parameter bytes 1..7) with the file
            state.UpdateClock()
            ' On the card the parameter block has the size of the family's whole parameter memory
            ' (VetT2: 220 bytes, the program's ParaSend), longer than the blocks read over the
            ' line; the bytes past those blocks stay erased (0xFF).
            Dim size As Integer = If(names.ContainsKey("params"), Integer.Parse(names("params")), 220)
            If state.Parameters.Length < size Then
                Dim old As Integer = state.Parameters.Length
                ReDim Preserve state.Parameters(size - 1)
                For k As Integer = old To size - 1
                    state.Parameters(k) = &HFF
                Next
            End If
            Directory.Delete(work, True)
            Return state
        End Function

        Private Sub PutText(ByVal block As Byte(), ByVal offset As Integer, ByVal size As Integer, ByVal text As Byte())
            Array.Clear(block, offset, size)
            Array.Copy(text, 0, block, offset, Math.Min(size, text.Length))
        End Sub

        ''' <summary>FileID: version 5 (SD), device type 0, source, program version 0, RCI protocol version.</summary>
        Private Function FileId(ByVal state As DeviceStandIn.DeviceState) As Byte()
            Dim id(10) As Byte
            id(0) = 5
            id(4) = SOURCE_DEVICE
            BitConverter.GetBytes(CShort(state.ProtocolVersion)).CopyTo(id, 9)
            Return id
        End Function

        Private Function NextName(ByVal devdata As String, ByVal prefix As String) As String
            ' the next number after the files of this kind already on the card
            If Not m_numbers.ContainsKey(prefix) Then
                m_numbers(prefix) = Directory.GetFiles(devdata, prefix & "?????.csw").Select(Function(f) Integer.Parse(Path.GetFileNameWithoutExtension(f).Substring(3))).DefaultIfEmpty(0).Max()
            End If
            m_numbers(prefix) += 1
            Return Path.Combine(devdata, String.Format("{0}{1:00000}.csw", prefix, m_numbers(prefix)))
        End Function

        Private Function WriteDat(ByVal devdata As String, ByVal state As DeviceStandIn.DeviceState) As String
            Dim fileName As String = NextName(devdata, "DAT")
            Dim blocks As New ArrayList
            blocks.Add(Block(TAG_FILEID, FileId(state)))
            blocks.Add(Block(TAG_DEVICEID, state.Identity()))
            blocks.Add(Block(TAG_DEVICEPARA, state.Parameters))
            blocks.Add(Block(TAG_THERAPYDATA, state.Memory))
            blocks.Add(Block(TAG_PATIENTDATA, state.Patient))
            WriteBlocks(fileName, blocks, blocks)
            Return fileName
        End Function

        ''' <summary>
        ''' APC file: FileID, DeviceID, the APC ring (13-byte records), the APC-ignore block (left
        ''' out of the checksum, as the program reads it) and the ring pointer (bytes 6..9: file
        ''' offset where the oldest record starts).
        ''' </summary>
        Private Function WriteApc(ByVal devdata As String, ByVal state As DeviceStandIn.DeviceState, ByVal folder As String, ByVal datFile As String) As String
            Dim fileName As String = NextName(devdata, "APC")
            Dim idBlock As Byte() = Block(TAG_FILEID, FileId(state))
            Dim devBlock As Byte() = Block(TAG_DEVICEID, state.Identity())
            Dim apcBlock As Byte() = Block(TAG_APCDATA, ApcRing(folder, Integer.Parse(Path.GetFileNameWithoutExtension(datFile).Substring(3))))
            Dim ignoreBlock As Byte() = Block(TAG_APC_IGNORE, New Byte(7) {})
            Dim pointer(9) As Byte
            BitConverter.GetBytes(idBlock.Length + devBlock.Length + 6).CopyTo(pointer, 6)
            Dim pointerBlock As Byte() = Block(TAG_APC_POINTER, pointer)
            Dim written As New ArrayList From {idBlock, devBlock, apcBlock, ignoreBlock, pointerBlock}
            ' the checksum covers everything but the data of the ignore block
            Dim summed As New ArrayList From {idBlock, devBlock, apcBlock, ignoreBlock.Take(6).ToArray(), pointerBlock}
            WriteBlocks(fileName, written, summed)
            Return fileName
        End Function

        ''' <summary>
        ''' The APC ring, oldest record first: the record the device logs when it saves its DAT file
        ''' (DATfileSaved, new value = the file's number), then one record a line of the device
        ''' folder's apc.txt (DAY TIME EVENT OLD NEW, described at its top), then four erased
        ''' records (0xFF, the ring's free part). A record: ID, FAT time and date of the event (UInt16
        ''' each), old and new value (Int32 each; a TimeChange/DateChange: old and new FAT time and
        ''' date), all little-endian.
        ''' </summary>
        Private Function ApcRing(ByVal folder As String, ByVal datNumber As Integer) As Byte()
            Dim description As String = Path.Combine(folder, "apc.txt")
            Dim lines As String() = If(File.Exists(description), File.ReadAllLines(description), New String() {})
            Dim records As New List(Of Byte())
            For Each line As String In lines.Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#"))
                Dim p As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim at As DateTime = ParseDay(p(0)).Add(TimeSpan.Parse(p(1)))
                Dim id As APC_Entry_ID = CType([Enum].Parse(GetType(APC_Entry_ID), p(2), True), APC_Entry_ID)
                If records.Count = 0 Then records.Add(Record(APC_Entry_ID.DATfileSaved, at, BitConverter.GetBytes(0), BitConverter.GetBytes(datNumber)))
                Select Case id
                    Case APC_Entry_ID.TimeChange
                        records.Add(Record(id, at, Fat(at.Date.Add(TimeSpan.Parse(p(3)))), Fat(at.Date.Add(TimeSpan.Parse(p(4))))))
                    Case APC_Entry_ID.DateChange
                        records.Add(Record(id, at, Fat(ParseDay(p(3)).Add(at.TimeOfDay)), Fat(ParseDay(p(4)).Add(at.TimeOfDay))))
                    Case Else
                        records.Add(Record(id, at, BitConverter.GetBytes(Integer.Parse(p(3))), BitConverter.GetBytes(Integer.Parse(p(4)))))
                End Select
            Next
            For k As Integer = 1 To 4
                records.Add(Enumerable.Repeat(CByte(&HFF), 13).ToArray())
            Next
            Return records.SelectMany(Function(r) r).ToArray()
        End Function

        ''' <summary>DAY of a description line: days before today (-3) or a date (2026-11-30).</summary>
        Private Function ParseDay(ByVal text As String) As DateTime
            If text.StartsWith("-") OrElse text = "0" Then Return DateTime.Today.AddDays(Integer.Parse(text))
            Return DateTime.ParseExact(text, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>FAT time and date words (time: hour, minute, second / 2; date: year - 1980, month, day).</summary>
        Private Function Fat(ByVal at As DateTime) As Byte()
            Return BitConverter.GetBytes(CUShort(at.Hour << 11 Or at.Minute << 5 Or at.Second \ 2)).Concat(BitConverter.GetBytes(CUShort((at.Year - 1980) << 9 Or at.Month << 5 Or at.Day))).ToArray()
        End Function

        Private Function Record(ByVal id As APC_Entry_ID, ByVal at As DateTime, ByVal oldValue As Byte(), ByVal newValue As Byte()) As Byte()
            Return New Byte() {CByte(id)}.Concat(Fat(at)).Concat(oldValue).Concat(newValue).ToArray()
        End Function

        ''' <summary>[Int16 tag][Int32 length][data], little-endian, as the program's writer lays a block out.</summary>
        Private Function Block(ByVal tag As Short, ByVal data As Byte()) As Byte()
            Dim result(data.Length + 5) As Byte
            BitConverter.GetBytes(tag).CopyTo(result, 0)
            BitConverter.GetBytes(data.Length).CopyTo(result, 2)
            data.CopyTo(result, 6)
            Return result
        End Function

        Private Sub WriteBlocks(ByVal fileName As String, ByVal written As ArrayList, ByVal summed As ArrayList)
            Using stream As New FileStream(fileName, FileMode.Create)
                For Each b As Byte() In written
                    stream.Write(b, 0, b.Length)
                Next
            End Using
            ' The writer touches no state of the instance; constructing one would start the program's
            ' device model (language resources, GUI), so a bare instance is used.
            Dim writer As DeviceFileData = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(DeviceFileData)), DeviceFileData)
            writer.getAndWriteChecksum(fileName, summed)
        End Sub

    End Module

End Namespace
