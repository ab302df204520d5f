' Stands in for the therapy device's own memory: its identity (ID text, software version, serial
' number), its parameter block, its patient block, its therapy/compliance memory and its service
' state. Everything comes from a state folder (device.ini plus description files); what the
' program writes over the serial line changes the state, and the binary state files in the folder
' are rewritten, so the next read (and the next start) returns it.

Namespace DeviceStandIn

    ''' <summary>
    ''' The state of the device that is played. Description files (written by a tester):
    ''' device.ini, parameters.txt (RCI) or ci_parameters.txt (CI), therapy.txt. State files (kept
    ''' by the device): parameters.bin, patient.bin, memory.bin, and for CI pressure.bin.
    ''' </summary>
    Public Class DeviceState

        Public ReadOnly Folder As String
        Public ReadOnly Settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public IsCI As Boolean
        Public ID As String
        Public SoftwareVersion As Double
        Public Serial As String
        Public ProtocolVersion As Integer
        Public ParameterBlocks As Integer()
        Public PatientBlocks As Integer()
        Public RealtimeSize As Integer

        Public Parameters As Byte()
        Public Patient As Byte()
        Public Memory As Byte()
        ''' <summary>CI only: the short block answered to 'p' and written by 'P'.</summary>
        Public PressureBlock As Byte()
        ''' <summary>RCI only: the program flash (the application image the updater writes).</summary>
        Public Flash As Byte()

        ''' <summary>The lock every protocol handler takes while it touches the state.</summary>
        Public ReadOnly SyncRoot As New Object

        Public Sub New(ByVal folder As String)
            Me.Folder = Path.GetFullPath(folder)
        End Sub

        Public Function Setting(ByVal key As String, ByVal fallback As String) As String
            Dim value As String = Nothing
            If Settings.TryGetValue(key, value) AndAlso value <> "" Then Return value
            Return fallback
        End Function

        Public Function SettingInt(ByVal key As String, ByVal fallback As Integer) As Integer
            Return Integer.Parse(Setting(key, fallback.ToString()), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Reads device.ini, applies the command-line settingOverrides and loads (or, when missing or
        ''' when reset is asked for, builds) the state files.
        ''' </summary>
        Public Sub Load(ByVal settingOverrides As Dictionary(Of String, String), ByVal reset As Boolean)
            Dim iniPath As String = Path.Combine(Folder, "device.ini")
            If Not File.Exists(iniPath) Then
                Throw New FileNotFoundException("no device.ini in the state folder", iniPath)
            End If
            For Each line As String In File.ReadAllLines(iniPath)
                Dim text As String = line.Trim()
                If text = "" OrElse text.StartsWith("#") OrElse text.StartsWith(";") Then Continue For
                Dim eq As Integer = text.IndexOf("="c)
                If eq <= 0 Then Continue For
                Settings(text.Substring(0, eq).Trim()) = text.Substring(eq + 1).Trim()
            Next
            For Each pair In settingOverrides
                Settings(pair.Key) = pair.Value
            Next

            IsCI = Setting("protocol", "RCI").ToUpperInvariant() = "CI"
            ID = Setting("id", If(IsCI, "MONOLEVEL", "AUTOTREND"))
            SoftwareVersion = Double.Parse(Setting("software", If(IsCI, "4.5", "1.750")), Globalization.CultureInfo.InvariantCulture)
            Serial = Setting("serial", "SN0000001")
            ProtocolVersion = SettingInt("protocol_version", 0)
            RealtimeSize = SettingInt("realtime_size", 22)
            ParameterBlocks = ParseBlocks(Setting("param_blocks", If(IsCI, "96", "61,52,52")))
            ' Patient blocks: 41 sequences of 64 bytes, the sixth of 44 (2604 bytes), as every RCI
            ' family writes them.
            Dim patientSizes As New List(Of Integer)
            For i As Integer = 0 To 40
                patientSizes.Add(If(i = 5, 44, 64))
            Next
            PatientBlocks = ParseBlocks(Setting("patient_blocks", String.Join(",", patientSizes)))

            If IsCI Then
                Parameters = LoadOrBuild("parameters.bin", reset, AddressOf BuildCiParameters)
                PressureBlock = LoadOrBuild("pressure.bin", reset, AddressOf BuildCiPressureBlock)
                Memory = LoadOrBuild("memory.bin", reset, Function() MemoryImages.BuildCiImage(Me, TherapyDescription.Load(Path.Combine(Folder, "therapy.txt"))))
                Patient = New Byte() {}
            Else
                Parameters = LoadOrBuild("parameters.bin", reset, AddressOf BuildRciParameters)
                Patient = LoadOrBuild("patient.bin", reset, AddressOf BuildPatient)
                Memory = LoadOrBuild("memory.bin", reset, Function() MemoryImages.BuildRciImage(Me, TherapyDescription.Load(Path.Combine(Folder, "therapy.txt"))))
                Flash = LoadOrBuild("flash.bin", reset, AddressOf BuildFlash)
                ' The device runs the application its flash holds.
                If FlashValid() Then SoftwareVersion = FlashVersion() / 1000
            End If
        End Sub

        Private Shared Function ParseBlocks(ByVal text As String) As Integer()
            Return text.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Integer.Parse(s)).ToArray()
        End Function

        Public ReadOnly Property ParameterSize As Integer
            Get
                Return ParameterBlocks.Sum()
            End Get
        End Property

        Private Function LoadOrBuild(ByVal fileName As String, ByVal reset As Boolean, ByVal builder As Func(Of Byte())) As Byte()
            Dim full As String = Path.Combine(Folder, fileName)
            If Not reset AndAlso File.Exists(full) Then
                Return File.ReadAllBytes(full)
            End If
            Dim data As Byte() = builder()
            File.WriteAllBytes(full, data)
            Program.Log("built {0} ({1} bytes) from the description files", fileName, data.Length)
            Return data
        End Function

        ''' <summary>
        ''' Writes one state file back into the folder (called after the program wrote), whole: a
        ''' reader of the folder never sees it half written.
        ''' </summary>
        Public Sub Save(ByVal fileName As String, ByVal data As Byte())
            Dim full As String = Path.Combine(Folder, fileName)
            File.WriteAllBytes(full & ".new", data)
            File.Replace(full & ".new", full, Nothing)
        End Sub

        ''' <summary>
        ''' The 64-byte identity answered to DEVICE_IDENTITY: bytes 0..28 the ID text (NUL padded),
        ''' 29..31 the software version × 1000 (little-endian), 32..63 the serial text (space
        ''' padded). For RCI they are the parameter block's serial number field, as the program
        ''' wrote it, so that a serial number the program writes is the one the device identifies
        ''' with, as the program expects.
        ''' </summary>
        Public Function Identity() As Byte()
            Dim result(63) As Byte
            Dim idBytes As Byte() = Encoding.ASCII.GetBytes(ID)
            Array.Copy(idBytes, result, Math.Min(29, idBytes.Length))
            Dim version As Integer = CInt(Math.Round(SoftwareVersion * 1000))
            result(29) = CByte(version And &HFF)
            result(30) = CByte((version >> 8) And &HFF)
            result(31) = CByte((version >> 16) And &HFF)
            For i As Integer = 32 To 63
                result(i) = 32
            Next
            Dim serialBytes As Byte() = Encoding.ASCII.GetBytes(Serial)
            Dim field As Object() = FindField("serialNumber")
            Dim index As Integer = CInt(field(1))
            Dim length As Integer = -CInt(field(2))
            If Not IsCI AndAlso Parameters IsNot Nothing AndAlso index + length <= Parameters.Length Then
                serialBytes = New Byte(length - 1) {}
                Array.Copy(Parameters, index, serialBytes, 0, length)
            End If
            Array.Copy(serialBytes, 0, result, 32, Math.Min(32, serialBytes.Length))
            Return result
        End Function

#Region "RCI program flash"

        ''' <summary>
        ''' The flash image (flash_size bytes, default 16384): the application's code, at size-8 its
        ''' version × 1000 (Int32 little-endian; the bytes the program's updater calls the version,
        ''' Updater.readDeviceSoftwareFromFile), at size-2 the image checksum (see FlashValid).
        ''' </summary>
        Private Function BuildFlash() As Byte()
            Dim image(SettingInt("flash_size", 16384) - 1) As Byte
            For i As Integer = 0 To image.Length - 9
                image(i) = CByte((i * 31 + 7) And &HFF)
            Next
            BitConverter.GetBytes(CInt(Math.Round(SoftwareVersion * 1000))).CopyTo(image, image.Length - 8)
            image(image.Length - 4) = &HFF
            image(image.Length - 3) = &HFF
            Dim sum As Integer = FlashSum(image)
            image(image.Length - 2) = CByte(sum And &HFF)
            image(image.Length - 1) = CByte(sum >> 8)
            Return image
        End Function

        Public Function FlashVersion() As Integer
            Return BitConverter.ToInt32(Flash, Flash.Length - 8)
        End Function

        ''' <summary>
        ''' The image is valid (the updater may start it) when its last two bytes hold the 16-bit
        ''' sum of all bytes before them, little-endian.
        ''' </summary>
        Public Function FlashValid() As Boolean
            Return FlashSum(Flash) = (Flash(Flash.Length - 2) Or (CInt(Flash(Flash.Length - 1)) << 8))
        End Function

        Private Shared Function FlashSum(ByVal image As Byte()) As Integer
            Dim sum As Integer = 0
            For i As Integer = 0 To image.Length - 3
                sum = (sum + image(i)) And &HFFFF
            Next
            Return sum
        End Function

#End Region

#Region "RCI parameter block"

        ''' <summary>
        ''' Field layout of the RCI parameter block (name, index, length; numbers little-endian,
        ''' texts ASCII padded with spaces). Only fields inside the family's block size are kept.
        ''' </summary>
        Public Shared ReadOnly RciFields As Object()() = {
            New Object() {"seconds", 1, 1}, New Object() {"minutes", 2, 1}, New Object() {"hour", 3, 1},
            New Object() {"weekDay", 4, 1}, New Object() {"day", 5, 1}, New Object() {"month", 6, 1},
            New Object() {"year", 7, 1}, New Object() {"currentLanguage", 8, 1}, New Object() {"mode", 9, 1},
            New Object() {"automaticActive", 10, 1}, New Object() {"maskTestTime", 11, 1},
            New Object() {"softStartTime", 12, 1}, New Object() {"heatLevel", 13, 1},
            New Object() {"deviceBrightness", 14, 1}, New Object() {"deviceTurbineOn", 15, 1},
            New Object() {"showIntroTimeOut", 16, 1}, New Object() {"showSoftwareVersionTimeOut", 17, 1},
            New Object() {"showTherapyTimeTimeOut", 18, 1}, New Object() {"eepromSaveTimeOut", 19, 1},
            New Object() {"paramViewModeTimeOut", 20, 1}, New Object() {"automaticDuration", 21, 1},
            New Object() {"maskAlarmTime", 22, 1}, New Object() {"slumberTime", 23, 1},
            New Object() {"pressureIncrease", 24, 1}, New Object() {"pressureSetPointCpap", 25, 2},
            New Object() {"softStartPressureCpap", 27, 2}, New Object() {"pressureMinimumAuto", 29, 2},
            New Object() {"pressureMaximumAuto", 31, 2}, New Object() {"pressureStartAuto", 33, 2},
            New Object() {"softStartPressureAuto", 35, 2}, New Object() {"pinCodeActive", 37, 2},
            New Object() {"clockHours", 39, 2}, New Object() {"automaticPressure", 41, 2},
            New Object() {"pressureDifference", 43, 2}, New Object() {"workingTime", 45, 4},
            New Object() {"turbineTime", 49, 4}, New Object() {"therapyTime", 53, 4},
            New Object() {"filterTime", 57, 4}, New Object() {"workingCycle", 61, 4},
            New Object() {"turbineServiceCycle", 65, 4}, New Object() {"filterCycle", 69, 4},
            New Object() {"workingFixedTime", 73, 4}, New Object() {"turbineFixedTime", 77, 4},
            New Object() {"introText", 81, -32}, New Object() {"serialNumber", 113, -32},
            New Object() {"workingServiceTime", 145, 4}, New Object() {"turbineServiceTime", 149, 4},
            New Object() {"availableDeviceLanguage", 153, 4}, New Object() {"menuActive", 157, 1},
            New Object() {"flexStep", 158, 1}, New Object() {"pressureBaseFlex", 159, 2},
            New Object() {"softStartPressureFlex", 161, 2}, New Object() {"turbinePressure", 163, 2},
            New Object() {"ipap", 165, 2}, New Object() {"epap", 167, 2},
            New Object() {"softStartPressureBipap", 169, 2}, New Object() {"inspirationSlope", 171, 2},
            New Object() {"expirationSlope", 173, 2}, New Object() {"triggerStepBipap", 175, 1},
            New Object() {"frequency", 176, 1}, New Object() {"inspirationPart", 177, 1},
            New Object() {"apnoe", 178, 1}, New Object() {"inspirationMinimumTime", 179, 2},
            New Object() {"inspirationMaximumTime", 181, 2}, New Object() {"comProtocoll", 183, 1},
            New Object() {"inspirationTrigger", 184, 1}, New Object() {"expirationTrigger", 185, 1},
            New Object() {"pressureUnit", 186, 1}, New Object() {"triggerOn", 187, 1},
            New Object() {"pressureChangeOver", 188, 1}, New Object() {"maskType", 189, 1},
            New Object() {"breathStatus", 190, 1}, New Object() {"inspirationTime", 191, 1},
            New Object() {"safetyFrequency", 192, 1}, New Object() {"targetVolume", 193, 1},
            New Object() {"additionalPressure", 194, 1}, New Object() {"lowLeckAlarm", 195, 1},
            New Object() {"lowAMVAlarm", 196, 1}, New Object() {"apnoeAlarm", 197, 1},
            New Object() {"displayEfficiencyData", 198, 1}, New Object() {"EEPROMsavingType", 199, 1},
            New Object() {"inspiFLEXlevel", 200, 1}, New Object() {"expiFLEXlevel", 201, 1},
            New Object() {"salesVersionNumber", 202, 4}, New Object() {"iMaxFlexPressure", 206, 2},
            New Object() {"iFlexResistance", 208, 2}, New Object() {"iFlexProfile", 210, 1},
            New Object() {"eMaxFlexPressure", 211, 2}, New Object() {"eFlexResistance", 213, 2},
            New Object() {"eFlexProfile", 215, 1}, New Object() {"showBackRespiration", 216, 1},
            New Object() {"introDeviceNameTimeout", 217, 1}, New Object() {"bacteriaFilterUsage", 218, 1},
            New Object() {"resistanceOscillation", 219, 1}}

        Public Shared Function FindField(ByVal name As String) As Object()
            For Each field As Object() In RciFields
                If String.Equals(CStr(field(0)), name, StringComparison.OrdinalIgnoreCase) Then Return field
            Next
            Return Nothing
        End Function

        Public Function ReadField(ByVal name As String) As Integer
            Dim field As Object() = FindField(name)
            Dim index As Integer = CInt(field(1))
            Dim length As Integer = CInt(field(2))
            If index + length > Parameters.Length Then Return 0
            Dim value As Integer = 0
            For i As Integer = length - 1 To 0 Step -1
                value = (value << 8) Or Parameters(index + i)
            Next
            Return value
        End Function

        Public Shared Sub WriteField(ByVal block As Byte(), ByVal name As String, ByVal value As String)
            Dim field As Object() = FindField(name)
            If field Is Nothing Then Throw New ArgumentException("unknown parameter name: " & name)
            Dim index As Integer = CInt(field(1))
            Dim length As Integer = CInt(field(2))
            If length < 0 Then
                length = -length
                If index + length > block.Length Then Return
                Dim text As Byte() = Encoding.ASCII.GetBytes(value.PadRight(length))
                Array.Copy(text, 0, block, index, length)
            Else
                If index + length > block.Length Then Return
                Dim number As Long = Long.Parse(value, Globalization.CultureInfo.InvariantCulture)
                For i As Integer = 0 To length - 1
                    block(index + i) = CByte((number >> (8 * i)) And &HFF)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Applies a parameter block written by the program. The program marks every field it does
        ''' not change (DeviceParameters.prepareChangedDevicePara): a byte field with FF, a 2-byte
        ''' field with FF FF, a 4-byte field with FF FF FF 7F, a text with FF bytes; those fields
        ''' keep their value, all others take the written one. Bytes outside the field table are
        ''' taken unless they are FF.
        ''' </summary>
        Public Sub ApplyParameterWrite(ByVal written As Byte())
            Dim covered As Boolean() = ApplyFields(written, Parameters, RciFields)
            For i As Integer = 0 To written.Length - 1
                If Not covered(i) AndAlso written(i) <> &HFF Then Parameters(i) = written(i)
            Next
            ' A written date and time sets the device clock.
            If written.Length > 7 AndAlso written(1) <> &HFF AndAlso written(5) <> &HFF AndAlso written(6) <> &HFF AndAlso written(7) <> &HFF Then
                Try
                    Dim clock As New DateTime(2000 + written(7), written(6), written(5), written(3), written(2), written(1))
                    ClockOffset = clock - DateTime.Now
                    Program.Log("device clock set to {0:yyyy-MM-dd HH:mm:ss}", clock)
                Catch ex As ArgumentException
                End Try
            End If
        End Sub

        ''' <summary>
        ''' The patient record's fields as the program decodes them (FlexTREND1700.WritePatientRecord):
        ''' name, offset, length (texts of 16-bit characters with a negative length).
        ''' </summary>
        Public Shared ReadOnly PatientFields As Object()() = {
            New Object() {"id", 0, -64}, New Object() {"lastName", 64, -64}, New Object() {"firstName", 128, -64},
            New Object() {"street", 192, -64}, New Object() {"city", 256, -64}, New Object() {"zip", 320, -32},
            New Object() {"sex", 352, 1}, New Object() {"birthday", 353, 4}, New Object() {"weight", 357, 2},
            New Object() {"height", 359, 1}, New Object() {"bpSys", 360, 2}, New Object() {"bpDias", 362, 2},
            New Object() {"phone", 364, -64}, New Object() {"insurance", 428, -64}, New Object() {"physician", 492, -64},
            New Object() {"comment", 556, -2048}}

        ''' <summary>
        ''' Applies a patient record written by the program, field by field as a parameter block:
        ''' the program marks the fields it does not change in the same way (IniPatientSend).
        ''' </summary>
        Public Sub ApplyPatientWrite(ByVal written As Byte())
            ApplyFields(written, Patient, PatientFields)
        End Sub

        ''' <summary>
        ''' Copies each field of the table from written into target unless it holds the "not
        ''' changed" marker; returns which bytes the fields cover.
        ''' </summary>
        Private Shared Function ApplyFields(ByVal written As Byte(), ByVal target As Byte(), ByVal fields As Object()()) As Boolean()
            Dim covered(written.Length - 1) As Boolean
            For Each field As Object() In fields
                Dim index As Integer = CInt(field(1))
                Dim length As Integer = Math.Abs(CInt(field(2)))
                If index + length > written.Length Then Continue For
                Dim marker(length - 1) As Byte
                For i As Integer = 0 To length - 1
                    marker(i) = &HFF
                Next
                If CInt(field(2)) = 4 Then marker(3) = &H7F
                Dim unchanged As Boolean = True
                For i As Integer = 0 To length - 1
                    covered(index + i) = True
                    If written(index + i) <> marker(i) Then unchanged = False
                Next
                If Not unchanged Then Array.Copy(written, index, target, index, length)
            Next
            Return covered
        End Function

        ''' <summary>Difference of the device clock to the computer's clock (set by the program).</summary>
        Public ClockOffset As TimeSpan = TimeSpan.Zero

        ''' <summary>Builds the parameter block from parameters.txt (name=value lines).</summary>
        Private Function BuildRciParameters() As Byte()
            Dim block(ParameterSize - 1) As Byte
            WriteField(block, "serialNumber", Serial)
            For Each pair In ReadPairs("parameters.txt")
                WriteField(block, pair.Key, pair.Value)
            Next
            Return block
        End Function

        ''' <summary>
        ''' The device's clock lives in parameter bytes 1..7 (seconds, minutes, hour, weekday, day,
        ''' month, year - 2000; CI: bytes 31..36 in BCD); it is set to the time of reading.
        ''' </summary>
        Public Sub UpdateClock()
            Dim now As DateTime = DateTime.Now + ClockOffset
            If IsCI Then
                ' CI block: hour, minute, weekday (Monday 1 .. Sunday 7, as the program writes it),
                ' day, month, year as BCD in bytes 31..36.
                If Parameters.Length < 37 Then Return
                Dim values As Integer() = {now.Hour, now.Minute, If(now.DayOfWeek = DayOfWeek.Sunday, 7, CInt(now.DayOfWeek)), now.Day, now.Month, now.Year - 2000}
                For i As Integer = 0 To 5
                    Parameters(31 + i) = CByte(((values(i) \ 10) << 4) Or (values(i) Mod 10))
                Next
                Return
            End If
            If Parameters.Length < 8 Then Return
            Parameters(1) = CByte(now.Second)
            Parameters(2) = CByte(now.Minute)
            Parameters(3) = CByte(now.Hour)
            Parameters(4) = CByte(now.DayOfWeek)
            Parameters(5) = CByte(now.Day)
            Parameters(6) = CByte(now.Month)
            Parameters(7) = CByte(now.Year - 2000)
        End Sub

        ''' <summary>
        ''' Builds the patient block. patient.txt may hold "offset=text" lines (ASCII written at that
        ''' offset) or "offset=#12,34" lines (bytes); the rest is 0.
        ''' </summary>
        Private Function BuildPatient() As Byte()
            Dim block(PatientBlocks.Sum() - 1) As Byte
            For Each pair In ReadPairs("patient.txt")
                Dim offset As Integer = Integer.Parse(pair.Key)
                Dim bytes As Byte()
                If pair.Value.StartsWith("#") Then
                    bytes = pair.Value.Substring(1).Split(","c).Select(Function(s) Byte.Parse(s.Trim())).ToArray()
                Else
                    bytes = Encoding.GetEncoding(28591).GetBytes(pair.Value)
                End If
                Array.Copy(bytes, 0, block, offset, Math.Min(bytes.Length, block.Length - offset))
            Next
            Return block
        End Function

        Private Function ReadPairs(ByVal fileName As String) As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            Dim full As String = Path.Combine(Folder, fileName)
            If Not File.Exists(full) Then Return result
            For Each line As String In File.ReadAllLines(full)
                Dim text As String = line.Trim()
                If text = "" OrElse text.StartsWith("#") Then Continue For
                Dim eq As Integer = text.IndexOf("="c)
                If eq <= 0 Then Continue For
                result.Add(New KeyValuePair(Of String, String)(text.Substring(0, eq).Trim(), text.Substring(eq + 1).Trim()))
            Next
            Return result
        End Function

#End Region

#Region "CI parameter block"

        ''' <summary>
        ''' The 96-byte CI parameter block answered to 'a'. Byte 8 = software × 10, bytes 56..63 =
        ''' serial (8 ASCII), for ST devices bytes 37..38 = software × 1000 (big-endian);
        ''' ci_parameters.txt sets any other byte as "index=value".
        ''' </summary>
        Private Function BuildCiParameters() As Byte()
            Dim block(ParameterSize - 1) As Byte
            block(8) = CByte(Math.Round(SoftwareVersion * 10))
            If Setting("ci_type", "ML").ToUpperInvariant().StartsWith("ST") Then
                ' ST devices (CALYPSO, TRENDLIFE) give the version in thousandths here.
                Dim thousandths As Integer = CInt(Math.Round(SoftwareVersion * 1000))
                block(37) = CByte((thousandths >> 8) And &HFF)
                block(38) = CByte(thousandths And &HFF)
            End If
            Dim serialBytes As Byte() = Encoding.ASCII.GetBytes(Serial.PadRight(8).Substring(0, 8))
            Array.Copy(serialBytes, 0, block, 56, 8)
            For Each pair In ReadPairs("ci_parameters.txt")
                block(Integer.Parse(pair.Key)) = CByte(Integer.Parse(pair.Value))
            Next
            Return block
        End Function

        ''' <summary>
        ''' The short block answered to 'p' (pressure.txt: "index=value"; default: byte 0 = the set
        ''' pressure in hPa from ci_pressure_hpa, byte 3 = master mode 0).
        ''' </summary>
        Private Function BuildCiPressureBlock() As Byte()
            Dim block(SettingInt("ci_pressure_bytes", 4) - 1) As Byte
            block(0) = CByte(SettingInt("ci_pressure_hpa", 9))
            For Each pair In ReadPairs("pressure.txt")
                block(Integer.Parse(pair.Key)) = CByte(Integer.Parse(pair.Value))
            Next
            Return block
        End Function

#End Region

    End Class

End Namespace
