' Searches the COM interfaces for connected devices in three ways: once on a port the user picks,
' once on the port of the device already selected, or continuously on every interface at once. The
' continuous search runs on a background worker that starts one port worker per interface. Each
' port worker probes its port through getDeviceOnAPort every half second and raises
' NewDevicePortInformation until the search is canceled. Cancellation comes from the parent form's
' LoadingCanceledByUser flag and is latched in m_SearchingCanceled, which the probing and starting
' loops check. joinWithAllSearchingThreads closes the chained port workers, oldest first, before
' joining the background worker.
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports System.Threading
Imports log4net
Public Class DeviceSearcher


#Region " Components "

	'Thread
	Private m_automaticDeviceSearcherThread As AutomaticDeviceSearchWorker
	''' <summary>
	''' Most recently started port worker; each worker holds the one started before it, so this is
	''' the head of a chain back to the first port.
	''' </summary>
	Private m_DeviceOnAPortFinderThread As FindDeviceOnAPortWorker
    ''' <summary>
    ''' Its ComInfo and PortSpezificCommunicator decide which port worker keeps its communicator
    ''' open when the search ends.
    ''' </summary>
    Private m_SelectedDeviceIdentity As DeviceIdentity


	'Logging variable
	Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

	'GUI
	Private m_ParentFrm As FrmMain

	''' <summary>
	''' Latched True on cancellation and reset to False at the start of each public search method.
	''' </summary>
	Private m_SearchingCanceled As Boolean

	''' <summary>
	''' Guards the writes of m_SearchingCanceled made from port worker threads.
	''' </summary>
	Private mylock As New Object

#End Region


#Region " Events "

	Public Event ChangeProgressViewComment(ByVal comment As String)
	Public Event NewDevicePortInformation(ByVal devidentity As DeviceIdentity)
	''' <summary>
	''' Receives a list that holds each interface index twice.
	''' </summary>
	Public Event SetProgressBarMaxValue(ByVal COMPortIndexList As IList) 'rausgefunden um welchen ComPort es sich handelt 
	''' <summary>
	''' Raised with the probed port's index, once or twice per probe.
	''' </summary>
	Public Event RaiseProgress(ByVal PortToConnectIndex As Integer) 'Progressbar hochschalten

#End Region

#Region " Properties "

    Public Property SelectedDeviceIdentityByUser() As DeviceIdentity

		Get
			Return m_SelectedDeviceIdentity
		End Get
		Set(ByVal Value As DeviceIdentity)
			m_SelectedDeviceIdentity = Value
		End Set
	End Property

	Public ReadOnly Property SearchingCanceled() As Boolean
		Get
			Return m_SearchingCanceled
		End Get
	End Property

#End Region

