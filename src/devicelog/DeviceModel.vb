Option Explicit On
Option Strict On
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports System.ComponentModel
Imports log4net


namespace devicelog
	''' <summary>
	''' Dieses Singleton bildet das Zentraler Datenzentrum.
	''' </summary>
    Public Class DeviceModel

#Region "declaration --------------------------------------------------------"
        ''' <summary>
        ''' One logger per declaring type, so log lines from this model are tagged with DeviceModel.
        ''' </summary>
        private shared readonly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

		''' <summary>
		''' Das Singleton
		''' </summary>
		Private shared instance As DeviceModel = Nothing

		''' <summary>
		''' aktuelle entdekte und gelesene Gerät
		''' </summary>
		Private m_currentDevice As BreathDevice

		''' <summary>
		''' Aktualisierung Logik
		''' </summary>
		Dim m_updateLogic As Updater

		''' <summary>
		''' der aktuellen Verbindungszustand
		''' </summary>
		Dim m_ConnectionState As OnlineState

		''' <summary>
		''' für Verbindung
		''' </summary>
		Dim m_PortCommunication As DeviceCommunicator

		''' <summary>
		''' für thread starten
		''' </summary>
		Private m_runningThreadsList As IList

		''' <summary>
		''' Das wird verwendet, um Diagnose und Therapiedaten Synchronization zu gewährleisten.
		''' </summary>
		Private Shared ReadOnly mylock As New System.Object()

		''' <summary>
		''' logs compliance and Therapy day lists sind fertig.
		''' </summary>
		Public Event FirstComplianceTherapyInterpreted As ComplianceTherapyInterpretedDelegate

		''' <summary>
		''' next's logs compliance and Therapy day lists sind fertig.
		''' </summary>
		Public Event NextComplianceTherapyInterpreted As NextComplianceTherapyInterpretedDelegate

		''' <summary>
		''' alle logs compliance and Therapy day lists sind fertig.
		''' </summary>
		Public Event AllComplianceTherapyInterpretationDone As AllComplianceTherapyInterpretationDoneDelegate

		''' <summary>
		''' die logs compliance and Therapy für einzelnen Tag sind fertig.
		''' </summary>
		Public Event OnLogsComplianceTherapyInterpreted As OnComplianceTherapyInterpretedDelegate

		''' <summary>
		''' compliance und Therapy daten gelöscht sind
		''' </summary>
		Public Event ComplianceTherapyDelete As ComplianceTherapyDeleteDelegate

		''' <summary>
		''' wenn neue Therapie tage erzeugt werden.
		''' </summary>
		Public Event TherapyDaySelected As TherapyDaySelectedDelegate

		''' <summary>
		''' therapy zeit change.
		''' </summary>
		Public Event TherapyTimeFilterChanged As TherapyFilterDelegate

		''' <summary>
		''' event filtered zeit change.
		''' </summary>
		Public Event EventTimeFilterChanged As EventsFilterDelegate

		''' <summary>
		''' statistic data sind fertig.
		''' </summary>
		Public Event PreparingStatisticFinished As PreparedStatisticDelegate

#End Region ' declaration

