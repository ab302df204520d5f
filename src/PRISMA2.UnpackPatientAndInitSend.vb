' Decodes a fixed-layout patient record of little-endian bytes into the Saved slots of
' Device.PatientPara, or copies every Saved value into Value. It also supplies fixed command byte
' blocks and sizes and prefills the shared ParaSend buffer for a parameter or patient transfer.
' Send buffers are filled with 0xFF, except that some bytes at indices divisible by 4 get 0x7F.
' Every method catches its own exceptions and reports them only when Debugvar is set.
Imports System.Windows.Forms

Partial Public Class PRISMA2
	Inherits BiLevel

#Region "Schreibe Patientendaten"
    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
        Try
            Dim Para() As Byte
            Dim MeasureValue As Double
            Dim i, j, k, WORD, BYTE_L, BYTE_H, BYTE_LOW, BYTE_HIGH As Long
            Dim FlagIst, FlagExtra, FlagMakro As Boolean
            Dim l, m, n, V, Value, EINHEIT_ALT As Long
            Dim Wert As Double, Einheit, Formel As String
            Dim e As System.Exception, x As Long, y As Long

            ' With ChangeSavedValues False the raw record is decoded into Saved. With True nothing
            ' is decoded, and the Saved values from an earlier call are copied into Value.
            If Not ChangeSavedValues Then

                'ClearSaved
                For x = 0 To UBound(Device.PatientPara)
                    ' The text fields below build their Saved strings by appending characters, so
                    ' string entries must start empty or the old text would be kept. Numeric
                    ' entries are simply overwritten later.
                    If Device.PatientPara(x).DataTyp = Device.DataTypes.Str Then Device.PatientPara(x).Saved = ""
                Next x

                'AddressOffset
                Para = PatientRawData
                k = 0

                'PatientenNachname
                For i = 0 To 31
                    ' Each character is a 16-bit little-endian code unit, so bytes 0x41, 0x00 give
                    ' 65, which is "A". Zero units are skipped rather than ending the string, so
                    ' text after a zero is still appended.
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.ID).Saved = Device.PatientPara(PatientNames.ID).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                ' RTrim removes trailing space padding from the fixed 32-character (64-byte)
                ' field.
                Device.PatientPara(PatientNames.ID).Saved = RTrim(Device.PatientPara(PatientNames.ID).Saved)
                'PatientenVorname
                k = 64
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.LastName).Saved = Device.PatientPara(PatientNames.LastName).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.LastName).Saved = RTrim(Device.PatientPara(PatientNames.LastName).Saved)
                'PatientenID
                k = 128
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.FirstName).Saved = Device.PatientPara(PatientNames.FirstName).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.FirstName).Saved = RTrim(Device.PatientPara(PatientNames.FirstName).Saved)
                'PatientenAbteilung
                k = 192
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.Street).Saved = Device.PatientPara(PatientNames.Street).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.Street).Saved = RTrim(Device.PatientPara(PatientNames.Street).Saved)
                'PatientenBettPlatz
                k = 256
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.City).Saved = Device.PatientPara(PatientNames.City).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.City).Saved = RTrim(Device.PatientPara(PatientNames.City).Saved)
                'Geburtstag
                k = 320
                ' This field holds only 16 characters (32 bytes), filling 320 to 351 so the single
                ' byte at 352 follows it.
                For i = 0 To 15
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.Zip).Saved = Device.PatientPara(PatientNames.Zip).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.Zip).Saved = RTrim(Device.PatientPara(PatientNames.Zip).Saved)
                'PatientenGeschlecht
                k = 352
                Device.PatientPara(PatientNames.Sex).Saved = CLng(Para(k))
                'Koerpergroesse
                k = 353
                ' Four bytes from 353 form one value: the low byte, the next byte, and a 16-bit
                ' high word. For example, 0x10, 0x27, 0x00, 0x00 gives 0*65536 + 0x27*256 + 0x10 =
                ' 10000.
                BYTE_L = Para(k) : BYTE_H = Para(k + 1) : BYTE_HIGH = Para(k + 2) + Para(k + 3) * 256
                If BYTE_L = 0 And BYTE_H = 0 And BYTE_HIGH = 0 Then
                    Device.PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    Device.PatientPara(PatientNames.Birthday).Saved = BYTE_HIGH * 65536 + BYTE_H * 256 + BYTE_L
                End If
                'Frequenz
                k = 357
                ' This is a 16-bit little-endian value at 357 and 358, followed by the single byte
                ' at 359.
                Device.PatientPara(PatientNames.Weight).Saved = Para(k) + Para(k + 1) * 256
                'Kategorie
                k = 359
                Device.PatientPara(PatientNames.Height).Saved = Para(k)
                'minimaler Atemwegsdruck Pmin
                k = 360
                WORD = Para(k) + Para(k + 1) * 256
                Device.PatientPara(PatientNames.BPsys).Saved = WORD
                'maximaler Atemwegsdruck Pmax
                k = 362
                WORD = Para(k) + Para(k + 1) * 256
                Device.PatientPara(PatientNames.BPdias).Saved = WORD
                'RM-Identification
                k = 364
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.Phone).Saved = Device.PatientPara(PatientNames.Phone).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.Phone).Saved = RTrim(Device.PatientPara(PatientNames.Phone).Saved)
                'RM-Batch
                k = 428
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.Insurance).Saved = Device.PatientPara(PatientNames.Insurance).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.Insurance).Saved = RTrim(Device.PatientPara(PatientNames.Insurance).Saved)
                'c-dyn Identification
                k = 492
                For i = 0 To 31
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.Physician).Saved = Device.PatientPara(PatientNames.Physician).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.Physician).Saved = RTrim(Device.PatientPara(PatientNames.Physician).Saved)
                'Comments
                k = 556
                ' The comment area is 1024 characters (2048 bytes) from 556, so the record ends at
                ' byte 2603. This matches the 2604-byte buffer from IniPatientSend. A shorter
                ' PatientRawData throws IndexOutOfRange, and the exception is caught below. Fields
                ' decoded before that point keep their new Saved text, and later ones stay as
                ' cleared or as before.
                For i = 0 To 1023
                    WORD = Para(k) + Para(k + 1) * 256
                    If WORD <> 0 Then Device.PatientPara(PatientNames.Comment).Saved = Device.PatientPara(PatientNames.Comment).Saved & ChrW(WORD)
                    k = k + 2
                Next i
                Device.PatientPara(PatientNames.Comment).Saved = RTrim(Device.PatientPara(PatientNames.Comment).Saved)
            Else
                ' Saved is copied into Value for every entry, so the values decoded by an earlier
                ' False call become the current values.
                For j = 0 To UBound(Device.PatientPara)
                    Device.PatientPara(j).Value = Device.PatientPara(j).Saved
                Next j
            End If
        Catch e As System.Exception
            If Debugvar Then ErrorMessage("WritePatientData, " & e.ToString, "AutoTREND.vb")

        End Try
    End Sub
