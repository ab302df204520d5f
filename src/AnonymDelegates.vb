''' <summary>
''' Handlers receive the identity of the detected device but no sender.
''' </summary>
Public Delegate Sub DeviceDetectedDelegate(ByVal detectedDeviceInformation As devicedef.DeviceIdentity)
Public Delegate Sub LanguageChangedDelegate()

Namespace devicecom

Public Delegate Sub RealtimeStartedDelegate()

Public Delegate Sub RealtimeStoppedDelegate()

''' <summary>
''' raised if a parameter is changed
''' </summary>
Public Delegate Sub ParameterChangedDelegate()

''' <summary>
''' These signals pass no arguments, so a handler must keep its own reference to the source to read
''' what changed.
''' </summary>
Public Delegate Sub WrongRealtimeDataDelegate()
Public Delegate Sub DataReadDelegate()
Public Delegate Sub ConnectionCheckStartDelegate()
Public Delegate Sub ConnectionCheckStopDelegate()
Public Delegate Sub ConnectionLoseDelegate()
Public Delegate Sub DeviceConnectionChangedDelegate()
Public Delegate Sub SetProgressCommentDelegate(ByVal comment As String)
Public Delegate Sub RealtimeDelegate()
''' <summary>
''' Unlike UpdateInfoDelegate, this one carries an Updater.ChangingInfo in place of an append flag.
''' </summary>
Public Delegate Sub UpdateInfoChangeDelegate(ByVal updateInfoText As String, ByVal ChangingInfo As Updater.ChangingInfo)
Public Delegate Sub UpdateInfoDelegate(ByVal updateInfoText As String, ByVal append As Boolean)
Public Delegate Sub DebugDataWorkerFinishedDelegate()

End Namespace

Namespace devicelog

	''' <summary>
	''' raised after a therapy is interpreted and what happens with the maximum nr of therapies for the day
	''' it should open the therapy overview
	''' </summary>
	Public Delegate Sub OnComplianceTherapyInterpretedDelegate()

	''' <summary>
	''' raised after a therapy is interpreted and the maximum nr of therapies for the day is not reached
	''' it will start the next therapy interpretation
	''' </summary>
	Public Delegate Sub NextComplianceTherapyInterpretedDelegate()

	''' <summary>
	''' raised when all dates are interpreted. it is signalisized that the therapy selection should be intialised
	''' </summary>
	Public Delegate Sub AllComplianceTherapyInterpretationDoneDelegate()

	''' <summary>
	''' Like the devicecom signals, these carry no data, so the handler reads whatever it needs from
	''' the source.
	''' </summary>
	Public Delegate Sub TherapyFilterDelegate()
	Public Delegate Sub PreparedStatisticDelegate()
	Public Delegate Sub EventsFilterDelegate()
	Public Delegate Sub TherapyDaySelectedDelegate()
	Public Delegate Sub ComplianceTherapyInterpretedDelegate()
	Public Delegate Sub ComplianceTherapyDeleteDelegate()

	''' <summary>
	''' event is raised if the check box is checked/unchecked that passes the value
	''' </summary>
	Public Delegate Sub selectAllTherapyDaysDelegate(ByVal selected As Boolean)
End Namespace