#Region "Thread worker classes --------------------------------------------"
		''' <summary>
		''' lokale ThreadWorker Klasse, verarbeitet die Verwendung von ThreadWorker, um die Wartezeit zwischen
		''' Diagnose- und Therapiefertig verursacht
		''' </summary>
		Private Class ComplianceTherapyWorker
			Inherits ThreadWorker
			Private m_rawDeviceLogsData As DeviceRawData
			Private m_firstEntry As Boolean
			Private m_curDataFilePath As String

			''' <summary>
			''' Konstruktor
			''' </summary>
			Public Sub New(ByVal name As String, ByVal isBackround As Boolean, ByVal forerunner As ThreadWorker, ByVal firstEntry As Boolean, ByVal curPath As String, ByVal aDeviceLogsData As DeviceRawData)
				MyBase.new(name, isBackround, forerunner)
				m_rawDeviceLogsData = aDeviceLogsData
				m_firstEntry = firstEntry
				m_curDataFilePath = curPath
			End Sub


			''' <summary>
			''' Methode dafür, dass die Arbeit der Thread Initialisierung auf.
			''' </summary>
			Public Overrides Sub doWork()
				' Workers form a chain: each one blocks until the worker queued before it has
				' signalled. Interpretations therefore run one at a time, in the order
				' interpretDeviceLogs was called.
				If Not Me.Forerunner Is Nothing Then
					Me.Forerunner.ResetEvent.WaitOne()
				End If
				' The device can be cleared while this worker waits; in that case nothing is
				' interpreted, but the worker still signals below.
				Dim curDevice As BreathDevice = DeviceModel.getInstance().CurrentDevice
				Try
					If Not curDevice Is Nothing Then
						curDevice.DeviceLogs.interpretDeviceLogs(m_firstEntry, m_curDataFilePath, m_rawDeviceLogsData)
					End If
				Finally
					' This must run on every path. A worker that never signals would block every later
					' worker in the chain forever.
					Me.m_resetEvent.Set()
					Me.m_running = False
				End Try
			End Sub

			''' <summary>
			''' diese Methode wird aufgerufen, wann zu worker gesagt wird, dass die Ausführung zu stoppen.
			''' </summary>
			Public Overrides Sub cancel()
				' The base cancel runs first, then the running log interpretation is told to stop.
				MyBase.cancel()
				'cancels log determine
				If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
					DeviceLogs.cancel()
				End If
			End Sub
		End Class
#End Region ' ThreadWorker classes

#Region "Properties ------------------------------------------------------"

		''' <summary>
		''' gibt die Instanz der DeviceModel  zurück
		''' </summary>
		''' <returns> das DeviceModel singleton</returns>
        Public Shared Function getInstance() As DeviceModel
            ' Workers call getInstance from background threads, so the check and the creation
            ' share one lock. Without it, two threads could each build a separate model and split
            ' the event listeners between them.
            SyncLock DeviceModel.mylock
				If instance Is Nothing Then
					instance = new DeviceModel()
				End If
				return instance
            End SyncLock
		End Function

		''' <summary>
		''' Kapselt Kundennummer/GeräteTyp-Upload Logik
		''' </summary>
		Public ReadOnly Property Updater() As Updater
			Get
				Return  m_updateLogic
			End Get
		End Property

		''' <summary>
		''' das aktuellen Gerät
		''' </summary>
		Public Property CurrentDevice() As BreathDevice
			Get
				Return Me.m_currentDevice
			End Get

			Set(ByVal Value As BreathDevice)
				'wurde vom Anwender ein anderes Gerät registriert, so ist der Cache zu löschen
				If Not m_currentDevice Is Nothing And Value Is Nothing Then
					clearAllLogs()
					'nach einem Geräteabbruch soll das dynamische Ändern von Properties verhindert werden
					m_currentDevice.ClearDynPropertys()
				ElseIf Not m_currentDevice Is Nothing And Not Value Is Nothing Then
					' Reconnecting the same device keeps its logs; only a different device
					' discards them.
					If (Not m_currentDevice.EqualsComplete(Value)) Then
						'beim Verbinden eines anderen Gerätes müssen die Daten des bisherigen Gerätes unbrauchbar gemacht werden
						'damit der Anwender darauf hingewiesen wird, daß erst zu syncen ist
						clearAllLogs()
					End If
				End If

				'Registrieren UnRegistrieren ist Notwendig, Logs akualisieren automatically im Model
				unRegisterListener()
				Me.m_currentDevice = Value
				If Me.m_currentDevice Is Nothing Then
					log.InfoFormat(">> current device changed to: {0}", "no device")
				Else
					log.InfoFormat(">> current device changed to: {0}", Me.m_currentDevice.ToString())
				End If
				registerListener()
			End Set
		End Property

		''' <summary>
		''' für Kommunikation mit Gerät
		''' </summary>
		Public Property PortCommunication() As DeviceCommunicator
			Get
				Return m_PortCommunication
			End Get

			Set(ByVal Value As DeviceCommunicator)
				m_PortCommunication = Value
			End Set
		End Property

		''' <summary>
		''' der aktuellen Verbindungszustand
		''' </summary>
		Public Property ConnectionState() As OnlineState
			Get
				Return m_ConnectionState
			End Get

			Set(ByVal Value As OnlineState)
				m_ConnectionState = Value
			End Set
		End Property

#End Region ' Properties

		Private Sub New()
			m_PortCommunication = New devicecom.DeviceCommunicator()
			m_runningThreadsList = new ArrayList()
			m_updateLogic = New Updater()
		End Sub

#Region "Methods ------------------------------------------------------"

		''' <summary>
		''' Dieser Funktion wird aufgerufen, wenn die Verbindung zu einem Gerät unterbrochen wird oder
		''' neue Port zur Schnittstelle austauschen wurde, welche nicht die selbe Geräte ist.
		''' in diesem Fall werden die bereits heruntergeladenen Daten des alten Geräts in der App verworfen
		''' </summary>
		Public Sub cancelLogsDetermining()

			' Finished workers are never removed from the list, so this also cancels workers that
			' are already done. The list is only emptied here.
			If m_runningThreadsList.Count > 0 Then
				log.DebugFormat("logs determine canceled")
				For Each cancelThread As ThreadWorker In m_runningThreadsList
					cancelThread.cancel()
				Next
				' After clearing, the next worker starts with no forerunner and does not wait on a
				' cancelled chain.
				m_runningThreadsList.Clear()
			End If
		End Sub


        ''' <summary>
        ''' die Diagnose und die Therapie Bestimmung logik external zugänglich zu machen.
        ''' </summary>
        ''' <param name="firstEntry"> die erste Schritt der Auswertung ist</param>
        ''' <param name="curPath"> die vorherige Anlagepfad</param>
        ''' <param name="aDeviceLogsData"> Logs Daten</param>
        Public Sub interpretDeviceLogs(ByVal firstEntry As Boolean, ByVal curPath As String, ByVal aDeviceLogsData As DeviceRawData)

            ' A first entry starts a new run: the old chain is cancelled and emptied, so the new
            ' worker has no forerunner.
            If firstEntry Then
                'Logs bestimmung wurde erneut gestarted, vorige bestimmungsthread muss gecancelt werden.
                cancelLogsDetermining()
            End If

            Dim lastThread As ThreadWorker
		    ' The new worker waits on the most recently queued worker, whether or not that one has
		    ' finished.
		    If m_runningThreadsList.Count > 0 Then
			    lastThread = CType(m_runningThreadsList(m_runningThreadsList.Count - 1), ThreadWorker)
		    Else
		        lastThread = Nothing
		    End If
			Dim thread As ComplianceTherapyWorker = New ComplianceTherapyWorker("threadComplianceTherapyWorker", True, lastThread, firstEntry, curPath, aDeviceLogsData)
			' The worker is listed before it starts, so a cancel issued right away still reaches
			' it.
			m_runningThreadsList.Add(thread)
			thread.start()
		End Sub


        Private Sub clearAllLogs()
            If Not Me.CurrentDevice Is Nothing Then
                Me.CurrentDevice.DeviceLogs.clearMemoryLogs()
            End If
        End Sub

        ''' <summary>
        ''' regestrieren alle Listener EventHandlers.
        ''' </summary>
	    Private Sub registerListener()
			If Not Me.CurrentDevice Is Nothing Then
				With Me.CurrentDevice.DeviceLogs
					AddHandler .FirstNewComplianceTherapyInterpreted, AddressOf OnFirstComplianceTherapyInterpreted
					AddHandler .NextNewComplianceTherapyInterpreted, AddressOf OnNextComplianceTherapyInterpreted
					AddHandler .LogsComplianceTherapyInterpreted, AddressOf OnLogsComplianceTherapyDayInterpreted
					AddHandler .ComplianceTherapyDelete, AddressOf OnComplianceTherapyDeleted
					AddHandler .TherapyDaySelected, AddressOf OnTherapyDaysSelected
					' Handlers are attached to the objects present at registration time;
					' unRegisterListener must remove exactly the same set.
					AddHandler DeviceLogs.TherapyTimeFilterChanged, AddressOf OnTherapyTimeFilterChanged
					AddHandler DeviceLogs.EventTimeFilterChanged, AddressOf OnEventTimeFilterChanged
					AddHandler .StatisticModel.StatisticPreparationFinished, AddressOf OnStatisticPrepared
				End With
			End If
		End Sub

		''' <summary>
		''' unregesrieren alle Listener EventHandlers.
		''' </summary>
	    Private Sub unRegisterListener()
			If Not Me.CurrentDevice Is Nothing Then
				With Me.CurrentDevice.DeviceLogs
					RemoveHandler .FirstNewComplianceTherapyInterpreted, AddressOf OnFirstComplianceTherapyInterpreted
					RemoveHandler .NextNewComplianceTherapyInterpreted, AddressOf OnNextComplianceTherapyInterpreted
					RemoveHandler .LogsComplianceTherapyInterpreted, AddressOf OnLogsComplianceTherapyDayInterpreted
					RemoveHandler .ComplianceTherapyDelete, AddressOf OnComplianceTherapyDeleted
					RemoveHandler .TherapyDaySelected, AddressOf OnTherapyDaysSelected
					RemoveHandler DeviceLogs.TherapyTimeFilterChanged, AddressOf OnTherapyTimeFilterChanged
					RemoveHandler DeviceLogs.EventTimeFilterChanged, AddressOf OnEventTimeFilterChanged
					RemoveHandler .StatisticModel.StatisticPreparationFinished, AddressOf OnStatisticPrepared
				End With
			End If
		End Sub