#End Region

#Region "Kommunikation"
    Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Try
            ' Only commands 16 and 128 have blocks. Any other value falls through, and VB then
            ' returns Nothing.
            If CMD = 16 Then
                Return New Byte() {&H3D, &H34, &H40, &HC}
            End If

            If CMD = 128 Then
                ' Block(40) declares 41 bytes. All of them are 0x40 except index 5.
                Dim Block(40) As Byte
                For i As Integer = 0 To 40 : Block(i) = &H40 : Next i
                Block(5) = &H2C
                Return Block
            End If

        Catch e As Exception
            If Debugvar Then ErrorMessage("GetBlockNumber, " & e.ToString, "AutoTREND.vb")
            Return Nothing
        End Try
    End Function

    Overrides Function IniParaSend(ByVal m As Integer) As Object
        Try
            Dim i, n As Long
            n = 188

            ' ReDim without Preserve discards earlier contents, so ParaSend becomes 189 fresh
            ' bytes (indices 0 to 188) before filling.
            ReDim ParaSend(n)
            'ClearData
            For i = 0 To 44 : ParaSend(i) = &HFF : Next i
            'I/Esetup
            For i = 45 To 80
                ' In 45 to 80 the indices divisible by 4 are 48, 52, up to 80, and they get 0x7F.
                ' All others get 0xFF.
                If i Mod 4 = 0 Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next i
            'O/Esetup
            For i = 81 To 144 : ParaSend(i) = &HFF : Next i
            'O/Esignaldef
            For i = 145 To 156
                ' In 145 to 156 this puts 0x7F at 148, 152 and 156.
                If i Mod 4 = 0 Then ParaSend(i) = &H7F Else ParaSend(i) = &HFF
            Next i
            'insp signal source
            'PraeOxi
            For i = 157 To n : ParaSend(i) = &HFF : Next i

        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    Overridable Overloads Function IniParaSend() As Object
        ' Uses m = 0 and returns nothing itself, so the caller sees Nothing. The effect is the
        ' refilled ParaSend.
        IniParaSend(0)
    End Function

    Overrides Function IniPatientSend() As Object
        Try
            Dim addrOff, n As Long

            n = 2603

            ' 2604 bytes (indices 0 to 2603) matches the patient record layout that
            ' WritePatientData decodes.
            ReDim ParaSend(n)
            'Nachname, Vorname, ID, Abteilung, Bettplatz, Geburtstag, Geschlecht
            For addrOff = 0 To 352 : ParaSend(addrOff) = &HFF : Next addrOff
            'Koerpergroesse
            For addrOff = 353 To 356
                ' Of 353 to 356 only 356 is divisible by 4. So the four-byte value at 353 is sent
                ' as 0xFF, 0xFF, 0xFF, 0x7F, and 0x7F lands in the top byte of the high word.
                If addrOff Mod 4 = 0 Then ParaSend(addrOff) = &H7F Else ParaSend(addrOff) = &HFF
            Next
            'Frequenz, Kategorie, Pmin, Pmax, RM, c-dyn, Comments
            For addrOff = 357 To 2603 : ParaSend(addrOff) = &HFF : Next addrOff

        Catch e As Exception
            If Debugvar Then ErrorMessage("IniPatientSend, " & e.ToString, "AutoTREND.vb")
        End Try
    End Function
#End Region

End Class
