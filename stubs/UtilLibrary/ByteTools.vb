' Stand-in for the ByteTools class of the outside utility library (not in this tree, served by no
' package registry). Only the members the program calls, worked out from the protocol and file
' code that uses them: numbers are little-endian unless the caller asks otherwise (the RCI
' identity writes the software version with getBytes and reads it with decodeByte(.., True)), the
' checksum is the byte sum modulo 256 (RCI frames, CI blocks, debug packets), strings are one
' byte or (flag True) two bytes little-endian per character and end at the first 0 or 255.
' It lives in the root namespace, so the callers find it without naming the library.

''' <summary>
''' Conversions between numbers or text and the byte arrays of the device protocol and files.
''' </summary>
Public Class ByteTools

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Reads an unsigned number of length bytes (1 to 4) from data, starting at startIndex. Four
    ''' bytes fill the whole Integer, so a value with the top bit set comes back negative (the
    ''' same bits as getBytes writes for it).
    ''' </summary>
    ''' <param name="littleEndian">True: the lowest byte comes first</param>
    Public Shared Function decodeByte(ByVal data As Byte(), ByVal startIndex As Integer, ByVal length As Integer, ByVal littleEndian As Boolean) As Integer
        If length < 1 Or length > 4 Then
            Throw New ArgumentOutOfRangeException("length", length, "1 to 4 bytes")
        End If
        Dim value As UInteger = 0
        For i As Integer = 0 To length - 1
            Dim b As Byte
            If littleEndian Then
                b = data(startIndex + length - 1 - i)
            Else
                b = data(startIndex + i)
            End If
            value = (value << 8) Or b
        Next
        Return BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
    End Function

    ''' <summary>
    ''' The lowest length bytes of value, lowest byte first; a negative value gives its two's
    ''' complement bytes (getBytes(&amp;HFFFF, 2) = FF FF, getBytes(384, 2) = 80 01).
    ''' </summary>
    Public Shared Function getBytes(ByVal value As Long, ByVal length As Integer) As Byte()
        Dim result(length - 1) As Byte
        For i As Integer = 0 To length - 1
            result(i) = CByte((value >> (8 * i)) And &HFF)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The text in count bytes of buffer from beginIndex: one byte per character, or with
    ''' isUnicode two bytes per character (lowest byte first). The text ends before the first 0 or
    ''' 255 character (padding, erased memory) and is trimmed. Nothing when the range is not in
    ''' buffer.
    ''' </summary>
    Public Shared Function getString(ByVal buffer As Byte(), ByVal beginIndex As Integer, ByVal count As Integer, ByVal isUnicode As Boolean) As String
        Try
            If count < 0 Or beginIndex < 0 Then Throw New ArgumentException
            If buffer.Length < (beginIndex + count) Then Throw New IndexOutOfRangeException
            Dim text As New System.Text.StringBuilder
            Dim charSize As Integer = CInt(IIf(isUnicode, 2, 1))
            Dim index As Integer = beginIndex
            While index + charSize <= beginIndex + count
                Dim code As Integer = buffer(index)
                If isUnicode Then
                    code = code Or (CInt(buffer(index + 1)) << 8)
                    If code = 0 Or code = &HFFFF Then Exit While
                Else
                    If code = 0 Or code = &HFF Then Exit While
                End If
                text.Append(ChrW(code))
                index += charSize
            End While
            Return text.ToString.Trim
        Catch ex As Exception
            log.ErrorFormat("error in method getString " & ex.ToString, ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The checksum of count bytes of data from startIndex: their sum modulo 256.
    ''' </summary>
    Public Shared Function calculateExpectedCheckSum(ByVal data As Byte(), ByVal startIndex As Integer, ByVal count As Integer) As Byte
        Dim sum As Integer = 0
        For i As Integer = startIndex To startIndex + count - 1
            sum = (sum + data(i)) And &HFF
        Next
        Return CByte(sum)
    End Function

End Class
