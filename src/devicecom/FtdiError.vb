Namespace devicecom

    ''' <summary>
    ''' Wraps a raw driver status code and keeps it as given, even when it lies outside the known
    ''' range.
    ''' </summary>
    Public Class FtdiError
        Implements DeviceError

        Public Sub New(ByVal aId As Integer)
            ID = aId
        End Sub

        Private m_id As Integer
        Public Property ID() As Integer Implements DeviceError.ID
            Get
                Return m_id
            End Get
            Set(ByVal value As Integer)
                m_id = value
            End Set
        End Property

        ''' <summary>
        ''' The text is derived from ID alone, so assigning Description has no effect.
        ''' </summary>
        Public Property Description() As String Implements DeviceError.Description
            Get
                ' Codes 0 to 18 follow the FtdiState order. Any other code, negative ones
                ' included, also gives "ft other error", so the text cannot tell code 18 from an
                ' unknown code.
                Select Case m_id
                    Case 0
                        Return "ft ok"
                    Case 1
                        Return "ft has invalid handle"
                    Case 2
                        Return "ft device not found"
                    Case 3
                        Return "ft device not opened"
                    Case 4
                        Return "ft io error"
                    Case 5
                        Return "ft insufficient resources"
                    Case 6
                        Return "ft invalid parameter"
                    Case 7
                        Return "ft invalid baud rate"
                    Case 8
                        Return "ft device not opened for erase"
                    Case 9
                        Return "ft device not opened for write"
                    Case 10
                        Return "ft failed to write to device"
                    Case 11
                        Return "ft eeprom read failed"
                    Case 12
                        Return "ft eeprom write failed"
                    Case 13
                        Return "ft eeprom erase failed"
                    Case 14
                        Return "ft eeprom not present"
                    Case 15
                        Return "ft eeprom not programmed"
                    Case 16
                        Return "ft invalid arguments"
                    Case 17
                        Return "ft not supported"
                    Case 18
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
