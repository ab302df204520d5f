' Defines the RCI error codes with a mapping of device-reported codes onto application codes, the
' byte layout of a request header, a builder for that header and a hex formatter for logging.
' getRequestHeader fills the DataBlockDefinition positions, and write callers append their payload
' from HEADER_SIZE on.
Namespace devicecom

''' <summary>
''' RCI communication support class.
''' </summary>
Public Class RCI
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Enum ErrorCodes As Integer
        OK = 0
        SEQUENZ_UNKNOWN = 1
        CHECKSUM_WRONG = 2
        DATA_COUNT_WRONG = 4
        DATA_RANGE_WRONG = 8
        DATA_CHANGE_NOT_ALLOWED = 16
        SUBCOMMAND_UNKNOWN = 32
        APP_COMMAND_IMPOSSIBLE = 64

        APP_COM_PORT_CANNOT_OPEN = 1020
        APP_COM_RECEIVE_WRONG_DATA = 1030
        APP_TRANSFER_ERROR = 1040
        APP_CHECKSUM_WRONG = 1050
        APP_VALUE_RANGE_VIOLATION = 1060
        APP_RECEIVING_ERROR = 1070
        APP_VALUE_MISMATCHE = 1080
        APP_RECEIVED_DATA_SIZE_WRONG = 1090
        APP_UNSUPPORTED_DEVICE = 2000
        APP_CANCEL = 1111

        APP_NO_DATA_RECEIVED = 2222
    End Enum

    ''' <summary>
    ''' Maps device codes onto application codes, e.g. CHECKSUM_WRONG (2) becomes APP_CHECKSUM_WRONG
    ''' (1050). Codes 1 to 64 are single bits, so a combined value such as 6 (2 Or 4) matches no
    ''' case and is returned unchanged, like every application code.
    ''' </summary>
    Public Shared Function convertToExternErrorNumber(ByVal ErrorCode As ErrorCodes) As ErrorCodes
        Try
            Select Case ErrorCode
				Case ErrorCodes.SEQUENZ_UNKNOWN, ErrorCodes.DATA_CHANGE_NOT_ALLOWED, ErrorCodes.SUBCOMMAND_UNKNOWN, ErrorCodes.APP_COMMAND_IMPOSSIBLE
					Return ErrorCodes.APP_COM_RECEIVE_WRONG_DATA
				Case ErrorCodes.CHECKSUM_WRONG
					Return ErrorCodes.APP_CHECKSUM_WRONG
				Case ErrorCodes.DATA_COUNT_WRONG, ErrorCodes.DATA_RANGE_WRONG
					Return ErrorCodes.APP_RECEIVED_DATA_SIZE_WRONG
				Case ErrorCodes.APP_NO_DATA_RECEIVED
					Return ErrorCodes.APP_TRANSFER_ERROR
				Case Else
					Return ErrorCode
			End Select
        Catch e As Exception
            log.ErrorFormat("Error in method convertErrorNumber " + e.ToString, e.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Dataobjects of Request
    ''' </summary>
    Public Enum DataBlockDefinition As Byte
        ''' <summary>
        ''' Byte offsets: marker, command, sequence and count fill 0 to 3, byte 4 holds a read
        ''' request's checksum, and payload starts at HEADER_SIZE.
        ''' </summary>
        START_FLAG = 0
        CMD_FLAG = 1
        SEQ_FLAG = 2
        COUNT_FLAG = 3
        ERROR_FLAG = 4
        HEADER_SIZE = 5
        CONTROL_DATA_SIZE = 6
    End Enum

    ''' <summary>
    ''' RCI block size of 64 bytes.
    ''' </summary>
    Public Const BlockSize As Integer = 64

    Public Const START_SEQUENCE As Integer = 1

    ''' <summary>
    ''' A read request is exactly HEADER_SIZE bytes ending in a checksum; a write request reserves
    ''' size zeroed payload bytes and leaves byte 4 zero. A nonzero sequence sends cmd + 1 instead
    ''' of cmd.
    ''' </summary>
    Public Shared Function getRequestHeader(ByVal cmd As Byte, ByVal size As Integer, ByVal read As Boolean, ByVal sequence As Integer) As Byte()
        Dim data() As Byte
        Dim summe As Integer
        If read Then
            data = New Byte(DataBlockDefinition.HEADER_SIZE - 1) {}
        Else
            data = New Byte(DataBlockDefinition.HEADER_SIZE + size - 1) {}
        End If

        data(DataBlockDefinition.START_FLAG) = START_SEQUENCE
        data(DataBlockDefinition.CMD_FLAG) = cmd
        If (sequence > 0) Then
            data(DataBlockDefinition.CMD_FLAG) = cmd + 1
        End If
        ' Only the low byte is sent: sequence 300 becomes 44.
        data(DataBlockDefinition.SEQ_FLAG) = Convert.ToByte(sequence Mod 256)
        If read Then
            data(DataBlockDefinition.COUNT_FLAG) = 0
            ' Sum of bytes 0 to 3 modulo 256: cmd 16 with sequence 3 yields 1, 17, 3, 0 and
            ' checksum 21.
            summe = Convert.ToInt32(data(DataBlockDefinition.START_FLAG)) + Convert.ToInt32(data(DataBlockDefinition.CMD_FLAG)) + Convert.ToInt32(data(DataBlockDefinition.SEQ_FLAG)) + Convert.ToInt32(data(DataBlockDefinition.COUNT_FLAG))
            data(DataBlockDefinition.ERROR_FLAG) = Convert.ToByte(summe Mod 256)
        Else
            data(DataBlockDefinition.COUNT_FLAG) = size
        End If
        Return data
    End Function

    ''' <summary>
    ''' Writes each byte as a space plus two lowercase hex digits, so 1 and 255 give " 01 ff"; null
    ''' input or a range past the array end gives an empty string.
    ''' </summary>
    Public Shared Function bytesToString(ByVal bytes As Byte(), ByVal startindex As Integer, ByVal length As Integer) As String
        If bytes Is Nothing Then
            Return String.Empty
        End If

        If startindex > bytes.Length Then
            Return String.Empty
        End If

        If startindex + length > bytes.Length Then
            Return String.Empty
        End If

        Dim buf As New System.Text.StringBuilder

        For i As Integer = startindex To startindex + length - 1
            buf.Append(" " + bytes(i).ToString("x2"))
        Next

        Return buf.ToString()
    End Function

End Class
End Namespace
