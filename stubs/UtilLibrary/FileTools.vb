' Stand-in for the FileTools class of the outside utility library (not in this tree, served by no
' package registry). Only the members the program calls (the firmware update, Updater.vb).
' Root namespace, so the callers find it without naming the library.
'
' A firmware update file (*.hex) is an Intel HEX file: records ":LLAAAATT<data>CC" (LL data bytes
' at address AAAA, type TT: 00 data, 01 end of file, 02 extended segment address, 04 extended
' linear address, 03/05 start address; CC makes the sum of the record bytes 0 modulo 256). Its
' meta information stands in comment lines before, between or after the records:
'   ;Firmware=2.855
'   ;AllowedVersionFrom=2.000
'   ;AllowedVersionUntil=2.854
'   ;AllowedDevices=AUTOTREND,FLEXTREND
' Versions are written like the versions in the file names; a key that is missing reads as 0 (no
' devices).

''' <summary>
''' Reads firmware update files.
''' </summary>
Public Class FileTools

    Private Const COMMENT_SIGN As Char = ";"c
    Private Const RECORD_SIGN As Char = ":"c

    ''' <summary>
    ''' The meta information of the update file fileName.
    ''' </summary>
    Public Shared Function readUpdateInformation(ByVal fileName As String) As DeviceUpdateInfo
        Dim info As New DeviceUpdateInfo
        For Each line As String In System.IO.File.ReadAllLines(fileName)
            line = line.Trim
            If line.StartsWith(COMMENT_SIGN) AndAlso line.Contains("=") Then
                Dim separator As Integer = line.IndexOf("="c)
                Dim key As String = line.Substring(1, separator - 1).Trim
                Dim value As String = line.Substring(separator + 1).Trim
                Select Case key.ToUpperInvariant
                    Case "FIRMWARE"
                        info.Firmware = toMilliVersion(value)
                    Case "ALLOWEDVERSIONFROM"
                        info.AllowedVersionFrom = toMilliVersion(value)
                    Case "ALLOWEDVERSIONUNTIL"
                        info.AllowedVersionUntil = toMilliVersion(value)
                    Case "ALLOWEDDEVICES"
                        For Each device As String In value.Split(","c)
                            If device.Trim.Length > 0 Then
                                info.AllowedDevices.Add(device.Trim)
                            End If
                        Next
                End Select
            End If
        Next
        Return info
    End Function

    ''' <summary>
    ''' The flash image of the update file fileName: byte i is the byte for address i, bytes the
    ''' file does not set are &amp;HFF (erased flash).
    ''' </summary>
    ''' <param name="size">number of bytes of the image, -1: up to the highest address in the file</param>
    ''' <param name="lastIndex">returns the highest address the file sets (within the image)</param>
    Public Shared Function readUpdateData(ByVal fileName As String, ByVal size As Integer, ByRef lastIndex As Integer) As Byte()
        Dim records As New List(Of KeyValuePair(Of Long, Byte()))
        Dim highestAddress As Long = -1
        Dim baseAddress As Long = 0
        Dim lineNumber As Integer = 0
        For Each line As String In System.IO.File.ReadAllLines(fileName)
            lineNumber += 1
            line = line.Trim
            If Not line.StartsWith(RECORD_SIGN) Then
                Continue For
            End If
            Dim record As Byte() = hexToBytes(line.Substring(1), lineNumber)
            If record.Length < 5 Or record.Length <> record(0) + 5 Then
                Throw New System.IO.InvalidDataException(String.Format("{0}, line {1}: wrong record length", fileName, lineNumber))
            End If
            Dim sum As Integer = 0
            For Each b As Byte In record
                sum += b
            Next
            If (sum And &HFF) <> 0 Then
                Throw New System.IO.InvalidDataException(String.Format("{0}, line {1}: wrong record checksum", fileName, lineNumber))
            End If
            Dim count As Integer = record(0)
            Dim address As Long = (CLng(record(1)) << 8) Or record(2)
            Select Case record(3)
                Case 0
                    Dim data(count - 1) As Byte
                    Array.Copy(record, 4, data, 0, count)
                    records.Add(New KeyValuePair(Of Long, Byte())(baseAddress + address, data))
                    If count > 0 Then
                        highestAddress = Math.Max(highestAddress, baseAddress + address + count - 1)
                    End If
                Case 1
                    Exit For
                Case 2
                    baseAddress = ((CLng(record(4)) << 8) Or record(5)) << 4
                Case 4
                    baseAddress = ((CLng(record(4)) << 8) Or record(5)) << 16
            End Select
        Next

        Dim imageLength As Long = size
        If size < 0 Then
            imageLength = highestAddress + 1
        End If
        Dim image(CInt(imageLength) - 1) As Byte
        For i As Integer = 0 To image.Length - 1
            image(i) = &HFF
        Next
        lastIndex = -1
        For Each record As KeyValuePair(Of Long, Byte()) In records
            For i As Integer = 0 To record.Value.Length - 1
                Dim address As Long = record.Key + i
                If address < image.Length Then
                    image(CInt(address)) = record.Value(i)
                    lastIndex = CInt(Math.Max(lastIndex, address))
                End If
            Next
        Next
        Return image
    End Function

    Private Shared Function hexToBytes(ByVal hexText As String, ByVal lineNumber As Integer) As Byte()
        If hexText.Length Mod 2 <> 0 Then
            Throw New System.IO.InvalidDataException(String.Format("line {0}: odd number of hex digits", lineNumber))
        End If
        Dim result(hexText.Length \ 2 - 1) As Byte
        For i As Integer = 0 To result.Length - 1
            result(i) = Convert.ToByte(hexText.Substring(2 * i, 2), 16)
        Next
        Return result
    End Function

    ''' <summary>
    ''' "2.855" (or "2,855") gives 2855
    ''' </summary>
    Private Shared Function toMilliVersion(ByVal version As String) As Integer
        Return CInt(Math.Round(Double.Parse(version.Replace(","c, "."c), System.Globalization.CultureInfo.InvariantCulture) * 1000))
    End Function

End Class
