' Runs a subclass's doWork on its own named thread, which can be made a background thread. The
' constructor only creates the thread. start launches it unless cancel was called first, and join
' blocks until doWork returns. cancel only logs and sets a flag, so doWork must check IsCanceled
' itself. The unsignaled reset event and the forerunner are only stored for subclasses.
Imports System.Threading
Imports System.Reflection
Imports log4net


Namespace common

	Public MustInherit Class ThreadWorker

		Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

		Protected m_resetEvent As ManualResetEvent
		Private m_thread As Thread
		Private m_forerunner As ThreadWorker
		Protected m_running As Boolean
		Private m_canceled As Boolean

		Sub New(ByVal name As String, ByVal isBackround As Boolean, ByVal forerunner As ThreadWorker)
			m_forerunner = forerunner
			m_resetEvent = New ManualResetEvent(False)
			m_thread = New Thread(AddressOf doWork)
			m_thread.Name = name
			m_thread.IsBackground = isBackround
		End Sub

		ReadOnly Property Forerunner() As ThreadWorker
			Get
				Return m_forerunner
			End Get
		End Property

		ReadOnly Property IsRunning() As Boolean
			Get
				Return m_running
			End Get
		End Property

		ReadOnly Property IsCanceled() As Boolean
			Get
				Return m_canceled
			End Get
		End Property

		Public Sub start()
			If m_canceled = False Then
				m_running = True
				' A Thread can be started only once, so calling start a second time throws.
				m_thread.Start()
			End If
		End Sub
		ReadOnly Property ResetEvent() As ManualResetEvent
			Get
				Return m_resetEvent
			End Get

		End Property

		Public Sub join()
			m_thread.Join()
		End Sub

		Public Overridable Sub cancel()
			log.InfoFormat("thread {0} canceled", m_thread.Name)
			m_canceled = True
		End Sub

		Public MustOverride Sub doWork()

	End Class
End Namespace
