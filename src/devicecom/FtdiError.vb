' Turns an integer status returned by the FTD2XX calls in FTDI into a DeviceError. Its ID is
' compared against FTDI.FtdiState, and its Description gives a short text for logging.
Namespace devicecom

    Public Class FtdiError
        Implements DeviceError

        ''' <summary>
        ''' Stores the raw code unchanged; any integer is accepted, including ones outside
        ''' FtdiState.
        ''' </summary>
        Public Sub New(ByVal aId As Integer)
            ID = aId
        End Sub

        Private m_id As Integer
        ''' <summary>
        ''' FTDI tests this against FtdiState.FT_OK to decide whether a driver call succeeded.
        ''' </summary>
        Public Property ID() As Integer Implements DeviceError.ID
            Get
                Return m_id
            End Get
            Set(ByVal value As Integer)
                m_id = value
            End Set
        End Property

        ''' <summary>
        ''' Derived from ID on every read. The setter discards its value, so assigning a description
        ''' changes nothing.
        ''' </summary>
        Public Property Description() As String Implements DeviceError.Description
            Get
                ' m_id is matched against FtdiState members by numeric value. FT_OTHER_ERROR (18)
                ' and any unmatched code, e.g. 25 or -1, both give the same "other error" text, so
                ' read ID to tell them apart.
                Select Case m_id
                    Case FTDI.FtdiState.FT_OK
                        Return "ft ok"
                    Case FTDI.FtdiState.FT_INVALID_HANDLE
                        Return "ft has invalid handle"
                    Case FTDI.FtdiState.FT_DEVICE_NOT_FOUND
                        Return "ft device not found"
                    Case FTDI.FtdiState.FT_DEVICE_NOT_OPENED
                        Return "ft device not opened"
                    Case FTDI.FtdiState.FT_IO_ERROR
                        Return "ft io error"
                    Case FTDI.FtdiState.FT_INSUFFICIENT_RESOURCES
                        Return "ft insufficient resources"
                    Case FTDI.FtdiState.FT_INVALID_PARAMETER
                        Return "ft invalid parameter"
                    Case FTDI.FtdiState.FT_INVALID_BAUD_RATE
                        Return "ft invalid baud rate"
                    Case FTDI.FtdiState.FT_DEVICE_NOT_OPENED_FOR_ERASE
                        Return "ft device not opened for erase"
                    Case FTDI.FtdiState.FT_DEVICE_NOT_OPENED_FOR_WRITE
                        Return "ft device not opened for write"
                    Case FTDI.FtdiState.FT_FAILED_TO_WRITE_DEVICE
                        Return "ft failed to write to device"
                    Case FTDI.FtdiState.FT_EEPROM_READ_FAILED
                        Return "ft eeprom read failed"
                    Case FTDI.FtdiState.FT_EEPROM_WRITE_FAILED
                        Return "ft eeprom write failed"
                    Case FTDI.FtdiState.FT_EEPROM_ERASE_FAILED
                        Return "ft eeprom erase failed"
                    Case FTDI.FtdiState.FT_EEPROM_NOT_PRESENT
                        Return "ft eeprom not present"
                    Case FTDI.FtdiState.FT_EEPROM_NOT_PROGRAMMED
                        Return "ft eeprom not programmed"
                    Case FTDI.FtdiState.FT_INVALID_ARGS
                        Return "ft invalid arguments"
                    Case FTDI.FtdiState.FT_NOT_SUPPORTED
                        Return "ft not supported"
                    Case FTDI.FtdiState.FT_OTHER_ERROR
                        Return "ft other error"
                    Case Else
                        Return "ft other error"
                End Select
            End Get
            Set(ByVal value As String)
            End Set
        End Property


    End Class
End Namespace