#Region " Constructor Dispose "

	Public Sub New(ByVal parent As FrmMain)
        m_ParentFrm = parent
	End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns Nothing with SearchingCanceled set when the dialog is dismissed; otherwise returns
    ''' the probe result, which is an empty identity when nothing answered and Nothing if the probe
    ''' hit an exception.
    ''' </summary>
    Public Function SearchDeviceManually() As DeviceIdentity

        Dim foundDevice As DeviceIdentity = Nothing
        Try
            m_SearchingCanceled = False
            Dim comInfo As CommDeviceInfo

            Dim okText As String = ResourceTools.getResourceString(m_ParentFrm.BtnLng, 4, "OK")
            Dim cancelText As String = ResourceTools.getResourceString(m_ParentFrm.BtnLng, 3, "Cancel")
            Dim PortName As String = ResourceTools.getResourceString(m_ParentFrm.MnuLng, 16, "COM Port")
            Dim frmCaption As String = ResourceTools.getResourceString(m_ParentFrm.MnuLng, 11, "Manual Device Search")
            Dim dlgComport As New FrmComPorts(okText, cancelText, PortName, frmCaption)

            If dlgComport.ShowDialog() = DialogResult.OK Then
                'order the connecting names of devices here
                comInfo = dlgComport.ComPortList(dlgComport.CboComPorts.SelectedIndex)
            Else
                m_SearchingCanceled = True
                Return foundDevice
            End If

            m_ParentFrm.Cursor = Cursors.WaitCursor

            ' Uses the shared communicator from DeviceModel, so a found identity carries that
            ' communicator rather than a per-thread one.
            foundDevice = getDeviceOnAPort(comInfo, DeviceModel.getInstance.PortCommunication)
            m_ParentFrm.Cursor = Cursors.Default
            ' A cancellation latched during the probe suppresses both the error message and the
            ' selection.
            If (foundDevice Is Nothing OrElse foundDevice.IsEmpty) And Not SearchingCanceled Then
                MsgBox(ResourceTools.getResourceString(PRFrmMain.IniLng, 3,  "No Connection to Therapy Device."), MsgBoxStyle.Critical)
            ElseIf foundDevice IsNot Nothing AndAlso Not foundDevice.IsEmpty And Not SearchingCanceled Then
                SelectedDeviceIdentityByUser = foundDevice
            End If
        Catch ex As Exception
            log.Error("error while tried to search a Device manually", ex)
        End Try

        Return foundDevice
    End Function

	''' <summary>
	''' Needs SelectedDeviceIdentityByUser to be set; if it is Nothing, the exception is logged and
	''' Nothing is returned.
	''' </summary>
	Public Function connectWithKnownDevice() As DeviceIdentity

		Dim foundDevice As DeviceIdentity
		Try
			m_SearchingCanceled = False

			Dim comInfo As CommDeviceInfo = SelectedDeviceIdentityByUser.ComInfo

			foundDevice = getDeviceOnAPort(comInfo, DeviceModel.getInstance.PortCommunication)
		Catch ex As Exception
			log.ErrorFormat("Error in Method connectWithKnownDevice " & ex.ToString, ex.StackTrace)
		End Try

		Return foundDevice
	End Function

	''' <summary>
	''' Durchsucht alle Comports und den Projektrechner nach Geräten
	''' </summary>
	''' <remarks></remarks>
	Public Sub SearchAllConnectedDevices()

		Try
			m_SearchingCanceled = False
			' Clearing the head makes this search start a new worker chain instead of extending
			' the previous one.
			m_DeviceOnAPortFinderThread = Nothing

			Dim comInterfaceList As IList = CommFactory.getComInterfaceList(False)

			Dim comPortIndex As Object = New ArrayList 'index of com ports
			Dim curInterface As CommDeviceInfo

			For Each curInterface In comInterfaceList

				' Each index is added twice. For example, interfaces 1, 2 and 3 give
				' [1,1,2,2,3,3], six entries. A probe raises RaiseProgress once when the port
				' won't open, a pressure meter answers or the CI query finds a device, and twice
				' when it falls back to the RCI query.
				comPortIndex.Add(curInterface.Index)
				comPortIndex.Add(curInterface.Index)

			Next

			RaiseEvent SetProgressBarMaxValue(comPortIndex)

			Dim curPortCommunicator As DeviceCommunicator
			For Each curInterface In comInterfaceList


				' Each port gets its own communicator, so the workers never share a connection.
				curPortCommunicator = New DeviceCommunicator
				startDeviceOnAPortFindingThread(curInterface, curPortCommunicator)
				' Workers already started are not stopped here; each ends when its own loop sees
				' the flag.
				If SearchingCanceled Then Exit For


			Next curInterface

		Catch ex As Exception
			log.ErrorFormat("Error in method SearchAllConnectedDevices " + ex.ToString(), ex.StackTrace)
		End Try

	End Sub

	''' <summary>
	''' Methode zum Durchsuchen der als COMinterface übergeben Schnittstelle nach Ondemand
	''' </summary>
	''' <param name="comInterface">CommDeviceInfo.ComInterface</param>
	''' <param name="curThreadspezificPortcommunicator">DeviceCommunicator</param>
	''' <remarks></remarks>
	Public Sub SearchDeviceOnAPort(ByVal comInterface As CommDeviceInfo, ByVal curThreadspezificPortcommunicator As DeviceCommunicator)

		Dim foundedDevice As DeviceIdentity
		Dim lastFoundDevice As DeviceIdentity

		Try

			' The flag turns True in getDeviceOnAPort once the parent form reports a user cancel,
			' so the port is probed until then.
			While Not m_SearchingCanceled

				foundedDevice = getDeviceOnAPort(comInterface, curThreadspezificPortcommunicator)
				' Raised on every pass, with an empty identity when nothing answered, or Nothing
				' when the probe was canceled or failed.
				RaiseEvent NewDevicePortInformation(foundedDevice)
				If foundedDevice IsNot Nothing Then lastFoundDevice = foundedDevice

				Thread.Sleep(500)
			End While

			' The communicator stays open only when the last device seen on this port matches the
			' selected device by name and port; in every other case it is closed.
			If Not SelectedDeviceIdentityByUser Is Nothing Then
				If lastFoundDevice Is Nothing OrElse Not (lastFoundDevice.DeviceName = SelectedDeviceIdentityByUser.DeviceName And comInterface.Equals(SelectedDeviceIdentityByUser.ComInfo)) Then
					curThreadspezificPortcommunicator.close()
				End If
			Else
				curThreadspezificPortcommunicator.close()
			End If

		Catch ex As Exception
			log.ErrorFormat("error in method SearchDeviceOnAPort " + ex.ToString, ex.StackTrace)
		End Try

	End Sub

#End Region

#Region "private Methods"

	''' <summary>
	''' Opens the port, tries the CI query and then RCI baud negotiation, and wraps the result in a
	''' DeviceIdentity tied to this port and communicator. Returns Nothing on cancellation or on an
	''' exception raised before the identity is built.
	''' </summary>
	Private Function getDeviceOnAPort(ByVal PortToConnectTo As CommDeviceInfo, ByVal aThreadspezificPortcommunicator As DeviceCommunicator) As DeviceIdentity

		Dim baud As Integer
		Dim DvcIdentity As DeviceIdentity
		Dim identifiedDevice As BreathDevice

		Try

			' Checked before the port is opened, so a canceled search doesn't touch the port
			' again.
			If m_ParentFrm.LoadingCanceledByUser = True Then
				'abort search on com ports if the user cancelled the search
				SyncLock mylock  'Threadsicher
					m_SearchingCanceled = True
				End SyncLock

				log.Info(">> Device searching cancelled by user. Eventually a device is selected.")
				Return Nothing
			End If


			baud = CommFactory.getCorrectBaudrate(PortToConnectTo.Type, False)

			' Opens with 8 data bits, no parity and one stop bit at the baud rate chosen for the
			' port type.
			If aThreadspezificPortcommunicator.Open(PortToConnectTo, baud, CommBits.BITS_8, IO.Ports.Parity.None, IO.Ports.StopBits.One, 1) Then

				aThreadspezificPortcommunicator.BaudrateOfOpenPort = CommFactory.getCorrectBaudrate(PortToConnectTo.Type, False)

				If Not aThreadspezificPortcommunicator.isPressureMeterConnected Then

					'search a device on the com port
					identifiedDevice = aThreadspezificPortcommunicator.getCiDevice

					RaiseEvent RaiseProgress(PortToConnectTo.Index)

					If identifiedDevice Is Nothing Then

						' A second cancel check, before the slower RCI negotiation.
						If m_ParentFrm.LoadingCanceledByUser = True Then
							'abort search on com ports if the user cancelled the search
							SyncLock mylock  'Threadsicher
								m_SearchingCanceled = True
							End SyncLock

							log.Info(">> Device searching cancelled by user. Eventually a device is selected.")
							Return Nothing
						End If

						identifiedDevice = aThreadspezificPortcommunicator.getRCIDeviceWithBaudrateNegotiation(PortToConnectTo)

						If identifiedDevice IsNot Nothing Then
							'speed info in InfoDevice.RCIprotocol
							aThreadspezificPortcommunicator.ReadAndSetRCIprotocolVersion(identifiedDevice)
						End If

						RaiseEvent RaiseProgress(PortToConnectTo.Index)

					End If
				Else

					' A pressure meter is not queried further, so the identity built below is
					' empty.
					log.InfoFormat(PortToConnectTo.Serial & ": >> Airflow Pressure Meter detected.")

					RaiseEvent RaiseProgress(PortToConnectTo.Index)

				End If
			Else
				RaiseEvent RaiseProgress(PortToConnectTo.Index)

			End If

			If identifiedDevice Is Nothing Then
                ' An empty identity means the port was probed but no device answered; callers tell
                ' it apart from Nothing through IsEmpty.
                DvcIdentity = New DeviceIdentity(String.Empty, String.Empty, False, DeviceGroup.CPAP)
			Else
				DvcIdentity = New DeviceIdentity(identifiedDevice)
			End If
		
			' The communicator is attached so closePort can match the selected identity to the
			' worker that owns it.
			DvcIdentity.PortSpezificCommunicator = aThreadspezificPortcommunicator
			DvcIdentity.ComInfo = PortToConnectTo

		Catch ex As Exception
			log.ErrorFormat("Error, while tried to connect device in method getDeviceOnAPort " + ex.ToString(), ex.StackTrace)
		End Try

		Return DvcIdentity

	End Function

