#If DEBUG Then
Imports ObdeRa.devicedef
Imports ObdeRa.gui
Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports ObdeRa.campaign

Imports NUnit.Framework

Imports log4net
Imports System.IO.Ports
Imports log4net.Config
Imports System.Threading

Namespace devicecom
    ''' <summary>
    ''' Test fixture compiled only in DEBUG builds. Its handlers react to the requester's events by
    ''' writing to the console and, for parameter changes, lost connections, device changes and
    ''' faulty realtime data, by showing message boxes whose texts are looked up from resources.
    ''' </summary>
    <TestFixture()> _
Public Class RegularDataRequesterTest

#Region " members "

        Private log As ILog
        ''' <summary>
        ''' The requester under test. tearDown and testRealtimeMonitoring both do nothing when it is
        ''' Nothing, so neither method relies on it being set.
        ''' </summary>
        Private m_regularyDataRequester As RegularyDataRequester

#End Region

#Region " public methods "

        <TearDown()> _
        Public Sub tearDown()
            ' Handlers are detached before stopTimer, so events raised while stopping no longer
            ' reach this fixture. RemoveHandler on a handler that was never added does nothing.
            If (m_regularyDataRequester IsNot Nothing) Then
                RemoveHandler m_regularyDataRequester.ParameterChanged, AddressOf OnParameterChanged
                RemoveHandler m_regularyDataRequester.Realtime, AddressOf OnRealtime
                RemoveHandler m_regularyDataRequester.RealtimeStarted, AddressOf OnRealtimeStarted
                RemoveHandler m_regularyDataRequester.RealtimeStopped, AddressOf OnRealtimeStopped

                RemoveHandler m_regularyDataRequester.ConnectionCheckStart, AddressOf OnConnectionCheckStarted
                RemoveHandler m_regularyDataRequester.ConnectionCheckStop, AddressOf OnConnectionCheckStopped
                RemoveHandler m_regularyDataRequester.ConnectionLose, AddressOf OnConnectionLose
                RemoveHandler m_regularyDataRequester.DeviceConnectionChanged, AddressOf OnDeviceConnectionChanged
                RemoveHandler m_regularyDataRequester.WrongRealtimeData, AddressOf OnWrongRealtime
                ' tearDown stops the timer again after the test has done so. If the test throws
                ' between start and its own stopTimer call, the exception is only logged, and this
                ' call still keeps a running timer from outliving the test.
                m_regularyDataRequester.stopTimer(True)
            End If
        End Sub

        <Test()> _
        Public Sub testRealtimeMonitoring()
            ' Exceptions are caught and logged with message and stack trace but not rethrown, so
            ' NUnit sees the test as passed whether or not an error occurred.
            Try
                If m_regularyDataRequester IsNot Nothing Then
                    'regulary read known parameter
                    DeviceModel.getInstance.PortCommunication.disengageCurPort()
                    m_regularyDataRequester.start(RegularyDataRequester.RequestType.CONNECTION, True)
                    ' The test thread blocks for 10 000 ms. The requester's events raised in that
                    ' window reach the handlers below, and that output is the test's only
                    ' observable result.
                    Thread.Sleep(10000)
                    m_regularyDataRequester.stopTimer(True)
                End If
            Catch ex As Exception
                log.ErrorFormat("error while test real time monitoring, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
            End Try
        End Sub

#End Region

#Region " interface "

        ''' <summary>
        ''' On a parameter change, the user is asked whether to re-read the device settings. Each
        ''' text is fetched by the language in PRFrmMain.IniLng and a numeric key (42 and 43 here),
        ''' with a German text passed alongside as the third argument.
        ''' </summary>
        Private Sub OnParameterChanged()
            Console.WriteLine("parameter changed")
            Dim message1 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 42, "Die Einstellungen des Gerätes wurden verändert.")
            Dim message2 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 43, "Möchten Sie die Daten neu einlesen?")

            ' Yes re-reads the parameters from the device. Either answer restarts CONNECTION
            ' monitoring afterwards, so a parameter change never ends monitoring.
            If (MsgBox(message1 + vbNewLine + message2, MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes) Then
                PRFrmMain.readParametersFromDevice()
            End If

            m_regularyDataRequester.start(RegularyDataRequester.RequestType.CONNECTION, True)
        End Sub

        ''' <summary>
        ''' The requester's Data is read on every event. The two state checks below are independent,
        ''' so when realtime and connection check both report running, both console lines are
        ''' printed for one event.
        ''' </summary>
        Private Sub OnRealtime()
            Console.WriteLine("realtime data received: " + m_regularyDataRequester.Data.ToString)
            'update current page
            If (m_regularyDataRequester.IsRealtimeRunning) Then
                Console.WriteLine(" ... update data and events view + blower bar")
            End If
            ' While the connection check runs, Data is tested against the types CIParameter,
            ' CIRealtimeData and RCIRealtimeData in that order. The first match ends the chain.
            If (m_regularyDataRequester.IsConnectionCheckRunning) Then
                Console.WriteLine(" ... update blower bar")
                If (TypeOf m_regularyDataRequester.Data Is CIParameter) Then
                ElseIf (TypeOf m_regularyDataRequester.Data Is CIRealtimeData) Then
                ElseIf (TypeOf m_regularyDataRequester.Data Is RCIRealtimeData) Then
                End If
            End If
        End Sub

        Private Sub OnRealtimeStarted()
            Console.WriteLine("real time started")
        End Sub

        Private Sub OnRealtimeStopped()
            Console.WriteLine("realtime stopped")
        End Sub

        Private Sub OnConnectionCheckStarted()
            Console.WriteLine("connection check started")
        End Sub

        Private Sub OnConnectionCheckStopped()
            Console.WriteLine("connection check stopped")
        End Sub

        ''' <summary>
        ''' On a lost connection, the two messages under keys 8 and 9 are joined with a line break
        ''' into a single Yes/No box.
        ''' </summary>
        Private Sub OnConnectionLose()
            Console.WriteLine("connection lose")
            Dim messageText1 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 8, "Die Verbindung zum Gerät ist unterbrochen.")
            Dim messageText2 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 9, "Bitte stellen Sie die Verbindung erneut her.")
            ' The answer is only logged; neither choice reconnects or goes offline here.
            If (MsgBox(messageText1 + vbNewLine + messageText2, MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes) Then
                Console.WriteLine("user wanted to make a reconnect")
            Else
                Console.WriteLine("user don't want a reconnect, go offline")
            End If

        End Sub

        ''' <summary>
        ''' On a device change, the texts under keys 10 and 11 are shown in an Exclamation-style
        ''' box, and its result chooses between searching again and going offline.
        ''' </summary>
        Private Sub OnDeviceConnectionChanged()
            Console.WriteLine("device changed")
            Dim messageText1 As String
            Dim messageText2 As String
            Dim result As MsgBoxResult
            messageText1 = ResourceTools.getResourceString(PRFrmMain.IniLng, 10, "Es ist ein anderes Gerät.")
            messageText2 = ResourceTools.getResourceString(PRFrmMain.IniLng, 11, "Die Daten werden jetzt gelöscht.")
            result = MsgBox(messageText1 + vbNewLine + messageText2, MsgBoxStyle.Exclamation, ProgName)
            ' OK starts a new device search through the main form. Any other result goes offline
            ' and closes.
            If (result = MsgBoxResult.Ok) Then
                'read device datas
                Console.WriteLine("user want to read again data")
                PRFrmMain.MnuASearch_Click(Nothing, Nothing)
            Else
                'close communication
                Console.WriteLine("user don't want to read data again, go offline")
                PRFrmMain.GoOfflineAndClose()
            End If
        End Sub

        ''' <summary>
        ''' Faulty realtime data only triggers a notice. Monitoring is neither stopped nor restarted
        ''' here, and the box title is the literal "Trendset" rather than ProgName, which the other
        ''' dialogs use.
        ''' </summary>
        Private Sub OnWrongRealtime()
            Console.WriteLine("wrong real time data received")
            Dim messageText1 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 59, "Die Daten für das Echtzeit-Monitoring sind fehlerhaft.")
            Dim messageText2 As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 60, "Bitte überprüfen sie die Verbindung zum Gerät.")
            MsgBox(messageText1 + vbNewLine + messageText2, MsgBoxStyle.Exclamation, "Trendset")
        End Sub

#End Region

    End Class
End Namespace
#End If
