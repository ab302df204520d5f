Namespace devicecom
''' <summary>
''' Knows the kinds of communication ports: lists the ports of the machine, gives the baud rate a
''' port is opened with and creates the port class (RS232 or FTDI) that serves a port.
''' </summary>
''' <remarks>
''' The device search opens every listed port and probes it first in the CI protocol, which runs
''' at 9600 baud (the '?' probe goes out at the rate the port was opened with), then in the RCI
''' protocol, where DeviceCommunicator negotiates 115200/9600 itself on RS232 ports only. An FTDI
''' port gets a single identify at the rate it was opened with, and the firmware update needs the
''' high rate (Updater refuses to update at 9600).
''' </remarks>
Public Class CommFactory

    ''' <summary>
    ''' for logging
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' kind of a communication port
    ''' </summary>
    Public Enum CommType
        ''' <summary>
        ''' serial port of the machine (System.IO.Ports.SerialPort)
        ''' </summary>
        RS232 = 0
        ''' <summary>
        ''' FTDI usb chip served by the FTD2XX driver
        ''' </summary>
        USB_FTDI = 1
    End Enum

    ''' <summary>
    ''' Lists every port a device can be connected to: first the serial ports of the machine, then
    ''' the FTDI chips. The entries are CommDeviceInfo; an empty list when there is no port.
    ''' </summary>
    ''' <param name="forUpdate">True when the list is made for the firmware update; the same ports
    ''' are listed in both cases</param>
    Public Shared Function getComInterfaceList(ByVal forUpdate As Boolean) As IList
        Dim list As New ArrayList
        Try
            list.AddRange(New RS232().listDevices())
        Catch ex As Exception
            log.ErrorFormat("error while list serial ports: {0}", ex.ToString)
        End Try
        Try
            list.AddRange(New FTDI().listDevices())
        Catch ex As Exception
            log.ErrorFormat("error while list ftdi ports: {0}", ex.ToString)
        End Try
        log.InfoFormat(">> {0} communication ports found (for update: {1})", list.Count, forUpdate)
        Return list
    End Function

    ''' <summary>
    ''' The baud rate a port of the given kind is opened with.
    ''' </summary>
    ''' <param name="aType">kind of the port</param>
    ''' <param name="forUpdate">True when the port is opened for the firmware update</param>
    ''' <returns>9600 for a serial port opened for the device search (the CI devices only speak
    ''' 9600, the RCI devices are switched to 115200 by the baud rate negotiation), else 115200</returns>
    Public Shared Function getCorrectBaudrate(ByVal aType As CommType, ByVal forUpdate As Boolean) As Integer
        If aType = CommType.RS232 And Not forUpdate Then
            Return BaseCommunication.BAUD_9600
        Else
            Return BaseCommunication.BAUD_115200
        End If
    End Function

    ''' <summary>
    ''' Creates the (not yet opened) port class that serves the given port: FTDI for an FTDI chip,
    ''' RS232 for every other port. Its Port is the given port, so two interfaces of the same port
    ''' are Equal.
    ''' </summary>
    Public Shared Function getCommInterface(ByVal aCommInfo As CommDevice) As ICommunication
        Dim comInterface As ICommunication
        If aCommInfo.Type = CommType.USB_FTDI Then
            comInterface = New FTDI()
        Else
            comInterface = New RS232()
        End If
        comInterface.Port = aCommInfo
        Return comInterface
    End Function

End Class
End Namespace