#End Region

#Region " Thread "

	Public Sub startAutomaticDeviceSearchingThread()

		' Started without a forerunner, so doWork runs the full search at once.
		m_automaticDeviceSearcherThread = New AutomaticDeviceSearchWorker("ThreadAutomaticDeviceSearch", True, Nothing, Me)
		m_automaticDeviceSearcherThread.start()

	End Sub

	''' <summary>
	''' Requires startAutomaticDeviceSearchingThread to have run first; otherwise the worker field
	''' is Nothing.
	''' </summary>
	Public Sub joinWithAllSearchingThreads()
		m_automaticDeviceSearcherThread.joinWithAllChildThreads()
	End Sub

	Private Sub startDeviceOnAPortFindingThread(ByVal aPortInfo As CommDeviceInfo, ByVal curThreadspezificPortcommunicator As DeviceCommunicator)

		' Both branches pass the current head as forerunner, which is Nothing for the first port,
		' linking each new worker to the previous one.
		If m_DeviceOnAPortFinderThread IsNot Nothing Then
			m_DeviceOnAPortFinderThread = New FindDeviceOnAPortWorker("ThreadDeviceOnAPortFinder", True, m_DeviceOnAPortFinderThread, Me, aPortInfo, curThreadspezificPortcommunicator)
		Else
			m_DeviceOnAPortFinderThread = New FindDeviceOnAPortWorker("ThreadDeviceOnAPortFinder", True, Nothing, Me, aPortInfo, curThreadspezificPortcommunicator)
		End If

		m_DeviceOnAPortFinderThread.start()
	End Sub


	'''<summary>
	''' Thread which automatically search for bipap devices
	'''</summary>
	'''<remarks></remarks>
	Private Class AutomaticDeviceSearchWorker
		Inherits ThreadWorker

		Private m_SearchProvider As DeviceSearcher

		Public Sub New(ByVal name As String, ByVal isBackground As Boolean, ByVal forerunner As ThreadWorker, ByVal SearchProvider As Object)
			MyBase.New(name, isBackground, forerunner)
			' If the provider is not a DeviceSearcher, the field stays Nothing and doWork does
			' nothing.
			If TypeOf (SearchProvider) Is DeviceSearcher Then m_SearchProvider = SearchProvider
		End Sub

		''' <summary>
		''' This override wait for the max time on the given AutoResetEvent
		''' and then does the work
		''' </summary>
		Public Overrides Sub doWork()


			' Waits only when a forerunner was given.
			If Forerunner IsNot Nothing Then
				Forerunner.ResetEvent.WaitOne()
			End If

			If m_SearchProvider IsNot Nothing Then m_SearchProvider.SearchAllConnectedDevices()

		End Sub

		Public Overrides Sub cancel()
			MyBase.cancel()
		End Sub

		Public Sub joinWithAllChildThreads()

			' Calling closePort on the newest worker walks the chain to the oldest before joining
			' any.
			If m_SearchProvider.m_DeviceOnAPortFinderThread IsNot Nothing Then
				m_SearchProvider.m_DeviceOnAPortFinderThread.closePort()
			End If

			' Blocks until SearchAllConnectedDevices has returned.
			join()
		End Sub

	End Class

	''' <summary>
	''' Thread which search for a type device on a port
	'''</summary>
	'''<remarks></remarks>
	Private Class FindDeviceOnAPortWorker
		Inherits ThreadWorker
		Private m_SearchProvider As DeviceSearcher
		Private m_SearchingPort As CommDeviceInfo
		Private m_ThreadedPortCommunicator As DeviceCommunicator
		Private m_PortCommunicationThreadForerunner As FindDeviceOnAPortWorker

		Public Sub New(ByVal name As String, ByVal isBackground As Boolean, ByVal forerunner As FindDeviceOnAPortWorker, ByVal SearchProvider As Object, ByVal curPortInfo As CommDeviceInfo, ByVal curThreadspezificPortcommunicator As DeviceCommunicator)
			MyBase.New(name, isBackground, forerunner)
			' If the provider is not a DeviceSearcher, none of the fields are set and doWork does
			' nothing.
			If TypeOf (SearchProvider) Is DeviceSearcher Then
				m_SearchProvider = SearchProvider
				m_SearchingPort = curPortInfo
				m_ThreadedPortCommunicator = curThreadspezificPortcommunicator
				m_PortCommunicationThreadForerunner = forerunner
			End If
		End Sub

		''' <summary>
		''' This override wait for the max time on the given AutoResetEvent
		''' and then does the work
		''' </summary>
		Public Overrides Sub doWork()

			' Port workers don't wait on their forerunner, so all ports are probed at the same
			' time.
			If m_SearchProvider IsNot Nothing Then m_SearchProvider.SearchDeviceOnAPort(m_SearchingPort, m_ThreadedPortCommunicator)
		End Sub

		Public Overrides Sub cancel()
			MyBase.cancel()
		End Sub

		''' <summary>
		''' Closes the older workers first. This one is joined when no device is selected, or when its
		''' communicator belongs to the user-selected device, so that its search has ended before the
		''' device is used. The other workers end on their own.
		''' </summary>
		Public Sub closePort()

			Try
				' Recursing before joining makes the oldest worker handle its port first.
				If Not m_PortCommunicationThreadForerunner Is Nothing Then
					'look if the later started thread is already closed
					m_PortCommunicationThreadForerunner.closePort()
				End If

				If Not m_SearchProvider.SelectedDeviceIdentityByUser Is Nothing Then
					If Not m_SearchProvider.SelectedDeviceIdentityByUser.IsEmpty Then
						' Join blocks until this worker's loop sees m_SearchingCanceled turn True.
						If m_SearchProvider.SelectedDeviceIdentityByUser.PortSpezificCommunicator.Equals(m_ThreadedPortCommunicator) Then
							join()
						Else
							'port cannot closed because the thread should be active whith the selected device
						End If
					Else
						join()
					End If
				Else
					join()
				End If
			Catch ex As Exception
				log.ErrorFormat("Error in method closePort " + ex.ToString, ex.StackTrace)
			End Try
		End Sub

	End Class

#End Region

End Class