#End Region ' Methods

#Region "Event method handler ------------------------------------------"

		''' <summary>
		''' löst die neue Therapie tage erzeugt wird.
		''' </summary>
		''' <remarks>TherapyDaySelected</remarks>
        Private Sub OnTherapyDaysSelected()
			log.InfoFormat("therapy days selected")
			RaiseEvent TherapyDaySelected()
		End Sub


        ''' <summary>
        ''' Dieser EventHandler erzwingt EZM-Statistikviews zu aktualisieren.
        ''' </summary>
        Public Sub UpdateEZM_StatisticViews()
            ' Raises the same event as OnTherapyDaysSelected, but without a log entry.
            RaiseEvent TherapyDaySelected()
        End Sub


		''' <summary>
		''' löst die Vorbereitungen des Compliance und Therapie Logik wiederholt werden.
		''' </summary>
		''' <remarks>ComplianceTherapyDelete</remarks>
        Private Sub OnComplianceTherapyDeleted()
			log.InfoFormat("deleting old compliance/therapy data")
			RaiseEvent ComplianceTherapyDelete()
		End Sub

		''' <summary>
		''' löst die Vorbereitungen des ersten Compliance und Therapie Logik fertig abgeschlossen wird. FirstComplianceTherapyInterpreted
		''' </summary>
		''' <remarks>FirstNewComplianceTherapyInterpreted</remarks>
        Private Sub OnFirstComplianceTherapyInterpreted()
			log.InfoFormat("preparing compliance/therapy data ready")
			RaiseEvent FirstComplianceTherapyInterpreted()
		End Sub

		''' <summary>
		''' löst die Vorbereitungen des folgenden Compliance und Therapie Logik fertig abgeschlossen wird. NextComplianceTherapyInterpreted
		''' </summary>
		''' <remarks>NextNewComplianceTherapyInterpreted</remarks>
        Private Sub OnNextComplianceTherapyInterpreted()
			log.InfoFormat("preparing next compliance/therapy data ready")
			RaiseEvent NextComplianceTherapyInterpreted()
		End Sub

		''' <summary>
		''' löst die Vorbereitungen des Compliance und Therapie Log abgeschlossen tag für tag wird.
		''' </summary>
		''' <remarks>LogsComplianceTherapyInterpreted</remarks>
        Public Sub OnLogsComplianceTherapyDayInterpreted() 
			RaiseEvent OnLogsComplianceTherapyInterpreted()
		End Sub


		''' <summary>
		''' löst die Vorbereitungen des Compliance und Therapie Log letzte Tage abgeschlossen wird.
		''' </summary>
		''' <remarks>AllComplianceTherapyInterpretationDone</remarks>
        Public Sub OnAllLogsComplianceTherapyInterpretationDone() 
			' Not hooked up in registerListener; AllComplianceTherapyInterpretationDone is raised
			' only when this method is called.
			RaiseEvent AllComplianceTherapyInterpretationDone()
		End Sub


		''' <summary>
		''' löst die Therapie zeit change.
		''' </summary>
		''' <remarks>TherapyTimeFilterChanged</remarks>
        Private Sub OnTherapyTimeFilterChanged()
            log.InfoFormat("therapy filtered")
			RaiseEvent TherapyTimeFilterChanged()
		End Sub

		''' <summary>
		''' löst die Ereignis Zeitfilterung abgeschlossen wird.
		''' </summary>
		''' <remarks>EventTimeFilterChanged</remarks>
        Private Sub OnEventTimeFilterChanged()
			log.InfoFormat("events filtered")
			RaiseEvent EventTimeFilterChanged()
		End Sub

		''' <summary>
		''' löst die statistic daten sind fertig.
		''' </summary>
		''' <remarks>StatisticPreparationFinished</remarks>
        Private Sub OnStatisticPrepared()
			log.InfoFormat("statistic prepared")
			RaiseEvent PreparingStatisticFinished()
		End Sub

#End Region ' Event method handler

	End Class
End Namespace
