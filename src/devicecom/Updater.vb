Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.gui
Imports System.Globalization
Imports de.quateno.Util
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection

Namespace devicecom
Public Class Updater

    ''' <summary>
    ''' The logger is named after the declaring type found through reflection, so every entry
    ''' written by this class goes to one log4net logger.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

#Region "-- Declarations --"

    ''' <summary>
    ''' The base values are 0, 1 and 2, and INSERT, APPEND and OVERWRITE are aliases holding the
    ''' same values, so a value compares equal under either name.
    ''' </summary>
    Public Enum ChangingInfo
        start = 0
        changing = 1
        finish = 2
        ' the names the update form uses: INSERT starts a progress text, APPEND replaces it,
        ' OVERWRITE finishes it
        INSERT = start
        APPEND = changing
        OVERWRITE = finish
    End Enum

    ''' <summary>
    ''' Each step of a run raises this twice. The first call carries the step text and the second
    ''' carries a result text ending in a newline, with dots raised singly while polling, so joining
    ''' the fragments in order gives one line per step. It is raised on the worker thread, so
    ''' handlers run there.
    ''' </summary>
    Public Event UpdateInfo As UpdateInfoDelegate

    Public Event UpdateFinished As UpdateFinishedDelegate
    Public Event SearchFinished As SearchFinishedDelegate
    Public Event StartProcess As StartProcessDelegate
    Public Event RestoreFinished As RestoreFinishedDelegate

    ''' <summary>
    ''' These private delegates are started with BeginInvoke, which runs the worker on a thread-pool
    ''' thread. The finished events are therefore raised from that thread, not from the thread that
    ''' called the public start method.
    ''' </summary>
    Private Delegate Sub UpdateDelegate(ByVal cmdOffset As DeviceGroupId, ByVal desiredDevice As BreathDevice, ByVal searchedManualPort As CommDevice)
    Private Delegate Sub SearchingDelegate()
    Private Delegate Sub RestoreDelegate()

    Public Delegate Sub UpdateFinishedDelegate()
    Public Delegate Sub SearchFinishedDelegate()
    Public Delegate Sub RestoreFinishedDelegate()
    Public Delegate Sub StartProcessDelegate()

    ''' <summary>
    ''' Replaced by every search, capture and re-identification, so a failed identify leaves it
    ''' Nothing. Later steps test it for Nothing before sending anything to the device.
    ''' </summary>
    Private m_currentDevice As BreathDevice = Nothing

    ''' updatefile from disk
    Private m_updateData As Byte()

    ''' recident device flashdata
    Private m_readedFlashData As Byte()

    ''' saved device flashdata
    Private m_savedFlashedData As Byte()

    ''' saved device settings
    Private m_savedSettingsData As Byte()

    ''' saved flash data present
    Private m_savedOldFlash As Boolean

    ''' saved parameter settings present
    Private m_ParameterSaved As Boolean

    ''' <summary>
    ''' True after an identify done in update mode or a successful switch into update mode, and
    ''' False after an identify done in application mode or a successful application start. The
    ''' cancel, fault and catch paths read it to decide whether the device must be sent back to
    ''' application mode.
    ''' </summary>
    Private m_processorInUpdateMode As Boolean
    ''' <summary>
    ''' Written through UpdateRunningW. The exit paths of an update run set it False before raising
    ''' UpdateFinished, and some of them do so before a final wait.
    ''' </summary>
    Private m_updateRunning As Boolean
    ''' <summary>
    ''' Set True only at the end of an update run whose sales version step succeeded or did not
    ''' apply. It is cleared when an update or search starts and in the update catch block.
    ''' </summary>
    Private m_updateSucceed As Boolean
    ''' <summary>
    ''' Set before the search worker starts and cleared when it ends, whether a device was found,
    ''' none was found or an exception occurred.
    ''' </summary>
    Private m_searchRunning As Boolean
    ''' <summary>
    ''' Written through RestoreRunningW and cleared on each exit of the restore worker, including
    ''' the cancel path in cancelRestore.
    ''' </summary>
    Private m_restoreRunning As Boolean
    ''' <summary>
    ''' Set True only when the restore worker's final version check passes.
    ''' </summary>
    Private m_restoreSucceed As Boolean

    ''' <summary>
    ''' The port on which a device last answered in identifyUpdatebleDevice. getDeviceIDOnKnownPort
    ''' and the update worker reopen this port when the port communication is closed.
    ''' </summary>
    Private m_updatePort As CommDeviceInfo
    ''' <summary>
    ''' Set by saveFlash to the group of the device whose flash was backed up. Restore and
    ''' faultUpdateHandling add it to the identity command, so it has to match the device the backup
    ''' came from.
    ''' </summary>
    Private m_DeviceTypeOfLastSavedData As DeviceGroupId = DeviceGroupId.NO_DEVICE_GROUP
    ''' <summary>
    ''' Set by identifyDeviceOnConcreteComPort from the command that got a recognized answer. The
    ''' update worker adds it to DEVICE_IDENTITY, so later identifies address the same kind of
    ''' device.
    ''' </summary>
    Private m_DeviceTypeOfUpdateDevice As DeviceGroupId = DeviceGroupId.NO_DEVICE_GROUP
    ''' <summary>
    ''' Request flag written through Cancel. The workers poll it between steps through cancelUpdate
    ''' or cancelRestore, and their finally blocks set it back to False.
    ''' </summary>
    Private m_cancel As Boolean
    ''' <summary>
    ''' Also toggled by identifyDeviceOnConcreteComPort around each identity request, which saves
    ''' and restores the previous value in application-mode identifies.
    ''' </summary>
    Private m_updateInProgress As Boolean

    ''' <summary>
    ''' The sales version of the update file chosen by searchForUpdateFile, in units such as 3.1, or
    ''' -1 when no file fits. It fills the confirmation text and, multiplied by 1000, is written
    ''' into the device's parameter block.
    ''' </summary>
    Private m_firmwareVersion As Single

#End Region

#Region "-- Resource Strings --"
    ''' <summary>
    ''' Filled by getCurrentResourceStrings. Each field's number is the index looked up in the
    ''' language table, except m_resource47, which reads index 48, and m_resource48, which reads
    ''' index 29 of the menu table and gets dots appended.
    ''' </summary>
    Private m_resource0 As String
    Private m_resource6 As String
    Private m_resource7 As String
    Private m_resource8 As String
    Private m_resource9 As String
    Private m_resource10 As String
    Private m_resource11 As String
    Private m_resource12 As String
    Private m_resource13 As String
    Private m_resource14 As String
    Private m_resource15 As String
    Private m_resource16 As String
    Private m_resource17 As String
    Private m_resource18 As String
    Private m_resource19 As String
    Private m_resource20 As String
    Private m_resource21 As String
    Private m_resource22 As String
    Private m_resource23 As String
    Private m_resource24 As String
    Private m_resource25 As String
    Private m_resource29 As String
    Private m_resource30 As String
    Private m_resource31 As String
    Private m_resource33 As String
    Private m_resource34 As String
    Private m_resource35 As String
    Private m_resource36 As String
    Private m_resource38 As String
    Private m_resource42 As String
    Private m_resource43 As String
    Private m_resource44 As String
    Private m_resource45 As String
    Private m_resource46 As String
    Private m_resource47 As String
    Private m_resource48 As String
    Private m_resource49 As String
    Private m_resource50 As String
    Private m_resource51 As String
    Private m_resource52 As String
#End Region

    ''' <summary>
    ''' The texts are read once here. updateResources reads them again, so a language change reaches
    ''' this class only after that call.
    ''' </summary>
    Public Sub New()
        getCurrentResourceStrings()
    End Sub

#Region "-- properties --"

    ''' <summary>
    ''' the current device which is take part of the update process
    ''' </summary>
    Public ReadOnly Property CurrentDevice() As BreathDevice
        Get
            ' Nothing after updateProcessClosedByUser, after an identify that got no recognized
            ' answer, and after two failed flash writes, which clear it before
            ' faultUpdateHandling.
            Return m_currentDevice
        End Get
    End Property


    ''' <summary>
    '''   changed flag to know that the SAM controller is in update mode or not
    ''' </summary>
    Public ReadOnly Property ProcessorInUpdateMode() As Boolean
        Get
            ' Besides the worker's own checks, cancelUpdate, cancelRestore and both catch or
            ' finally paths read this to restart the application when a run stops midway.
            Return m_processorInUpdateMode
        End Get
    End Property

    ''' <summary> 
    ''' gibt an ob ein updateprozess gerade aktiv ist oder nicht 
    ''' </summary>
    Public ReadOnly Property IsUpdateRunning() As Boolean
        Get
            ' Becomes True synchronously in startUpdate, before the worker thread begins, so a
            ' caller polling it right after startUpdate already sees True.
            Return m_updateRunning
        End Get
    End Property

    ''' <summary>
    ''' Depicts wether the other alles contol thread is update mode and should not be used.
    ''' It depicts that if the update process was succesfull or not.
    ''' </summary>
    Public Property IsUpdateInProgress() As Boolean
        Set(value As Boolean)
            ' Logs only when the value actually changes. The identify routine flips it around each
            ' request, so repeated writes of the same value stay out of the log.
            If m_updateInProgress <> value Then
                log.DebugFormat(">> change update in progress property: {0}", value.ToString)
                m_updateInProgress = value
            End If
        End Set
        Get
            Return m_updateInProgress
        End Get
    End Property
    ''' <summary> 
    ''' gibt an ob der update erfolgreich war oder nicht 
    ''' </summary>
    Public ReadOnly Property UpdateSucceed() As Boolean
        Get
            ' Reset by UpdateRunningW and SearchRunningW when a run starts, so it only describes
            ' the most recent finished update.
            Return m_updateSucceed
        End Get
    End Property

    ''' <summary>
    ''' gibt an ob der suchprozess für update angeschaltet ist oder nicht
    ''' </summary>
    Public ReadOnly Property SearchRunning() As Boolean
        Get
            ' True from searchUpdateDevice until the search worker raises SearchFinished.
            Return m_searchRunning
        End Get
    End Property


    ''' <summary>
    ''' if the eeprom is overwritten and the old software was save, then True
    ''' </summary>
    Public ReadOnly Property SavedOldSoftware() As Boolean
        Get
            ' True only when saveFlash kept a copy of the flash read from the device, which
            ' happens only for runs started with NO_DEVICE_GROUP.
            Return m_savedOldFlash
        End Get
    End Property

    ''' <summary>
    ''' gibt an ob der restore mode aktiv ist oder nicht
    ''' </summary>
    Public ReadOnly Property RestoreRunning() As Boolean
        Get
            ' True from restoreOldDeviceSoftware until the restore worker raises RestoreFinished,
            ' or until cancelRestore clears it.
            Return m_restoreRunning
        End Get
    End Property

    ''' <summary>
    ''' gibt an ob der restore erfolgreich war oder nicht
    ''' </summary>
    Public ReadOnly Property RestoreSuccess() As Boolean
        Get
            ' Reset to False each time a restore starts and set True only by a successful version
            ' check at its end.
            Return m_restoreSucceed
        End Get
    End Property

    ''' <summary>
    '''   gets the canceled state of an thread.
    ''' </summary>
    Public ReadOnly Property Canceled() As Boolean
        Get
            ' Stays True after a cancel until a worker's finally block or the next start clears
            ' it.
            Return m_cancel
        End Get
    End Property

    ''' <summary>
    '''   setter for canceled state of an thread.
    ''' </summary>
    ''' <value>
    '''   [true|false]
    ''' </value>
    ''' <remarks>
    '''   th better way is to cancel the background worker thread through
    '''   background woker property
    ''' </remarks>
    Public WriteOnly Property Cancel() As Boolean
        Set(ByVal value As Boolean)
            ' Only a True value is logged, because the finally blocks write False at the end of
            ' every run.
            If value Then
                log.InfoFormat("canceled update by user")
            End If
            m_cancel = value
            ' The same flag is copied into the port communication object, so the port layer sees a
            ' cancel request as well as this class.
            If DeviceModel.getInstance().PortCommunication IsNot Nothing Then
                DeviceModel.getInstance().PortCommunication.Cancel = value
            End If
        End Set
    End Property

    ''' <summary>
    '''   setter for update running
    ''' </summary>
    Private WriteOnly Property UpdateRunningW() As Boolean
        Set(ByVal value As Boolean)
            ' Setting True starts a clean run: the saved parameter and flash flags and the success
            ' flag are dropped, and a cancel left over from an earlier run is cleared. Setting
            ' False changes only the running flag and leaves a pending cancel in place.
            m_updateRunning = value
            If value Then
                m_ParameterSaved = False
                m_savedOldFlash = False
                m_updateSucceed = False
                Cancel = False
            End If
        End Set
    End Property

    ''' <summary>
    '''   setter for restore running
    ''' </summary>
    Private WriteOnly Property RestoreRunningW() As Boolean
        Set(ByVal value As Boolean)
            ' As with UpdateRunningW, a True value also clears any earlier cancel, so a restore is
            ' not stopped by a request made before it began.
            m_restoreRunning = value
            If value Then
                m_restoreSucceed = False
                Cancel = False
            End If
        End Set
    End Property

    ''' <summary>
    '''   setter for search running
    ''' </summary>
    Private WriteOnly Property SearchRunningW() As Boolean
        Set(ByVal value As Boolean)
            ' Starting a search invalidates the previous update result.
            m_searchRunning = value
            If value Then
                m_updateSucceed = False
            End If
        End Set
    End Property

    ''' <summary>
    '''   the manual searched port
    ''' </summary>
    Private Property UpdatePort() As CommDeviceInfo
        Get
            ' Holds the port from the last successful identification. It stays Nothing until a
            ' device has answered on some port.
            Return m_updatePort
        End Get
        Set(ByVal value As CommDeviceInfo)
            m_updatePort = value
        End Set
    End Property

    ''' <summary>
    '''   device type of the saved data area
    ''' </summary>
    Private Property DeviceTypeOfLastSavedData() As DeviceGroupId
        Get
            ' Read only by the restore worker and faultUpdateHandling, which add it to the
            ' identity command.
            Return m_DeviceTypeOfLastSavedData
        End Get
        Set(ByVal value As DeviceGroupId)
            m_DeviceTypeOfLastSavedData = value
        End Set
    End Property

    ''' <summary>
    '''   Device type of the update device.
    ''' </summary>
    Private Property DeviceTypeOfUpdateDevice() As DeviceGroupId
        Get
            ' Added to DEVICE_IDENTITY by the update worker. The group id acts as an offset on the
            ' base command byte.
            Return m_DeviceTypeOfUpdateDevice
        End Get
        Set(ByVal value As DeviceGroupId)
            m_DeviceTypeOfUpdateDevice = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Starts an asynchronous search. StartProcess is raised on the caller's thread, and
    ''' SearchFinished later on the worker thread once m_currentDevice holds the result.
    ''' </summary>
    Public Sub searchUpdateDevice()
        SearchRunningW = True
        RaiseEvent StartProcess()
        Dim search As New SearchingDelegate(AddressOf searchUpdateDeviceWorker)
        ' BeginInvoke queues the worker on the thread pool and returns at once, so this method
        ' does not wait for the search.
        search.BeginInvoke(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Scans every port for a device in application mode and stores the result in m_currentDevice.
    ''' The update worker also calls it synchronously when the port is closed and no port is
    ''' remembered.
    ''' </summary>
    Private Sub searchUpdateDeviceWorker()
        Dim dev As BreathDevice = Nothing
        Dim result As String
        Try
            log.DebugFormat(">begin device search ...")
            ' Passing Nothing as the port makes identifyUpdatebleDevice list all interfaces. The
            ' Byte argument Nothing is 0, which makes the identify routine try all four identity
            ' commands.
            dev = Me.identifyUpdatebleDevice(Nothing, False, Nothing)
            If dev Is Nothing Then
                result = "no device"
            Else
                ' At 9600 baud the user is warned, but the device is still stored and the search
                ' still counts as successful.
                If DeviceModel.getInstance().PortCommunication.BaudrateOfOpenPort = 9600 Then
                    Dim msg As String = ResourceTools.getResourceString(PRFrmMain.BootLng, 42, "Update can't be processed, because the transfer rate is too low. Please check the connection.")
                    MsgBox(msg, MsgBoxStyle.OkOnly, ProgName)
                End If
                result = dev.ToString
            End If
            log.InfoFormat("<end device search, found {0}", result)

            ' The device is stored only when no exception occurred. The catch path leaves the
            ' previous m_currentDevice unchanged.
            m_currentDevice = dev
            SearchRunningW = False
            RaiseEvent SearchFinished()
        Catch ex As Exception
            log.Error("error while search update devices", ex)
            SearchRunningW = False
            RaiseEvent SearchFinished()
        End Try
    End Sub

#Region "--- identify device ---"

    ''' <summary>
    ''' Tries one port or all ports and returns the first device that answers, remembering its port
    ''' in UpdatePort. Any exception is logged, and the method then returns whatever was found
    ''' before it, normally Nothing.
    ''' </summary>
    <SuppressMessage("Microsoft.Maintainability", "CA1502", MessageId:="DeviceCom")> _
    Private Function identifyUpdatebleDevice(ByVal desiredPort As CommDevice, ByVal identifyInUpdateMode As Boolean, ByVal identifyCommand As Byte) As BreathDevice
        Dim identifiedDevice As BreathDevice = Nothing

        Try
            Dim listOfPorts As IList

            ' With a desired port only that port is tried. Without one, all interfaces from the
            ' comm factory are tried in their listed order.
            If desiredPort IsNot Nothing Then
                listOfPorts = New ArrayList
                ' For this USB type the list is replaced by that class's own device listing, and
                ' the desired port itself is not added.
                If desiredPort.Type = CommFactory.CommType.USB_FTDI Then
                    ' special treatment of the FTDI based device
                    listOfPorts = New FTDI().listDevices()
                Else
                    listOfPorts.Add(desiredPort)
                End If
            Else
                listOfPorts = CommFactory.getComInterfaceList(True)
            End If

            For Each commDevInfo As CommDeviceInfo In listOfPorts
                ' A port that fails to open is skipped. A port that opens but gets no recognized
                ' answer is passed over, and the loop moves on to the next entry.
                If openPortForUpdate(commDevInfo) Then
                    identifiedDevice = Me.identifyDeviceOnConcreteComPort(identifyInUpdateMode, identifyCommand)
                    If identifiedDevice IsNot Nothing Then
                        ' Only a port that produced a device is remembered, so UpdatePort keeps
                        ' its old value when no port answers.
                        UpdatePort = commDevInfo
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error in Method identifyUpdatebleDevicesOnAllPorts " & ex.ToString, ex.StackTrace)
        End Try
        Return identifiedDevice
    End Function
#End Region

    ''' <summary>
    '''   check if the software on a connected device could be
    '''   updated. Only a CPAP device is possible to update.
    '''   which means :
    '''   compare device software with Updatesoftware.
    '''   Save System Settings and FLASH Data.
    '''   Check commandos and execute them.
    '''   Bring new Flash Data to Device
    '''   Restore Flash and system settings 
    ''' </summary>
    Public Sub startUpdate(ByVal deviceType As DeviceGroupId, ByVal desiredRemoteDevice As BreathDevice, ByVal desiredPort As CommDevice)
        ' Set before the worker starts, so IsUpdateRunning is True as soon as this returns, and a
        ' cancel left from a previous run cannot stop the new one.
        UpdateRunningW = True
        RaiseEvent StartProcess()
        Dim update As New UpdateDelegate(AddressOf startUpdateWorker)
        ' The three parameters go to startUpdateWorker unchanged. The call returns at once and the
        ' run ends with UpdateFinished.
        update.BeginInvoke(deviceType, desiredRemoteDevice, desiredPort, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Runs a full update on a worker thread. It confirms with the user, saves parameters, switches
    ''' the device into update mode, picks the highest fitting .hex file, reads, backs up, erases
    ''' and rewrites the flash, restarts the application, restores parameters and writes the sales
    ''' version. Each exit raises UpdateFinished once, either directly, through cancelUpdate or
    ''' through faultUpdateHandling.
    ''' </summary>
    <SuppressMessage("Microsoft.Maintainability", "CA1502", MessageId:="DeviceCom")> _
    Private Sub startUpdateWorker(ByVal deviceType As DeviceGroupId, ByVal desiredRemoteDevice As BreathDevice, ByVal desiredPort As CommDevice)

        ' Set once the saved settings show an SD-capable saving type. The finally block then shows
        ' the reinsert-card hint on every later exit, including cancel returns.
        Dim hasParaSettings As Boolean = False

        Try
            log.DebugFormat(">begin start update process ...")
            ' cancelUpdate already raises UpdateFinished and clears the running flag, so every
            ' cancel check in this method only needs to return.
            If cancelUpdate() Then Return
            '' if the device is already running in update mode direct
            If deviceType <> DeviceGroupId.NO_DEVICE_GROUP Then
                ''searching is not running necessarily
                If Not (captureDeviceInUpdate(deviceType, desiredPort)) Then
                    ' A deviceType other than NO_DEVICE_GROUP means the device is expected to be
                    ' in update mode already. The worker polls for it on the desired port instead
                    ' of using a previous search result.
                    UpdateRunningW = False
                    RaiseEvent UpdateFinished()
                    Return
                End If
            Else
                ''searching isn't running on the right port
                If Not (DeviceModel.getInstance().PortCommunication.IsOpen) Then
                    ' When the port is closed, the remembered port is reopened, but
                    ' m_currentDevice is left as it was. Only when no port is remembered does a
                    ' full search run synchronously on this thread, which also raises
                    ' SearchFinished.
                    If UpdatePort IsNot Nothing Then
                        Me.openPortForUpdate(UpdatePort)
                    Else
                        searchUpdateDeviceWorker()
                    End If
                End If
            End If
            ' A missing device ends the run here without touching the device.
            If CurrentDevice Is Nothing Then
                UpdateRunningW = False
                RaiseEvent UpdateFinished()
                Return
            End If

            ' First of two confirmations. Declining sets Cancel, which also reaches the port
            ' communication, before the run ends.
            If Not (MsgBox(m_resource10, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes) Then
                Cancel = True
                ''update is canceled by GUI over gui thread
                UpdateRunningW = False
                RaiseEvent UpdateFinished()
                Return
            End If
            If cancelUpdate() Then Return

            ' Only checks that the update folder holds at least one .hex file. Whether any file
            ' fits the device is decided later by searchForUpdateFile.
            RaiseEvent UpdateInfo(m_resource11, True)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''saving parameter settings from connected currentDevice

            Dim currentDev As BreathDevice = DirectCast(Me.CurrentDevice.Clone, BreathDevice)
            ' The clone is taken before the device is re-identified in update mode, so the file
            ' search later matches the identity and version the device reported at this point. A
            ' given desiredRemoteDevice replaces it.
            If desiredRemoteDevice IsNot Nothing Then
                currentDev = DirectCast(desiredRemoteDevice.Clone, BreathDevice)
            End If

            ''here update processing from file system
            Dim appDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" +
                                        CommonTools.getApplicationName() + "\Update"
            ' The same folder is built again in searchForUpdateFile: the user's Personal folder,
            ' the application name, then Update.
            Dim parentFolder As New DirectoryInfo(appDataPath)
            log.InfoFormat("Try to search update software in the following folder: " & parentFolder.ToString)

            Dim foundFiles As Boolean = False
            If parentFolder.Exists Then
                Dim updateFiles As FileInfo() = parentFolder.GetFiles("*.hex")
                foundFiles = updateFiles.Length > 0
            End If

            ' The run stops before the device is touched, and the user sees the failed marker, the
            ' no-files text and the update-failed text.
            If Not foundFiles Then
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)

                RaiseEvent UpdateInfo(m_resource12 & vbNewLine, True)

                RaiseEvent UpdateInfo(m_resource25 & vbNewLine, True)
                Thread.Sleep(50)
                UpdateRunningW = False
                RaiseEvent UpdateFinished()
                Return
            End If

            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' save EEPROM data : is not possible in locked state 
            If cancelUpdate() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not (ProcessorInUpdateMode) Then
                ' Parameters can only be read in application mode, so this block is skipped when
                ' the device already runs its updater. A second failure is only reported.
                ' m_ParameterSaved then stays False, and the later restore step is skipped.
                RaiseEvent UpdateInfo(m_resource13, True)
                If Not (saveParameterSettings()) Then
                    If Not (saveParameterSettings()) Then
                        RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    Else
                        RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                    End If
                Else
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'starting updater
                If cancelUpdate() Then Return
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'checking communication 
                RaiseEvent UpdateInfo(m_resource33, True)
                ' Waits until a CPAP device at version 2.14 or later has stopped writing to its SD
                ' card. If the wait fails, the device is not switched into update mode, and the
                ' next identity read in update mode decides whether the run goes on.
                If isSDwritingFinished() Then
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                    RaiseEvent UpdateInfo(m_resource14, True)
                    ' Two attempts are made. After the second failure faultUpdateHandling reports,
                    ' tries to restart the application and raises UpdateFinished.
                    If Not startDeviceInUpdateMode() Then
                        If Not startDeviceInUpdateMode() Then
                            RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                            faultUpdateHandling()
                            Return
                        Else
                            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                        End If
                    Else
                        RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                    End If
                Else
                    ' The same failed marker closes the communication-check line that m_resource33
                    ' opened.
                    log.DebugFormat(">> Waiting for SD writing failed!")
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                End If

            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If cancelUpdate() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            RaiseEvent UpdateInfo(m_resource15, True)
            ''reading device identity, to get device software version
            m_currentDevice = getDeviceIDOnKnownPort(True, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfUpdateDevice))
            ' The identity read just before this line ran in update mode with DEVICE_IDENTITY plus
            ' DeviceTypeOfUpdateDevice, which came from the last successful identification. It
            ' also sets ProcessorInUpdateMode from the answer.
            If CurrentDevice Is Nothing Then
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                faultUpdateHandling()
                Return
            End If

            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If cancelUpdate() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'searching suitable update file for current softwareversion
            RaiseEvent UpdateInfo(m_resource16, True)
            ' Also sets m_firmwareVersion, to the chosen file's version or to -1 when nothing
            ' fits.
            Dim docName As String = searchForUpdateFile(currentDev)
            If docName Is Nothing Then
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                RaiseEvent UpdateInfo(m_resource17 & vbNewLine, True)
                RaiseEvent UpdateInfo(m_resource25 & vbNewLine, True)
                ' Without a fitting file the device is sent back to application mode, with one
                ' retry. The running flag is cleared before the seven-second pause, so
                ' IsUpdateRunning is already False while UpdateFinished is still pending.
                If ProcessorInUpdateMode Then
                    If Not (startDeviceInApplicationMode(False)) Then
                        startDeviceInApplicationMode(False)
                    End If
                End If
                UpdateRunningW = False
                Thread.Sleep(7000)
                RaiseEvent UpdateFinished()
                Return
            End If

            If cancelUpdate() Then Return

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' old software will be replaced ?
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim noParameterSettings As Boolean = False

            Dim strDeviceFirmware As String
            ' For software below 3 the version shown is the one the device reported. Otherwise
            ' bytes 202 to 205 of the saved settings hold it in thousandths; for example, an Int32
            ' of 2855 is shown as 2.855.
            If Me.CurrentDevice.SoftwareVersion < 3 Then
                strDeviceFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(Me.CurrentDevice.SoftwareVersion, "###0.000"))
            Else
                If m_savedSettingsData IsNot Nothing Then
                    ' 206 bytes are needed so that the four bytes at offset 202 exist. Without
                    ' them the old version is unknown, and the shorter text with a single
                    ' placeholder is used.
                    If m_savedSettingsData.Length >= 206 Then
                        Dim swVersion As Integer = BitConverter.ToInt32(m_savedSettingsData, 202)
                        strDeviceFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(swVersion / 1000, "###0.000"))
                    Else
                        strDeviceFirmware = "unknown"
                        noParameterSettings = True
                    End If
                Else
                    strDeviceFirmware = "unknown"
                    noParameterSettings = True
                End If
            End If

            Dim message As String
            ' m_resource34 has two ??E placeholders and m_resource49 has one. completeText fills
            ' the first remaining placeholder on each call, so the old version goes in first and
            ' the new one second.
            If noParameterSettings Then
                message = m_resource49
            Else
                message = Me.completeText(Me.m_resource34, 0, strDeviceFirmware)
            End If

            ' The new version is the file's sales version from searchForUpdateFile. For example,
            ' 3.1 is shown as 3.100, so a full text reads old 2.855, new 3.100.
            strDeviceFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(m_firmwareVersion, "###0.000"))

            message = Me.completeText(message, 0, strDeviceFirmware)
            ' Second confirmation. Declining reports a user stop, returns the device to
            ' application mode if needed and ends the run without touching the flash.
            If Not (MsgBox(message, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes) Then
                Cancel = True
                RaiseEvent UpdateInfo(m_resource8 & " " & m_resource9 & vbNewLine, True)
                If ProcessorInUpdateMode Then
                    If Not (startDeviceInApplicationMode(False)) Then startDeviceInApplicationMode(False)
                End If
                Thread.Sleep(50)
                UpdateRunningW = False
                RaiseEvent UpdateFinished()
                Return
            Else
                RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
            End If

            'finds the actual device type situated for the update process

            If m_savedSettingsData IsNot Nothing Then
                ' Byte 199 of the saved settings is cast to the saving type. For FLEXTREND and
                ' eCPAP the user is asked to remove the SD card now, and the finally block asks to
                ' reinsert it.
                If m_savedSettingsData.Length >= 200 Then

                    Dim devType As Enum_EEPROMsavingType = DirectCast(m_savedSettingsData(199), Enum_EEPROMsavingType)
                    Select Case devType
                        Case Enum_EEPROMsavingType.FLEXTREND, Enum_EEPROMsavingType.eCPAP
                            hasParaSettings = True
                        Case Else
                    End Select
                End If
            End If


            If hasParaSettings Then
                MessageBox.Show(m_resource50, m_resource0, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            RaiseEvent UpdateInfo(m_resource31 & vbNewLine, True)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'reading EEPROM-DATA FROM DEVICE
            If cancelUpdate() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            RaiseEvent UpdateInfo(m_resource18, True)
            ' readFlash fills m_readedFlashData, whose length later sets the size of the image
            ' built from the file. A failure here ends the run before anything is erased.
            If Not (readFlash()) Then
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                faultUpdateHandling()
                Return
            Else
                RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
            End If
            ' saveFlash runs right after readFlash with no port call in between, because it copies
            ' the port communication's Data buffer, which at this point still holds the flash just
            ' read.
            If cancelUpdate() Then Return

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''saving eeprom data
            saveFlash(deviceType)
            If cancelUpdate() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'delete flash, write flash
            Dim failed As Integer = 0
            ' failed counts write failures and allows at most two passes. A successful write sets
            ' it to 2 to leave the loop, and a second pass runs only after the user confirms the
            ' retry.
            While failed < 2
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'soming worked during update process may reset currentDevice
                ' address device identity again
                m_currentDevice = getDeviceIDOnKnownPort(True, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfUpdateDevice))
                ' A lost identity inside the loop ends the run directly. Unlike the other failures
                ' here, faultUpdateHandling is not called, so no application restart is attempted.
                If CurrentDevice Is Nothing Then
                    UpdateRunningW = False
                    RaiseEvent UpdateFinished()
                    Return
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'new flash
                RaiseEvent UpdateInfo(m_resource20, True)
                ' The flash is erased on every pass before writing, including the retry pass.
                If Not (deleteFlash()) Then
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    faultUpdateHandling()
                    Return
                Else
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                End If
                If cancelUpdate() Then Return
                RaiseEvent UpdateInfo(m_resource45, True)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'reading software flash from file
                If Not (readDeviceSoftwareFromFile(docName)) Then
                    ' The image is rebuilt from the file on each pass, so a retry writes a fresh
                    ' copy of m_updateData.
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    faultUpdateHandling()
                    Return
                Else
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                End If
                If cancelUpdate() Then Return
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                RaiseEvent UpdateInfo(m_resource21, True)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'write new softwarefile to EEPROM
                If Not (writeFlash()) Then
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    failed += 1
                    ' After the second failed write the device is dropped before
                    ' faultUpdateHandling. That method then skips its re-identification and
                    ' restart, and only reports failure and ends the run.
                    If failed = 2 Then
                        m_currentDevice = Nothing
                        faultUpdateHandling()
                        Return
                    Else
                        ' After the first failed write the user chooses between a second pass (OK)
                        ' and ending the run as failed.
                        If MsgBox(m_resource25 & " " & m_resource44, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                            m_currentDevice = Nothing
                            faultUpdateHandling()
                            Return
                        End If
                    End If
                Else
                    failed = 2 'abort loop
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                End If
                Thread.Sleep(50)
                If cancelUpdate() Then Return
            End While

            ' Start application
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            RaiseEvent UpdateInfo(m_resource22, True)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not (startDeviceInApplicationMode(True)) Then
                log.DebugFormat(">> Starting device in application mode failed!")
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                Thread.Sleep(50)
                UpdateRunningW = False
                RaiseEvent UpdateFinished()
                Return
            Else
                RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            End If
            ' The device is started with slave set, which matters only for REMOTE devices. The
            ' fixed seven-second pause then gives it time before it is identified again in
            ' application mode.
            Thread.Sleep(7000)

            If cancelUpdate() Then Return
            ' Cleared before re-identifying. The REMOTE round trip below sets it again only while
            ' that round trip runs.
            IsUpdateInProgress = False
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'identify update device.
            If deviceType <> DeviceGroupId.PDB Then
                ' PDB devices skip the rest of this block, so for them CurrentDevice stays the
                ' identity read in update mode inside the flash loop.
                RaiseEvent UpdateInfo(m_resource15, True)
                log.DebugFormat(">> Start reading device identity...")
                ' Identifies in application mode with the same group offset. A successful answer
                ' also sets ProcessorInUpdateMode to False.
                Me.m_currentDevice = Me.getDeviceIDOnKnownPort(False, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfUpdateDevice))
                If CurrentDevice Is Nothing Then
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    RaiseEvent UpdateInfo(m_resource25 & vbNewLine, True)
                    log.DebugFormat(">> Reading device identity failed!")
                    Thread.Sleep(50)
                    UpdateRunningW = False
                    RaiseEvent UpdateFinished()
                    Return
                Else
                    ' The protocol version is read again from the newly flashed device before any
                    ' parameter traffic.
                    DeviceModel.getInstance().PortCommunication.ReadAndSetRCIprotocolVersion(Me.m_currentDevice)
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                    If cancelUpdate() Then Return
                    If Not (Me.ProcessorInUpdateMode) Then
                        RaiseEvent UpdateInfo(m_resource33, True)
                        ' For CPAP devices at version 2.14 or later, this waits by writing the
                        ' current time into the parameter block until the device accepts the
                        ' write. Older or other devices pass at once.
                        If Me.isSDwritingFinishedForWritingPurpose() Then
                            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                            ''''''''''''
                            '''''''''''
                            ' restore parameter settings
                            If m_ParameterSaved Then
                                RaiseEvent UpdateInfo(m_resource23, True)
                                ' Runs only when saveParameterSettings succeeded earlier. Two
                                ' attempts are made, and a second failure is only reported with
                                ' the parameter-check hint; the run goes on.
                                If Not (Me.restoreParameterSettings()) Then
                                    log.DebugFormat(">> Restoring of parameter settings failed. Try to restore again.")
                                    If Not (Me.restoreParameterSettings()) Then
                                        log.DebugFormat(">> Restoring of parameter settings failed!")

                                        RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)

                                        RaiseEvent UpdateInfo(" ( " & m_resource38 & " )" & vbNewLine, True)
                                    Else
                                        RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                                    End If
                                Else
                                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                                End If
                            End If

                        Else
                            log.DebugFormat(">> Waiting for SD writing failed!")
                            RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                        End If
                    Else
                        ' When the device still counts as in update mode, the SD wait and
                        ' parameter restore are skipped for a one-second pause.
                        System.Threading.Thread.Sleep(1000)
                    End If

                    If cancelUpdate() Then Return
                    ' REMOTE devices are switched into update mode and back to application mode
                    ' without slave, with two tries for the switch. If both tries fail, the run
                    ' ends without being marked successful.
                    If Me.CurrentDevice.DeviceGroup.ID = DeviceGroupId.REMOTE Then
                        IsUpdateInProgress = True
                        If Not (startDeviceInUpdateMode()) Then
                            If Not (startDeviceInUpdateMode()) Then
                                UpdateRunningW = False
                                RaiseEvent UpdateFinished()
                                Return
                            End If

                        End If
                        If Not (startDeviceInApplicationMode(False)) Then
                            startDeviceInApplicationMode(False)
                        End If
                        IsUpdateInProgress = False
                    End If

                End If
            End If

            ''writes the sales firmware versionnumber successfully in the devicemodule which. 
            Dim versionsWritingSucceed As Boolean = True
            ' Holds the version text shown in the final line. It is the device's own version or
            ' the sales version read back after writing.
            Dim strOldMainFirmware As String
            ' Devices below 3 and all non-CPAP groups skip the sales version step, so
            ' versionsWritingSucceed stays True for them.
            If Me.CurrentDevice.SoftwareVersion < 3 Or Me.CurrentDevice.DeviceGroup.ID <> DeviceGroupId.CPAP Then
                strOldMainFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(Me.CurrentDevice.SoftwareVersion, "###0.000"))
            Else
                RaiseEvent UpdateInfo(m_resource47, True)
                ' Writes the chosen file's version in thousandths into bytes 202 to 205 of the
                ' parameter block, then reads it back. For example, 3.1 is written as 3100, and a
                ' read-back of 3100 counts as matching.
                If Me.writeSalesVersionNumber(m_firmwareVersion) Then
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                    RaiseEvent UpdateInfo(m_resource48, True)

                    Dim actMainFirmware As Integer = Me.readSalesVersionNumber()
                    ' Convert.ToInt32 rounds the product to the nearest integer, so a Single like
                    ' 3.0999999 still compares as 3100.
                    If actMainFirmware = Convert.ToInt32(m_firmwareVersion * 1000) Then
                        RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                        strOldMainFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(actMainFirmware / 1000, "###0.000"))
                        log.DebugFormat(">> Restarting the application mode for eventually SD writing purpose.")
                    ElseIf actMainFirmware <> -1 Then
                        ' A read-back of -1 means the block could not be read or was shorter than
                        ' 206 bytes. Any other value means the device holds a different number.
                        RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                        strOldMainFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(actMainFirmware / 1000, "###0.000"))
                        versionsWritingSucceed = False
                        log.DebugFormat(">> Error: Readed sales firmware version: {0} is not the same like the send one: {1}.", actMainFirmware.ToString, (m_firmwareVersion * 1000).ToString)
                    Else
                        RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                        strOldMainFirmware = "unknown"
                        versionsWritingSucceed = False
                    End If
                Else
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    strOldMainFirmware = "unknown"
                    versionsWritingSucceed = False
                End If
            End If
            ''end writing of sales version number ----

            RaiseEvent UpdateInfo(m_resource46 & " " & strOldMainFirmware & vbNewLine, True)


            ' Only this path marks the update as succeeded. A mismatched or unreadable sales
            ' version reports the update as failed even though the flash was written.
            If versionsWritingSucceed Then
                RaiseEvent UpdateInfo(m_resource24 & vbNewLine, True)
                m_updateSucceed = True
            Else
                RaiseEvent UpdateInfo(m_resource25 & vbNewLine, True)
            End If
            log.InfoFormat("<end update device with software: {0}, success: {1}", Me.CurrentDevice.ToString, m_updateSucceed)
            UpdateRunningW = False
            RaiseEvent UpdateFinished()
        Catch ex As Exception
            ' Any exception leaves the run marked failed with no saved parameters or flash backup
            ' recorded. The device is sent back to application mode with one retry when it is
            ' still in update mode.
            log.Error("error while update device", ex)
            Me.m_updateSucceed = False
            Me.UpdateRunningW = False
            Me.m_ParameterSaved = False
            Me.m_savedOldFlash = False
            If Me.ProcessorInUpdateMode Then
                If Not (startDeviceInApplicationMode(False)) Then startDeviceInApplicationMode(False)
            End If
            RaiseEvent UpdateFinished()
        Finally
            ' Runs on every exit, including the cancel returns, so the next run starts with no
            ' cancel request and IsUpdateInProgress False.
            Me.Cancel = False
            IsUpdateInProgress = False
            ' Pairs with the remove-card hint shown earlier, so the reinsert hint appears only
            ' when that first hint was shown.
            If hasParaSettings Then
                MessageBox.Show(m_resource51, m_resource0, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at once for non-CPAP devices and versions below 2.14. Otherwise it polls the
    ''' realtime data once a second until writing access is no longer active. It returns False when
    ''' the data read fails, when the user cancels or when an exception occurs, because the function
    ''' then ends with the Boolean default.
    ''' </summary>
    Private Function isSDwritingFinished() As Boolean
        Try
            With CurrentDevice
                ' VB's Or evaluates both sides, so a Nothing device throws here and the catch
                ' makes the result False.
                If CurrentDevice.SoftwareVersion < 2.14 Or CurrentDevice.DeviceGroup.ID <> DeviceGroupId.CPAP Then
                    Return True
                End If
            End With
            log.Info("Start waiting process for SD writing to get the SD writing finish.")

            ' Starts at a non-OK code so the loop runs at least once. Only an inactive writing
            ' flag sets OK.
            Dim rciError As RCI.ErrorCodes = RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim counter As Integer = 0
            log.Info("Start sending EZM- Requests, to get the SD writing finish.")
            While rciError <> RCI.ErrorCodes.OK
                Thread.Sleep(1000)

                ' Each poll sleeps one second first. A Nothing result ends the wait as failed
                ' instead of polling again.
                Dim dataArray() As Byte = DeviceModel.getInstance.PortCommunication.getRealtimeData()
                If dataArray IsNot Nothing Then
                    Dim realtimeDataObject = New ObdeRa.devicedef.RCIRealtimeData(dataArray)
                    If Not (realtimeDataObject.IsWritingAccessActive()) Then
                        rciError = RCI.ErrorCodes.OK
                        Exit While
                    End If
                Else
                    Exit While
                End If

                counter += 1
                ' Every 60 polls, roughly one minute, a line with the SD initialization hint is
                ' added. Each poll adds a dot, so the user sees progress during long waits.
                If counter = 60 Then
                    RaiseEvent UpdateInfo(Environment.NewLine + m_resource52, True)
                    counter = 0
                End If
                RaiseEvent UpdateInfo(".", True)
                ' There is no time limit, so only the device finishing, a failed read or Cancel
                ' ends this loop.
                If Me.Canceled Then Exit While
            End While
            If rciError = RCI.ErrorCodes.OK Then
                Return True
            End If
            Return False
        Catch ex As Exception
            log.ErrorFormat("Error while waiting for finishing SD-writing process." & ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Like isSDwritingFinished, but it waits by writing. It reads the CPAP parameter block, then
    ''' once a second sends an identify request and writes the block back with the current time in
    ''' bytes 0 to 7, until a write returns OK or the user cancels. An exception makes it return the
    ''' Boolean default, False.
    ''' </summary>
    Private Function isSDwritingFinishedForWritingPurpose() As Boolean
        Try
            With CurrentDevice
                If .SoftwareVersion < 2.14 Or .DeviceGroup.ID <> DeviceGroupId.CPAP Then
                    Return True
                End If
            End With
            log.Info("Start waiting process for SD writing to get the SD writing finish.")

            Dim rciError As RCI.ErrorCodes = RCI.ErrorCodes.APP_TRANSFER_ERROR
            Dim counter As Integer = 0
            Dim readSucceed As Boolean = False
            ' ReadData returns 0 on success, and the read is tried twice. If both tries fail, the
            ' loop is skipped and the error code stays non-OK, so the result is False.
            If DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    readSucceed = True
                End If
            Else
                readSucceed = True
            End If
            If readSucceed Then
                counter = 0
                ' The block sizes come from the device object, and the copy of Data gives a buffer
                ' of the same length to modify.
                Dim blockNumberArray = Me.CurrentDevice.getParameterBlocksWritingSize(RCIcommand.PARAMETER_WRITE_CPAP)
                Dim tmpParamIndex As Integer = UBound(DeviceModel.getInstance().PortCommunication.Data)
                Dim tmpParamByteArray(tmpParamIndex) As Byte
                DeviceModel.getInstance().PortCommunication.Data.CopyTo(tmpParamByteArray, 0)
                ' Called with the same array as source and target, and True as the flag, before
                ' the time bytes are written.
                DeviceParameters.prepareChangedDevicePara(tmpParamByteArray, tmpParamByteArray, True)
                log.Info("Sending alternating Requests: 1. ID-request, 2. current systemtime, to get the SD writing finish.")

                While rciError <> RCI.ErrorCodes.OK
                    Thread.Sleep(1000)
                    DeviceModel.getInstance().PortCommunication.identifyRCIDevice()
                    Dim actTime As DateTime = DateTime.Now
                    ' Byte layout written each second: 0, then second, minute, hour, 255, day,
                    ' month and the year's last two digits. For example, 09:05:30 puts 30, 5 and 9
                    ' into bytes 1 to 3.
                    tmpParamByteArray(0) = 0
                    tmpParamByteArray(1) = Convert.ToByte(actTime.Second)
                    tmpParamByteArray(2) = Convert.ToByte(actTime.Minute)
                    tmpParamByteArray(3) = Convert.ToByte(actTime.Hour)
                    tmpParamByteArray(4) = &HFFS
                    tmpParamByteArray(5) = Convert.ToByte(actTime.Day)
                    tmpParamByteArray(6) = Convert.ToByte(actTime.Month)
                    ' Year Mod 100 keeps the value within a byte, so only two digits are sent.
                    tmpParamByteArray(7) = Convert.ToByte(actTime.Year Mod 100)
                    ' The loop ends only when this write returns OK or on cancel, so each pass
                    ' also serves as the next attempt.
                    rciError = DeviceModel.getInstance().PortCommunication.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, tmpParamByteArray, blockNumberArray)
                    counter += 1
                    If counter = 60 Then
                        RaiseEvent UpdateInfo(Environment.NewLine + m_resource52, True)
                        counter = 0
                    End If
                    RaiseEvent UpdateInfo(".", True)
                    If Me.Canceled Then Exit While
                End While
            End If
            If rciError = RCI.ErrorCodes.OK Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' Unlike isSDwritingFinished, this catch logs only the text, without the exception.
            log.ErrorFormat("Error while waiting for finishing SD-writing process.")
        End Try
    End Function

    ''' <summary>
    ''' Writes the flash copied by saveFlash back into the device, restarts it and restores the
    ''' saved parameters. Each exit raises RestoreFinished once. The finally block returns the
    ''' device to application mode if it is still in update mode, closes the port and clears Cancel.
    ''' </summary>
    Private Sub restoreOldDeviceSoftwareWorker()
        Dim hasParaSettings As Boolean = False
        Try
            log.DebugFormat(">begin restore software ...")
            RaiseEvent UpdateInfo(Me.m_resource29 & vbNewLine, True)
            ' The clone is the device the restore was started for. It is compared with whatever
            ' answers below, so the backup is only written to that same device.
            Dim desiredDev As BreathDevice = DirectCast(Me.CurrentDevice.Clone, BreathDevice)

            RaiseEvent UpdateInfo(m_resource15, True)
            ' The identity command is offset by the group saved with the backup, not by the last
            ' identified group. Application mode is tried first, and update mode only when that
            ' gives nothing.
            Me.m_currentDevice = Me.getDeviceIDOnKnownPort(False, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfLastSavedData))
            If cancelRestore() Then Return

            If Me.CurrentDevice Is Nothing Then Me.m_currentDevice = Me.getDeviceIDOnKnownPort(True, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfLastSavedData))

            ' Any mismatch, including no device at all, ends the restore as failed before the
            ' flash is touched.
            If Not (desiredDev.Equals(Me.CurrentDevice)) Then
                RaiseEvent UpdateInfo(Me.m_resource7 & vbNewLine, True)
                RaiseEvent UpdateInfo(Me.m_resource30 & vbNewLine, True)
                Thread.Sleep(50)
                RestoreRunningW = False
                RaiseEvent RestoreFinished()
                Return
            End If

            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' size of actual device
            ' save EEPROM data : is not possible in locked state 
            If cancelRestore() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''original size
            If m_savedSettingsData IsNot Nothing Then
                ' Here Intellio is also treated as SD-capable, in addition to the two types
                ' checked in the update worker.
                If m_savedSettingsData.Length >= 200 Then

                    Dim devType As Enum_EEPROMsavingType = DirectCast(m_savedSettingsData(199), Enum_EEPROMsavingType)
                    Select Case devType
                        Case Enum_EEPROMsavingType.FLEXTREND, Enum_EEPROMsavingType.Intellio, Enum_EEPROMsavingType.eCPAP
                            hasParaSettings = True
                        Case Else
                    End Select
                End If
            End If


            If hasParaSettings Then
                MessageBox.Show(m_resource50, m_resource0, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not ProcessorInUpdateMode Then
                RaiseEvent UpdateInfo(m_resource33, True)
                ' The result of the SD wait is only reported, and the restore goes on to erase the
                ' flash either way.
                If Me.isSDwritingFinished() Then
                    RaiseEvent UpdateInfo(Me.m_resource6 & vbNewLine, True)
                Else
                    log.DebugFormat(">> Waiting for SD writing failed!")
                    RaiseEvent UpdateInfo(Me.m_resource7 & vbNewLine, True)
                End If
            End If
            If cancelRestore() Then Return
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' delete flash
            RaiseEvent UpdateInfo(Me.m_resource20, True)
            ' Erasing comes first. From here on, a failure leaves the device without its old
            ' software, and the run only reports that the old state could not be restored.
            If Not (Me.deleteFlash()) Then
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                RaiseEvent UpdateInfo(m_resource30 & vbNewLine, True)
                Thread.Sleep(50)
                RestoreRunningW = False
                RaiseEvent RestoreFinished()
                Return
            End If
            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' write old flashdata
            If cancelRestore() Then Return
            RaiseEvent UpdateInfo(m_resource29, True)
            ' writeOldFlash sends m_savedFlashedData only when SavedOldSoftware is True. Without a
            ' backup it returns False, and the restore fails at this step.
            If Not (Me.writeOldFlash()) Then
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                RaiseEvent UpdateInfo(m_resource30 & vbNewLine, True)
                Thread.Sleep(50)
                RestoreRunningW = False
                RaiseEvent RestoreFinished()
                Return
            End If
            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
            Thread.Sleep(50)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If cancelRestore() Then Return
            ' Start application
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            RaiseEvent UpdateInfo(Me.m_resource22, True)
            ' Slave start as in the update path, then the same seven-second pause before
            ' identifying again.
            If Not (startDeviceInApplicationMode(True)) Then
                RaiseEvent UpdateInfo(Me.m_resource7 & vbNewLine, True)
                RaiseEvent UpdateInfo(Me.m_resource30 & vbNewLine, True)
                Thread.Sleep(50)
                RestoreRunningW = False
                RaiseEvent RestoreFinished()
                Return
            Else
                RaiseEvent UpdateInfo(Me.m_resource6 & vbNewLine, True)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            End If
            Thread.Sleep(7000)
            IsUpdateInProgress = False
            If cancelRestore() Then Return
            ' True only when a parameter restore actually succeeded. For CPAP devices at version 3
            ' or later it decides whether the restore counts as successful.
            Dim writingSucceed As Boolean = False

            'identify update device.
            If Me.DeviceTypeOfLastSavedData <> DeviceGroupId.PDB Then
                RaiseEvent UpdateInfo(m_resource15, True)
                ' PDB backups skip this identification, the same as in the update worker.
                Me.m_currentDevice = Me.getDeviceIDOnKnownPort(False, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfLastSavedData))
                If CurrentDevice Is Nothing Then
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                    RaiseEvent UpdateInfo(m_resource25 & vbNewLine, True)
                    Thread.Sleep(50)
                    RestoreRunningW = False
                    RaiseEvent RestoreFinished()
                    Return
                Else
                    ' As after an update, the protocol version is read again from the restarted
                    ' device before parameters are written.
                    DeviceModel.getInstance().PortCommunication.ReadAndSetRCIprotocolVersion(Me.m_currentDevice)
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                    If cancelRestore() = True Then Return
                    If Not (Me.ProcessorInUpdateMode) Then
                        RaiseEvent UpdateInfo(m_resource33, True)
                        If Me.isSDwritingFinishedForWritingPurpose Then
                            RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                            ''''''''''''
                            '''''''''''
                            ' restore parameter settings
                            If m_ParameterSaved Then
                                RaiseEvent UpdateInfo(m_resource23, True)
                                ' Two attempts, as in the update worker. Here success also sets
                                ' writingSucceed, which the final version check needs.
                                If Not (Me.restoreParameterSettings()) Then
                                    log.DebugFormat(">> Restoring of parameter settings failed. Try to restore again.")
                                    If Not (Me.restoreParameterSettings()) Then
                                        log.DebugFormat(">> Restoring of parameter settings failed!")

                                        RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)

                                        RaiseEvent UpdateInfo(" ( " & m_resource38 & " )" & vbNewLine, True)
                                    Else
                                        RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                                        writingSucceed = True
                                    End If
                                Else
                                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                                    writingSucceed = True
                                End If
                            End If
                        Else
                            log.DebugFormat(">> Waiting for SD writing failed!")
                            RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                        End If
                    Else
                        System.Threading.Thread.Sleep(1000)
                    End If
                    If cancelRestore() Then Return
                    ' Same REMOTE round trip into update mode and back as in the update worker.
                    ' Failure ends the restore without marking it successful.
                    If Me.CurrentDevice.DeviceGroup.ID = DeviceGroupId.REMOTE Then
                        IsUpdateInProgress = True
                        If Not (startDeviceInUpdateMode()) Then
                            If Not (startDeviceInUpdateMode()) Then
                                RestoreRunningW = False
                                RaiseEvent RestoreFinished()
                                Return
                            End If
                        End If
                        If Not (startDeviceInApplicationMode(False)) Then
                            startDeviceInApplicationMode(False)
                        End If
                        IsUpdateInProgress = False
                    End If
                End If
            End If

            'prints out the sales version number-----
            Dim versionsWritingSucceed As Boolean = True
            Dim strOldMainFirmware As String
            ' Devices below 3 and non-CPAP devices pass the final check without writingSucceed.
            ' Others need restored parameters and a saved block of at least 206 bytes to show the
            ' old sales version.
            If Me.CurrentDevice.SoftwareVersion < 3 Or Me.CurrentDevice.DeviceGroup.ID <> DeviceGroupId.CPAP Then
                strOldMainFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(Me.CurrentDevice.SoftwareVersion, "###0.000"))
            Else
                If writingSucceed = True And m_savedSettingsData.Length >= 206 Then
                    Dim swVersion As Integer = BitConverter.ToInt32(m_savedSettingsData, 202)
                    strOldMainFirmware = ViewUtils.changeToAmericanDecimalSeparator(Format(swVersion / 1000, "###0.000"))
                Else
                    versionsWritingSucceed = False
                    strOldMainFirmware = "unknown"
                End If
            End If
            RaiseEvent UpdateInfo(m_resource46 & " " & strOldMainFirmware & vbNewLine, True)

            ''end printout sales firmware --------

            If cancelRestore() Then Return
            'Restore Succeed ?
            If versionsWritingSucceed Then
                ' Only this branch sets m_restoreSucceed. The failure branch below leaves it
                ' False, as RestoreRunningW set it at the start.
                RaiseEvent UpdateInfo(Me.m_resource35 & vbNewLine, True)
                m_restoreSucceed = True
                RestoreRunningW = False
                log.InfoFormat("<end restore software, success: {0}", Me.m_restoreSucceed)
                RaiseEvent RestoreFinished()
            Else
                'Restore Fail
                RaiseEvent UpdateInfo(Me.m_resource30 & vbNewLine, True)
                RestoreRunningW = False
                log.InfoFormat("<end restore software, success: {0}", Me.m_restoreSucceed)
                RaiseEvent RestoreFinished()
            End If
        Catch ex As Exception
            m_restoreSucceed = False
            RestoreRunningW = False
            log.Error("error while restore old device software", ex)
            RaiseEvent RestoreFinished()
        Finally
            ' Runs on every exit of the restore, including cancels and failures, so the device is
            ' not left in update mode when a start command can still reach it.
            If Me.ProcessorInUpdateMode Then
                RaiseEvent UpdateInfo(Me.m_resource22, True)
                If Not (startDeviceInApplicationMode(False)) Then
                    RaiseEvent UpdateInfo(Me.m_resource7 & vbNewLine, True)
                Else
                    RaiseEvent UpdateInfo(Me.m_resource6 & vbNewLine, True)
                End If
            End If
            ' The port is closed after every restore. A following search or update has to open it
            ' again.
            If DeviceModel.getInstance().PortCommunication IsNot Nothing Then
                DeviceModel.getInstance().PortCommunication.close()
            End If
            ' Clears the cancel request here and on the port object, so a cancel does not carry
            ' over into the next run.
            Me.Cancel = False
            Me.IsUpdateInProgress = False

            If hasParaSettings Then
                MessageBox.Show(m_resource51, m_resource0, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' try to restore the old state of a device.
    ''' </summary>
    Public Sub restoreOldDeviceSoftware()
        ' Also clears any leftover cancel and the previous success flag before the worker starts.
        RestoreRunningW = True

        RaiseEvent StartProcess()
        Dim restore As New RestoreDelegate(AddressOf restoreOldDeviceSoftwareWorker)
        ' Returns at once. The result is reported through RestoreFinished and RestoreSuccess.
        restore.BeginInvoke(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' update all resource strings
    ''' </summary>
    Public Sub updateResources()
        ' Reloads every m_resource field from the current language tables.
        Me.getCurrentResourceStrings()
    End Sub

    ''' <summary>
    ''' Looks up every progress and message text this class shows. Each lookup passes a language
    ''' array, an index and an English default text. The arrays come from PRFrmMain when it exists
    ''' and are left Nothing otherwise.
    ''' </summary>
    Private Sub getCurrentResourceStrings()
        Dim bootStrings() As String = Nothing
        Dim adjustmentStrings() As String = Nothing
        Dim iniLng() As String = Nothing

        If PRFrmMain IsNot Nothing Then
            bootStrings = PRFrmMain.BootLng
        End If
        If PRFrmMain IsNot Nothing Then
            adjustmentStrings = PRFrmMain.ADULng
        End If
        If PRFrmMain IsNot Nothing Then
            iniLng = PRFrmMain.IniLng
        End If


        m_resource0 = ResourceTools.getResourceString(bootStrings, 0, "Update")
        m_resource6 = ResourceTools.getResourceString(bootStrings, 6, "Succeed")
        m_resource7 = ResourceTools.getResourceString(bootStrings, 7, "Failed")
        m_resource8 = ResourceTools.getResourceString(adjustmentStrings, 8, "Stop")
        m_resource9 = ResourceTools.getResourceString(adjustmentStrings, 9, "by User")
        m_resource10 = ResourceTools.getResourceString(bootStrings, 10, "Do you really want to update the device software?")
        m_resource11 = ResourceTools.getResourceString(bootStrings, 11, "Looking for update file ......")
        m_resource12 = ResourceTools.getResourceString(bootStrings, 12, "No update files were found.")
        m_resource13 = ResourceTools.getResourceString(bootStrings, 13, "Saving EEPROM data ......")
        m_resource14 = ResourceTools.getResourceString(bootStrings, 14, "Starting Updater ......")
        m_resource15 = ResourceTools.getResourceString(bootStrings, 15, "Reading device identity ......")
        m_resource16 = ResourceTools.getResourceString(bootStrings, 16, "The update file is checked on validity ......")
        m_resource17 = ResourceTools.getResourceString(bootStrings, 17, "No valid update files were found.")
        m_resource18 = ResourceTools.getResourceString(bootStrings, 18, "Reading FLASH data ......")
        m_resource19 = ResourceTools.getResourceString(bootStrings, 19, "Saving FLASH data.")
        m_resource20 = ResourceTools.getResourceString(bootStrings, 20, "Deleting FLASH data ......")
        m_resource21 = ResourceTools.getResourceString(bootStrings, 21, "Transferring FLASH data to device ......")
        m_resource22 = ResourceTools.getResourceString(bootStrings, 22, "Starting application ......")
        m_resource23 = ResourceTools.getResourceString(bootStrings, 23, "Transferring EEPROM data to device ......")
        m_resource24 = ResourceTools.getResourceString(bootStrings, 24, "The update has been completed successfully.")
        m_resource25 = ResourceTools.getResourceString(bootStrings, 25, "The update failed.")
        m_resource29 = ResourceTools.getResourceString(bootStrings, 29, "The old state is restored ......")
        m_resource30 = ResourceTools.getResourceString(bootStrings, 30, "The old state couldn't be restored.")
        m_resource31 = ResourceTools.getResourceString(bootStrings, 31, "The device software will be updated. This process takes a few minutes, please wait ......")
        m_resource33 = ResourceTools.getResourceString(bootStrings, 33, "Communication is checked ......")
        m_resource34 = ResourceTools.getResourceString(bootStrings, 34, "The device with software version ??E will be updated to software version ??E. ")
        m_resource35 = ResourceTools.getResourceString(bootStrings, 35, "Prior state is restored.")
        m_resource36 = ResourceTools.getResourceString(bootStrings, 36, "Search Device ...")
        m_resource38 = ResourceTools.getResourceString(iniLng, 38, "Checking Parameters")
        m_resource42 = ResourceTools.getResourceString(bootStrings, 42, "Update can't be processed, because the transfer rate is too low. Please check the connection.")
        m_resource43 = ResourceTools.getResourceString(bootStrings, 43, "The version of the current device is not in the accepted range declared within the updatefile.")
        m_resource44 = ResourceTools.getResourceString(bootStrings, 44, "Do you want to repeat the process?")
        m_resource45 = ResourceTools.getResourceString(bootStrings, 45, "Reading FLASH data from file......")
        m_resource46 = ResourceTools.getResourceString(bootStrings, 46, "The new softwareversion of the updated device is")
        ' This field reads index 48, not 47, of the boot table.
        m_resource47 = ResourceTools.getResourceString(bootStrings, 48, "Transferring firmware versionnumber to device .....")
        ' Taken from the menu language table at index 29, and dots are appended so it reads like
        ' the other progress texts.
        m_resource48 = ResourceTools.getResourceString(If(PRFrmMain IsNot Nothing, PRFrmMain.MnuLng, Nothing), 29, "Read Device Parameters") & "....."
        m_resource49 = ResourceTools.getResourceString(bootStrings, 49, "The device will be updated to version ??E .")
        m_resource50 = ResourceTools.getResourceString(bootStrings, 50, "In order to speed up the update process, remove the SD card if inserted.")
        m_resource51 = ResourceTools.getResourceString(bootStrings, 51, "If an SD card was removed before the update, please insert it again.")
        m_resource52 = ResourceTools.getResourceString(bootStrings, 52, "The initialization of the SD card is in progress. The progress can take a few minutes.")

    End Sub

    ''' <summary>
    ''' Ends a failed update. If a device is still known, it is identified again with the backup's
    ''' group offset and compared with the device before the failure; only when they match is it
    ''' sent back to application mode. The method always reports the update as failed, clears the
    ''' running flag and raises UpdateFinished, so callers only return after it.
    ''' </summary>
    Private Sub faultUpdateHandling()

        If CurrentDevice IsNot Nothing Then
            Dim currentDev As BreathDevice = DirectCast(Me.CurrentDevice.Clone, BreathDevice)
            RaiseEvent UpdateInfo(Me.m_resource33, True)
            ' The offset is DeviceTypeOfLastSavedData, which keeps its initial NO_DEVICE_GROUP
            ' value until saveFlash stores a backup in this instance.
            Me.m_currentDevice = Me.getDeviceIDOnKnownPort(False, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfLastSavedData))

            If Me.CurrentDevice Is Nothing Then Me.m_currentDevice = Me.getDeviceIDOnKnownPort(True, CByte(RCIcommand.DEVICE_IDENTITY.CmdValue + DeviceTypeOfLastSavedData))

            ' A changed or missing identity is reported as a failed check, and no start command is
            ' sent.
            If currentDev.Equals(Me.CurrentDevice) Then
                RaiseEvent UpdateInfo(Me.m_resource6 & vbNewLine, True)
                If Me.ProcessorInUpdateMode Then
                    RaiseEvent UpdateInfo(Me.m_resource22, True)
                    If Not (startDeviceInApplicationMode(False)) Then
                        RaiseEvent UpdateInfo(Me.m_resource7 & vbNewLine, True)
                    Else
                        RaiseEvent UpdateInfo(Me.m_resource6 & vbNewLine, True)
                    End If
                End If
            Else
                RaiseEvent UpdateInfo(Me.m_resource7 & vbNewLine, True)
            End If
        End If
        RaiseEvent UpdateInfo(Me.m_resource25 & vbNewLine, True)

        Thread.Sleep(50)
        UpdateRunningW = False
        RaiseEvent UpdateFinished()

    End Sub

    ''' <summary>
    ''' Replaces one ??E placeholder, starting at the first match, with the given text. The pattern
    ''' has no capture groups, so Groups.Count is 1 and only position 0 leads to a replacement.
    ''' Calling it twice with position 0 fills two placeholders in order. Errors are swallowed, and
    ''' the message is then returned unchanged.
    ''' </summary>
    Private Function completeText(ByVal message As String, ByVal position As Integer, ByVal replace As String) As String
        Dim eSearchPattern As New Regex("\?\?E")
        completeText = message
        Try

            Dim eMatch As Match = eSearchPattern.Match(message)
            For x As Integer = 0 To eMatch.Groups.Count - 1
                If x = position Then
                    ' The count of 1 and the start index of the first match limit the replacement
                    ' to that match. A message without ??E is returned as it is.
                    completeText = eSearchPattern.Replace(message, replace, 1, eMatch.Index)
                    Exit For
                End If
            Next
        Catch
        End Try
    End Function

    ''' <summary>
    ''' searches the update folder for the update file with the highest
    ''' sales firmware version that fits the given device.
    ''' </summary>
    ''' <param name="updatableDevice">the device to be updated</param>
    ''' <returns>the full name of the chosen update file if found, otherwise nothing</returns>
    Protected Function searchForUpdateFile(ByVal updatableDevice As BreathDevice) As String

        ' Stays Nothing when the update folder is missing, which leads to the error log below and
        ' a Nothing result.
        Dim data As Hashtable
        Dim docName As String = Nothing
        Try
            If updatableDevice Is Nothing Then
                Return Nothing
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'start searching firmwarefiles
            Dim appDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" & _
                                CommonTools.getApplicationName() + "\Update"
            Dim parentFolder As New DirectoryInfo(appDataPath)
            ' The folder is read again here rather than reusing the earlier existence check, so
            ' the file list reflects the moment of this search.
            If parentFolder.Exists Then
                'search update files in apicationdata\update
                Dim updateFiles As FileInfo() = parentFolder.GetFiles("*.hex")
                data = getAllValidUpdateFiles(updateFiles, updatableDevice)
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'if actual doesn't exist, then store current update file and to highes update file with same software verion
            docName = Nothing
            ' Reset before choosing, so a search that finds nothing leaves -1 and not the previous
            ' run's version.
            m_firmwareVersion = -1
            If data IsNot Nothing Then
                'search first the highes sales firmware version
                If data.Count > 0 Then
                    ' First pass finds the highest version; for example, files at 3.1 and 3.25
                    ' give 3.25. The seed from the first value lets Math.Max work from a real
                    ' entry instead of from 0.
                    Dim highSalesFirmware As Single = 0
                    For Each salesFirmware As String In data.Keys
                        Dim keyFirmwareVersion As Single = CSng(data(salesFirmware))
                        If highSalesFirmware = 0 Then
                            highSalesFirmware = keyFirmwareVersion
                        End If
                        highSalesFirmware = Math.Max(highSalesFirmware, keyFirmwareVersion)
                    Next

                    ' Second pass takes the first file whose version equals the maximum. With
                    ' several files at that version, the choice follows the Hashtable's
                    ' enumeration order.
                    For Each salesFirmware As String In data.Keys
                        Dim keyFirmwareVersion As Single = CSng(data(salesFirmware))
                        If keyFirmwareVersion = highSalesFirmware Then
                            m_firmwareVersion = keyFirmwareVersion
                            docName = salesFirmware
                            Exit For
                        End If
                    Next
                End If
            Else
                log.Error("Updater found no matching updatefile to current updatedevice.")
            End If


            ' retDocName is used only for the log line. The caller gets docName, which is Nothing
            ' when nothing fits.
            Dim retDocName As String = String.Empty
            If Not (docName Is Nothing) Then
                retDocName = docName
                log.InfoFormat("choosen update file is: '{0}' for desired device: {1}", retDocName, updatableDevice.ToString())
            End If

        Catch ex As Exception
            log.ErrorFormat("error while search for update file", ex)
        End Try
        Return docName
    End Function

    ''' <summary>
    ''' Builds a table from each fitting file's full name to its sales version. A file fits when its
    ''' metadata can be read, its device list or name matches the device, and the device's software
    ''' version lies in the file's allowed range, both ends inclusive. An exception stops the scan
    ''' and returns the files collected so far.
    ''' </summary>
    Private Function getAllValidUpdateFiles(ByVal allUpdateFiles As FileInfo(), ByVal UpdateDevice As BreathDevice) As Hashtable
        Dim allValidFiles As New Hashtable()
        Dim updateFile As FileInfo = Nothing
        Try
            'UpdateDevice=the cuurent device to be updated. Could only be given as an argument, if current device is in updated. 
            log.Info("Updater: Try to open the update-folder and searching all fitting update-files to current device: " & UpdateDevice.ToString)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'start searching firmwarefiles
            For idx As Integer = allUpdateFiles.Length - 1 To 0 Step -1
                ' Files are checked from the end of the array to the start. Order only matters for
                ' logging, since the result is a table keyed by full name.
                updateFile = allUpdateFiles(idx)
                Dim updateInfo As DeviceUpdateInfo = Nothing
                Try
                    ' A file whose metadata cannot be read is logged and then skipped, because
                    ' updateInfo stays Nothing.
                    updateInfo = FileTools.readUpdateInformation(updateFile.FullName)
                Catch ex As Exception
                    log.Error("error in tool lib function: FileTools.readUpdateInformation")
                    log.ErrorFormat("The metainfo interpretation of the file : {0} causes an error. ", updateFile.FullName, ex.Message, ex.StackTrace)
                End Try

                Dim fitsDevice As Boolean = False

                ' The check sits inside the loop, so with an empty file array an empty table is
                ' returned without it.
                If UpdateDevice Is Nothing Then
                    log.Error("Error in Updater: no updatable Device is available.")
                    Return allValidFiles
                End If

                If Not (updateInfo Is Nothing) Then
                    log.Info("Updater: Looking wether current updatefile is fitting: " & updateFile.FullName)
                    'Return values are in milli versions for Version compare: i.e 2.855--> 2855. for comparing allowed Version range with Currentdevie version and
                    'get the highest Salesversion available to update to.
                    Dim allowedFrom As Single = CSng(updateInfo.AllowedVersionFrom / 1000)
                    ' The metadata stores versions in thousandths; for example, 2855 becomes 2.855
                    ' for comparison with the device's SoftwareVersion.
                    Dim allowedUntil As Single = CSng(updateInfo.AllowedVersionUntil / 1000)
                    Dim parsedUpdateVersion As Single = CSng(updateInfo.Firmware / 1000)
                    Dim parsedDevice As String
                    Dim parsedSoftwareVersion As String

                    ' Matches names such as "Remote 3.567.hex" or "PDB_4.444.hex": word
                    ' characters, optional spaces or underscores, then digits, a dot and digits.
                    ' Files with a zero metadata version are kept only when their name fits this
                    ' pattern.
                    Dim matchforSALESFileFormat As Boolean = Regex.IsMatch(updateFile.Name, "(\w+)(\s+|_+|)\d+\.\d+")

                    'There are update-files with name only like: "Remote 3.567.hex" or "PDB v4.444.hex". The Salesfirmwareversion, there is looking for could be parsed from 
                    'the filename within the 2nd bracket.

                    If (Not (parsedUpdateVersion = 0) Or matchforSALESFileFormat) Then
                        'Looking, witch device is update in Updater.
                        If (UpdateDevice.DeviceGroup.ID).Equals(DeviceGroup.REMOTE.ID) Then
                            ' For REMOTE devices the device name comes from the file name rather
                            ' than from the metadata's device list.
                            If Regex.IsMatch(updateFile.Name, "(\w+)(\s+|_+|)\d+\.\d+") Then
                                Dim filenameWithoutExt As String = Regex.Replace(updateFile.Name, ".hex", "")
                                ' The first digits-dot-digits run is the version. For "Remote
                                ' 3.567.hex" it is "3.567", and removing it and ".hex" leaves
                                ' "Remote ".
                                parsedSoftwareVersion = Regex.Matches(updateFile.Name, "\d+\.\d+")(0).Value
                                parsedDevice = Regex.Replace(filenameWithoutExt, parsedSoftwareVersion, "")
                                ' Spaces and underscores are removed, so "Remote " becomes
                                ' "Remote", and that is compared case-insensitively with the
                                ' device ID.
                                parsedDevice = Regex.Replace(parsedDevice, "(\s+|_+|)", "").Trim
                                fitsDevice = UpdateDevice.ID.ToUpperInvariant.Equals(parsedDevice.ToUpperInvariant)
                            End If
                        Else
                            ' An allowed-device entry of TREND210 is matched against the FLEXTREND
                            ' device name instead of the device ID.
                            Dim exception_DeviceName = "TREND210"
                            For Each allowedDevice As String In updateInfo.AllowedDevices


                                If UpdateDevice IsNot Nothing Then
                                    If allowedDevice.ToUpperInvariant.Equals(exception_DeviceName) Then
                                        ''testing exception case: Flextrend name differs from internal devicename
                                        fitsDevice = AcceptedDevices.FLEXTREND.DeviceName.ToUpper.Equals(UpdateDevice.DeviceName.ToUpper)
                                    Else
                                        ' All other entries are compared case-insensitively with
                                        ' the device ID. The loop stops at the first match.
                                        fitsDevice = allowedDevice.ToUpperInvariant.Equals(UpdateDevice.ID.ToUpperInvariant)
                                    End If
                                    If fitsDevice Then Exit For
                                End If
                            Next
                        End If
                        If fitsDevice Then
                            'Check, if current device version fits into allowed Versionrange from updatefile
                            If allowedFrom <= UpdateDevice.SoftwareVersion And UpdateDevice.SoftwareVersion <= allowedUntil Then
                                ' Inside the allowed range the file is kept. Outside it,
                                ' fitsDevice is reset and the file is dropped.
                                log.InfoFormat("Matching device with version: {0} fits into versionrange of updatefile metainfo: from {1} until {2} ", UpdateDevice.SoftwareVersion.ToString, allowedFrom.ToString, allowedUntil.ToString)
                                ' Analyze the salesversion number of an update-file, which hasn't the salesversion in the metadata
                                If parsedUpdateVersion = 0 And matchforSALESFileFormat Then
                                    ' When the metadata has no version, it is parsed from the file
                                    ' name with en-US rules, so "PDB v4.444.hex" gives 4.444
                                    ' whatever the local decimal separator.
                                    Dim value As String = Regex.Matches(updateFile.Name, "\d+\.\d+")(0).Value
                                    parsedUpdateVersion = Single.Parse(value, New CultureInfo("en-US"))
                                End If
                            Else
                                log.InfoFormat("Matching device with version: {0} doesn't fits into versionrange of updatefile metainfo: from {1} until {2} ", UpdateDevice.SoftwareVersion.ToString, allowedFrom.ToString, allowedUntil.ToString)
                                fitsDevice = False
                            End If
                        Else
                            log.InfoFormat("Updater: No matching with current updatefile: {0} to current device.", updateFile.FullName)
                        End If
                        If fitsDevice Then

                            log.InfoFormat("found matching update file: {0}, UpdateFileVersion: {1}", updateFile.Name, parsedUpdateVersion)
                            ' The full name is the key, and file names in one folder are unique,
                            ' so Add does not meet a duplicate key here.
                            allValidFiles.Add(updateFile.FullName, parsedUpdateVersion)
                        End If
                    Else
                        log.InfoFormat("Updater error: No correct Name of update-file: {0} parsed Version: {1}.", updateFile.Name, parsedUpdateVersion.ToString)
                    End If

                End If
            Next

        Catch ex As Exception
            log.ErrorFormat("error while check update file '{0}' for matching with current device, err: {1}, stack: {2}", updateFile.FullName, ex.Message, ex.StackTrace)
        End Try
        Return allValidFiles
    End Function

    ''' <summary>
    '''   read the binary file for update into the memory.
    ''' </summary>
    ''' <param name = "file">the name of the file</param>
    ''' <returns>[true|false]
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Private Function readDeviceSoftwareFromFile(ByVal file As String) As Boolean
        Dim retVal As Boolean
        Dim index As Integer
        Dim versionArray(3) As Byte

        Try

            ' The image is sized from the flash read by readFlash, so readFlash must have run
            ' first. For a 16-byte read, the index of the last byte is 15.
            Dim idxEndArray As Integer = UBound(m_readedFlashData)
            ReDim m_updateData(idxEndArray)
            ' Four bytes taken from the last eight, at indices 8 to 11 in the 16-byte example,
            ' become the fill pattern for the whole image.
            versionArray(0) = m_readedFlashData(idxEndArray - 7)
            versionArray(1) = m_readedFlashData(idxEndArray - 6)
            versionArray(2) = m_readedFlashData(idxEndArray - 5)
            versionArray(3) = m_readedFlashData(idxEndArray - 4)
            ' A length that is not a multiple of four returns False, after m_updateData has
            ' already been resized.
            If m_readedFlashData.Length Mod 4 <> 0 Then
                Return False
            End If
            ' Repeats the four-byte pattern over the image. In the 16-byte example it is copied to
            ' offsets 0, 4, 8 and 12.
            For index = 0 To m_readedFlashData.Length / 4 - 1
                Array.Copy(versionArray, 0, m_updateData, index * 4, 4)
            Next

            log.DebugFormat(">begin read device software from file: {0}", file)

            Dim fileIndex As Integer = 0 'Read version Data from File
            ' fileIndex starts at 0 and is read after this call as the last index of file data to
            ' copy into the image.
            Dim updateDataFromDevice() As Byte = FileTools.readUpdateData(file, -1, fileIndex)

            ''''''''''''''''''''''''''''''''''
            Dim uBoundUpdateDataFromDevice As Integer = UBound(updateDataFromDevice)
            ' File bytes 0 through fileIndex overwrite the start of the pattern-filled image.
            For index = 0 To fileIndex
                m_updateData(index) = updateDataFromDevice(index)
            Next

            ' The last two bytes of the image come from the last two bytes of the file data; in
            ' the 16-byte example they are indices 14 and 15.
            m_updateData(idxEndArray - 1) = updateDataFromDevice(uBoundUpdateDataFromDevice - 1)
            m_updateData(idxEndArray) = updateDataFromDevice(uBoundUpdateDataFromDevice)

            '''''''''''''''''''''''''''''''''''''''''
            If m_updateData IsNot Nothing Then
                ' Success means only that the image is non-empty. An exception returns the Boolean
                ' default, False, after logging.
                retVal = m_updateData.Length > 0
            Else
                retVal = False
            End If
            log.InfoFormat("<end read device software from file, success: {0}", retVal)
            Return retVal
        Catch ex As Exception
            log.Error("error while read update file: '" & file & "'", ex)
        End Try
    End Function

#Region "-- device recognition --"

    ''' <summary>
    '''   request device identity
    ''' </summary>
    ''' <returns>the actual []</returns>
    Private Function getDeviceIDOnKnownPort(ByVal identifyInUpdateMode As Boolean, ByVal identifyCommand As Byte) As BreathDevice
        ' Identifies the device on the port already in use, reopening the remembered port when it
        ' is closed. Errors are logged, and Nothing is returned.
        Dim dev As BreathDevice = Nothing
        Try
            ' When no port has been remembered, opening throws and the catch returns Nothing.
            If Not DeviceModel.getInstance().PortCommunication.IsOpen Then
                openPortForUpdate(Me.UpdatePort)
            End If
            dev = identifyDeviceOnConcreteComPort(identifyInUpdateMode, identifyCommand)
            If dev IsNot Nothing Then
                log.InfoFormat("identify device, {0}", dev.ToString)
            Else
                log.InfoFormat("identify no device")
            End If
        Catch ex As Exception
            log.Error("error while identify devices", ex)
        End Try
        Return dev
    End Function

    ''' <summary>
    '''   identifiy which device is connected to the concrete com port.
    ''' </summary>
    '''     <returns>Device identity information in case of success, 
    '''     otherwise nothing</returns>
    ''' <remarks></remarks>
    <SuppressMessage("Microsoft.Maintainability", "CA1502", MessageId:="DeviceCom")> _
    Public Function identifyDeviceOnConcreteComPort(ByVal identifyInUpdateMode As Boolean, Optional ByVal identifyCommand As Byte = Nothing) As BreathDevice
        ' Filled from the answer of the first identity command that returns a recognized device.
        ' The loop exits right after that, so later commands are not sent.
        Dim softwareVersion As Single
        Dim retVal As BreathDevice = Nothing

        Dim cmdValue As Integer
        ' The order tried is PDB, AIB, REMOTE and then DEVICE_IDENTITY, and the first recognized
        ' answer decides the device group.
        Dim searchIDArray(3) As Byte
        searchIDArray(0) = RCIcommand.PDB_IDENTIFY.CmdValue
        searchIDArray(1) = RCIcommand.AIB_IDENTIFY.CmdValue
        searchIDArray(2) = RCIcommand.REMOTE_IDENTIFY.CmdValue
        searchIDArray(3) = RCIcommand.DEVICE_IDENTITY.CmdValue

        Try
            Dim identifier As String = String.Empty
            For Each cmd As Byte In searchIDArray
                Thread.Sleep(50)
                ' The optional Byte defaults to 0, so 0 tries all four commands. A given value
                ' tries only the command equal to it, but the 50 ms pause still runs for each of
                ' the four.
                If (identifyCommand = Nothing) Or (identifyCommand = cmd) Then
                    ' In update mode a plain read is used with IsUpdateInProgress left True. A
                    ' result of 0 means the device answered.
                    If identifyInUpdateMode Then
                        Me.IsUpdateInProgress = True
                        cmdValue = DeviceModel.getInstance().PortCommunication.ReadData(cmd, RCISubCommand.EMPTY_COMMAND)
                    Else
                        ' In application mode, IsUpdateInProgress is set False for DEVICE_IDENTITY
                        ' and AIB and True for the other two, for the length of one request, and
                        ' then put back to the saved value.
                        Dim savedUpdateInProgress As Boolean = Me.IsUpdateInProgress
                        If cmd = RCIcommand.DEVICE_IDENTITY.CmdValue Or cmd = RCIcommand.AIB_IDENTIFY.CmdValue Then
                            '''''''''''''''''
                            Me.IsUpdateInProgress = False
                        Else
                            Me.IsUpdateInProgress = True
                        End If
                        ' The Boolean result is mapped onto the same 0-for-success code that the
                        ' update-mode branch produces.
                        If DeviceModel.getInstance().PortCommunication.ReadDataFirstSEQ(cmd) Then
                            cmdValue = 0
                        Else
                            cmdValue = 1
                        End If

                        Me.IsUpdateInProgress = savedUpdateInProgress
                    End If
                    ' Any answer, recognized or not, updates ProcessorInUpdateMode from the mode
                    ' that was requested.
                    If cmdValue = 0 Then
                        Dim firmware As String = String.Empty


                        ' Together with cond2 this gives the highest byte offset read below. Data
                        ' must be longer than cond1 + cond2 before any field is parsed.
                        Dim cond1 As Byte = 63
                        Dim cond2 As Byte

                        Dim length As Integer

                        ' In update mode the identity fields start 64 bytes later. The answer must
                        ' then be longer than 127 bytes, against 63 bytes in application mode.
                        If identifyInUpdateMode Then
                            cond2 = 64
                            m_processorInUpdateMode = True
                        Else
                            cond2 = 0
                            m_processorInUpdateMode = False
                        End If

                        length = DeviceModel.getInstance().PortCommunication.Data.Length

                        If CType((cond1 + cond2), Byte) < length Then
                            ' The layout from the start offset is a 29-byte identifier, a 3-byte
                            ' version and a 32-byte serial string. In application mode that is
                            ' bytes 0 to 28, 29 to 31 and 32 to 63; in update mode 64 to 92, 93 to
                            ' 95 and 96 to 127.
                            identifier = ByteTools.getString(DeviceModel.getInstance().PortCommunication.Data, cond2, 29, False)
                            ' The 3-byte version is in thousandths; for example, 2855 becomes
                            ' 2.855.
                            softwareVersion = System.Convert.ToSingle(ByteTools.decodeByte(DeviceModel.getInstance().PortCommunication.Data, cond2 + 29, 3, True) / 1000)
                            firmware = ByteTools.getString(DeviceModel.getInstance().PortCommunication.Data, cond2 + 29 + 3, 32, False)

                        End If
                        ' An answer too short to parse leaves identifier as it was before this
                        ' command, which is empty on the first answering command.
                        retVal = AcceptedDevices.getAcceptedDevice(identifier)

                        If Not (retVal Is Nothing) Then
                            retVal.SerialNumber = New SerialNumber(firmware)
                            retVal.SoftwareVersion = softwareVersion
                            ' The group is chosen from the command that answered, and the update
                            ' worker later uses it as the offset for DEVICE_IDENTITY.
                            Select Case cmd
                                Case RCIcommand.PDB_IDENTIFY.CmdValue
                                    DeviceTypeOfUpdateDevice = DeviceGroupId.PDB
                                Case RCIcommand.AIB_IDENTIFY.CmdValue
                                    DeviceTypeOfUpdateDevice = DeviceGroupId.AIB
                                Case RCIcommand.REMOTE_IDENTIFY.CmdValue
                                    DeviceTypeOfUpdateDevice = DeviceGroupId.REMOTE
                                Case RCIcommand.DEVICE_IDENTITY.CmdValue
                                    DeviceTypeOfUpdateDevice = DeviceGroupId.CPAP
                            End Select
                            Exit For
                        Else
                            ' An identifier that is not recognized clears the group and lets the
                            ' loop try the next command.
                            DeviceTypeOfUpdateDevice = DeviceGroupId.NO_DEVICE_GROUP

                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            log.Error("error while identify devices", ex)
        End Try
        Return retVal
    End Function

#End Region

#Region "-- eventhandler --"

    ''' <summary>
    '''   start device in update mode
    ''' </summary>
    ''' <returns>[true|false]</returns>
    Private Function startDeviceInUpdateMode() As Boolean
        ' Sends the updater start command offset by the device's group id. A return of 0 marks the
        ' device as being in update mode.
        Dim commReturnValue As Integer
        Dim retVal As Boolean = False
        Try
            If CurrentDevice Is Nothing Then
                Return False
            End If

            log.DebugFormat(">begin start device in updater mode")
            ' The command byte is UPDATER_START_CPAP plus the group id, so a device group's id
            ' acts as the offset from the CPAP command.
            commReturnValue = DeviceModel.getInstance().PortCommunication.startInUpdateMode(RCIcommand.UPDATER_START_CPAP.CmdValue + CurrentDevice.DeviceGroup.ID)

            If commReturnValue = 0 Then
                IsUpdateInProgress = True
                retVal = True
                m_processorInUpdateMode = True
            End If
            ' After the start command, an identity read offset by the group is sent whether or not
            ' the start succeeded. Its result is not used, and a further 150 ms pause follows.
            Thread.Sleep(50)
            '''''''''''''''''''
            DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.DEVICE_IDENTITY.CmdValue + CurrentDevice.DeviceGroup.ID, RCISubCommand.EMPTY_COMMAND)
            Thread.Sleep(150)
        Catch ex As Exception
            log.Error("error while start device in updater mode", ex)
        End Try
        log.InfoFormat("<end start device in updater mode, success: {0}, comError: {1}", retVal, commReturnValue)
        Return retVal

    End Function

    ''' <summary>
    '''   start device in application mode
    ''' </summary>
    ''' <param name="slave">starts the device in slave mode</param>
    ''' <returns>[true|false]</returns>
    Private Function startDeviceInApplicationMode(ByVal slave As Boolean) As Boolean
        ' Starts at 1 so the log shows a failure code when no command was sent because of an
        ' exception.
        Dim commReturnValue As Integer = 1
        Dim retVal As Boolean = False

        Try
            If CurrentDevice Is Nothing Then
                Return False
            End If

            Dim buffer(1) As Byte
            log.DebugFormat(">begin start device in application mode")


            ' The first buffer byte is 1 only for a REMOTE device started as slave, and 0 in every
            ' other case. The second byte is 0.
            If CurrentDevice.DeviceGroup.ID = DeviceGroupId.REMOTE Then
                If slave Then
                    buffer(0) = &H1
                Else
                    buffer(0) = &H0
                End If
            Else
                buffer(0) = &H0
            End If
            buffer(1) = 0
            commReturnValue = DeviceModel.getInstance().PortCommunication.startApplication(buffer)

            ' A return code of 0 means application mode. Any other code leaves the device counted
            ' as still in update mode, so later cleanup paths try again.
            If commReturnValue = 0 Then
                retVal = True
                m_processorInUpdateMode = False
            Else
                retVal = False
                m_processorInUpdateMode = True
            End If
        Catch ex As Exception
            log.Error("error while start device in application mode", ex)
        End Try
        log.InfoFormat("<end start device in application mode, success: {0}, comError: {1}", retVal, commReturnValue)
        Return retVal

    End Function

    ''' <summary>
    '''   save the parameter settings of the device. Save device parameter
    '''   in a tmp structure.
    ''' </summary>
    ''' <returns>
    '''   [true|false]
    ''' </returns>
    Private Function saveParameterSettings() As Boolean
        Try
            ' Cleared first, so each call reports only its own result. The worker calls this a
            ' second time after a failure.
            m_ParameterSaved = False

            If CurrentDevice Is Nothing Then
                Return False
            End If

            log.DebugFormat(">begin save device parameter")

            ' Reads the parameter block for this device's group. Codes 0 and 1 are both accepted
            ' as a successful read.
            Dim commReturnValue As Long = DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue + CurrentDevice.DeviceGroup.ID, RCISubCommand.EMPTY_COMMAND)
            If commReturnValue = 0 Or commReturnValue = 1 Then
                ReDim m_savedSettingsData(UBound(DeviceModel.getInstance().PortCommunication.Data))
                DeviceModel.getInstance().PortCommunication.Data.CopyTo(m_savedSettingsData, 0)
                m_ParameterSaved = True
            Else
                ' A failed read drops any earlier copy, so the version display and restore steps
                ' see no saved settings.
                m_savedSettingsData = Nothing
            End If
            log.InfoFormat("<end save device parameter, success: {0}, Failure Number: {1}", m_ParameterSaved, commReturnValue)
            Return m_ParameterSaved
        Catch ex As Exception
            log.Error("error while save EEProm Data", ex)
        End Try
    End Function

    ''' <summary>
    '''   restore the old parameter settings after the loading of the new
    '''   software onto to the device. WritingDeviceParameterToStruct requires
    '''   that the device receive all parameter block withd their original size.
    '''   The second absurd requirement is that the lockstate of a changed parameter
    '''   is ignored while writting a complete block of its parameter. So the new
    '''   written parameter block retain their original value and it is unlocked.
    ''' </summary>
    ''' <returns>
    '''   [true|false]
    ''' </returns>
    Private Function restoreParameterSettings() As Boolean

        'writing all Parameter could be done by writing all in ones. The device receives all parameters,
        'but the HP-Firmware processes only the page 1. If the command IDAT is invoked, then the other parameterblocks
        'will be updated to.
        Try
            ' Both checks return False without any port traffic. Restoring requires a device and a
            ' successful saveParameterSettings in the same run.
            If CurrentDevice Is Nothing Then
                Return False
            End If

            If Not (m_ParameterSaved) Then
                Return False
            End If

            log.DebugFormat(">begin restore parameter settings")
            Dim commReturnValue As Integer

            Dim retVal As Boolean
            Dim writingSize As Byte()

            ' Starts empty, so a group not listed below, or an exception while getting sizes,
            ' sends an empty size list.
            ReDim writingSize(-1)
            Try
                ' CPAP gets its block sizes from the device object. PDB writes one block of 33,
                ' and REMOTE and AIB one block of 32.
                Select Case CurrentDevice.DeviceGroup.ID
                    Case DeviceGroupId.CPAP
                        writingSize = CurrentDevice.getParameterBlocksWritingSize(RCIcommand.PARAMETER_WRITE_CPAP)
                    Case DeviceGroupId.PDB
                        Dim phase1WritingSize(0) As Byte
                        phase1WritingSize(0) = 33
                        writingSize = phase1WritingSize
                    Case DeviceGroupId.REMOTE
                        Dim phase1WritingSize(0) As Byte
                        phase1WritingSize(0) = 32
                        writingSize = phase1WritingSize
                    Case DeviceGroupId.AIB
                        Dim phase1WritingSize(0) As Byte
                        phase1WritingSize(0) = 32
                        writingSize = phase1WritingSize
                End Select
            Catch ex As Exception
                log.Error("error while get block numbers from device in order to restore parameter settings", ex)
            End Try

            retVal = False
            ' The current block is read first, so values the saved copy does not cover keep the
            ' new firmware's contents. Only a return of 0 counts here.
            If DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue + CurrentDevice.DeviceGroup.ID, RCISubCommand.EMPTY_COMMAND) = 0 Then
                Dim maxParamIndex As Integer = UBound(DeviceModel.getInstance().PortCommunication.Data)

                Dim tmpParamByteArray(maxParamIndex) As Byte
                DeviceModel.getInstance().PortCommunication.Data.CopyTo(tmpParamByteArray, 0)

                Dim maxSavedParamIndex As Integer = UBound(m_savedSettingsData)
                log.DebugFormat("restoreParameterSettings, maxParamIndex: {0}, maxSavedParamIndex: {1}", maxParamIndex, maxSavedParamIndex)

                ' For CPAP the saved settings are merged into the current block by
                ' prepareChangedDevicePara with False as the flag.
                If CurrentDevice.DeviceGroup.ID = DeviceGroupId.CPAP Then
                    DeviceParameters.prepareChangedDevicePara(m_savedSettingsData, tmpParamByteArray, False)
                Else
                    ' Other groups copy saved bytes over the current block up to the shorter
                    ' length. With 40 current and 36 saved bytes, bytes 0 to 35 come from the
                    ' saved copy and 36 to 39 stay as read.
                    Dim counter As Integer
                    For counter = 0 To UBound(tmpParamByteArray)
                        If counter <= UBound(m_savedSettingsData) Then
                            tmpParamByteArray(counter) = m_savedSettingsData(counter)
                        End If
                    Next

                End If

                ' CPAP writes with the plain write command, while PDB and REMOTE add their group
                ' id to it.
                Select Case CurrentDevice.DeviceGroup.ID
                    Case DeviceGroupId.CPAP
                        commReturnValue = DeviceModel.getInstance().PortCommunication.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, tmpParamByteArray, writingSize)
                    Case DeviceGroupId.PDB, DeviceGroupId.REMOTE
                        commReturnValue = DeviceModel.getInstance().PortCommunication.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue + CurrentDevice.DeviceGroup.ID, tmpParamByteArray, writingSize)
                End Select

                ' Codes 0 and 1 both count as a successful write, the same rule used for reading.
                If commReturnValue = 0 Or commReturnValue = 1 Then
                    retVal = True
                Else
                    retVal = False
                End If

            End If
            log.InfoFormat("<end restore parameter settings, success: {0}, comError: {1}", retVal, commReturnValue)
            Return retVal
        Catch ex As Exception
            log.Error("error while restore parameter settings", ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the sales version into bytes 202 to 205 of the CPAP parameter block. Non-CPAP devices
    ''' return False without sending anything.
    ''' </summary>
    Private Function writeSalesVersionNumber(ByVal newSalesFirmwareVersion As Single) As Boolean
        Dim commReturnValue As Integer
        Dim retVal As Boolean = False

        Dim writingSize(-1) As Byte
        Try
            If CurrentDevice.DeviceGroup.ID <> DeviceGroupId.CPAP Then
                Return False
            End If
            log.InfoFormat(">try to write sales version number...")
            'read parameter block
            If DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue + CurrentDevice.DeviceGroup.ID, RCISubCommand.EMPTY_COMMAND) = 0 Then
                Dim tmpParamByteArray(UBound(DeviceModel.getInstance().PortCommunication.Data)) As Byte
                DeviceModel.getInstance().PortCommunication.Data.CopyTo(tmpParamByteArray, 0)
                ' The block read from the device is prepared in place before the version bytes are
                ' set.
                DeviceParameters.prepareChangedDevicePara(tmpParamByteArray, tmpParamByteArray, False)

                ' A block shorter than 206 bytes is written back without the version. The
                ' read-back in readSalesVersionNumber then returns -1, and the worker reports a
                ' failure.
                If tmpParamByteArray.Length >= 206 Then
                    ' The version is stored as an Int32 in thousandths. For example, 3.1 becomes
                    ' 3100, whose bytes on a little-endian machine are 0x1C, 0x0C, 0, 0.
                    Dim newFirmwareVersion() As Byte = BitConverter.GetBytes(Convert.ToInt32(newSalesFirmwareVersion * 1000))
                    Array.Copy(newFirmwareVersion, 0, tmpParamByteArray, 202, 4)
                End If
                ' The same block sizes as in restoreParameterSettings are used for the CPAP write.
                writingSize = CurrentDevice.getParameterBlocksWritingSize(RCIcommand.PARAMETER_WRITE_CPAP)
                commReturnValue = DeviceModel.getInstance().PortCommunication.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, tmpParamByteArray, writingSize)
                If commReturnValue = 0 Or commReturnValue = 1 Then
                    retVal = True
                End If
            End If
            log.InfoFormat("<writing of sales version number, success: {0}, Failure Number: {1}, written sales version number: {2}", retVal.ToString, commReturnValue.ToString, (newSalesFirmwareVersion * 1000).ToString)
        Catch ex As Exception
            log.ErrorFormat("Error while writing sales versionnumber into the parameter settings: " & ex.ToString, ex.StackTrace)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the Int32 at offset 202 of the parameter block. It returns -1 when the read fails,
    ''' the block is shorter than 206 bytes or an exception occurs, and 0 when there is no device.
    ''' </summary>
    Private Function readSalesVersionNumber() As Integer
        Dim retValue As Integer = -1

        Dim commReturnValue As Integer
        Dim retVal As Boolean = False
        Try
            If CurrentDevice Is Nothing Then
                Return 0
            End If
            log.InfoFormat(">try to read sales firmware version...")
            ' read parameter value
            commReturnValue = DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue + CurrentDevice.DeviceGroup.ID, RCISubCommand.EMPTY_COMMAND)

            If commReturnValue = 0 Or commReturnValue = 1 Then
                ' At least 206 bytes are required so that offsets 202 to 205 exist.
                If DeviceModel.getInstance().PortCommunication.Data.Length >= 206 Then
                    retValue = BitConverter.ToInt32(DeviceModel.getInstance().PortCommunication.Data, 202)
                    retVal = True
                End If
            End If
            log.InfoFormat("<reading of sales version number, success: {0}, Failure Number: {1}, read sales version number: {2}", retVal, commReturnValue, retValue)
        Catch ex As Exception
            log.ErrorFormat("error while read sales firmware version" & ex.ToString, ex.StackTrace)
        End Try
        Return retValue

    End Function

    ''' <summary>
    '''   read the flash data from device an checks the communication.
    ''' </summary>
    ''' <returns>
    '''   [true|false]
    ''' </returns>
    Private Function readFlash() As Boolean
        ' Reads the whole flash with FLASH_READ and keeps a copy in m_readedFlashData. The port's
        ' Data buffer keeps the same bytes, and saveFlash relies on that.
        Dim retVal As Boolean = False
        Dim commReturnValue As Integer
        If CurrentDevice Is Nothing Then
            Return False
        End If
        Try
            log.DebugFormat(">begin read flash")
            commReturnValue = DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.FLASH_READ.CmdValue, RCISubCommand.EMPTY_COMMAND)

            If commReturnValue = 0 Then
                retVal = True
                Dim maxIndex As Integer = UBound(DeviceModel.getInstance().PortCommunication.Data)
                ReDim m_readedFlashData(maxIndex)
                DeviceModel.getInstance().PortCommunication.Data.CopyTo(m_readedFlashData, 0)
            Else
                ' A failed read clears the copy, and readDeviceSoftwareFromFile then fails on the
                ' missing array.
                m_readedFlashData = Nothing
            End If
            log.InfoFormat("<end read flash, success: {0}, comError: {1}", retVal, commReturnValue)
            Return retVal
        Catch ex As Exception
            log.Error("error while read flash", ex)
        End Try
    End Function

    ''' <summary>
    '''   saves the eeprom depending on the type defined through
    '''   loaded update file. Depending the the SDM number of the
    '''   carried out software a copy of the old software is stored inside the pdb.
    '''   There gibs an exception for FLEXTREND and CPAP devices.
    ''' </summary>
    Private Sub saveFlash(ByVal deviceType As DeviceGroupId)
        Dim maxIndex As Integer

        Try
            If CurrentDevice Is Nothing Then
                Return
            End If

            log.DebugFormat(">begin save flash")

            '  Exception
            If deviceType = DeviceGroupId.NO_DEVICE_GROUP Then
                RaiseEvent UpdateInfo(m_resource19, True)
                ' Only runs started with NO_DEVICE_GROUP keep a backup, taken from the Data buffer
                ' left by readFlash. The group stored with it is the one found by the last
                ' identification.
                If DeviceModel.getInstance().PortCommunication.Data.Length > 0 Then
                    maxIndex = UBound(DeviceModel.getInstance().PortCommunication.Data)
                    ReDim m_savedFlashedData(maxIndex)
                    DeviceModel.getInstance().PortCommunication.Data.CopyTo(m_savedFlashedData, 0)
                    m_savedOldFlash = True
                    DeviceTypeOfLastSavedData = DeviceTypeOfUpdateDevice
                    RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
                Else
                    m_savedFlashedData = Nothing
                    m_savedOldFlash = False
                    DeviceTypeOfLastSavedData = DeviceGroupId.NO_DEVICE_GROUP
                    RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
                End If
            Else
                ' Runs started for a device already in update mode keep no backup. A restore after
                ' them has nothing to write.
                m_savedFlashedData = Nothing
                m_savedOldFlash = False
                DeviceTypeOfLastSavedData = DeviceGroupId.NO_DEVICE_GROUP
            End If
            log.InfoFormat("<end save flash, success: {0}", m_savedOldFlash)
        Catch ex As Exception
            log.Error("error while save flash", ex)
        End Try
    End Sub

    ''' <summary>
    '''   delete flash bevor new data are written
    ''' </summary>
    ''' <returns>
    '''   [true|false]
    ''' </returns>
    Private Function deleteFlash() As Boolean
        Dim commReturnValue As Long
        Dim retVal As Boolean = False

        Try

            If CurrentDevice Is Nothing Then
                Return False
            End If
            log.DebugFormat(">begin delete flash ")
            ' The pause of five seconds follows the erase command whether or not it succeeded.
            commReturnValue = DeviceModel.getInstance().PortCommunication.DeleteFlash()
            If commReturnValue = 0 Then
                retVal = True
            Else
                retVal = False
            End If

            Thread.Sleep(5000)

            log.InfoFormat("<end delete flash success: {0}, comError: {1}", retVal, commReturnValue)
            Return retVal
        Catch ex As Exception
            log.Error("error while delete Flash", ex)
        End Try
    End Function

    ''' <summary>
    '''   write the new flashdata to the device
    ''' </summary>
    ''' <returns>
    '''   [true|false]
    ''' </returns>
    Private Function writeFlash() As Boolean
        Dim commReturnValue As Long
        Dim retVal As Boolean = False


        Try
            If CurrentDevice Is Nothing Then
                Return False
            End If
            log.DebugFormat(">begin write flash ")

            retVal = False
            ' With no image built, nothing is sent and the write counts as failed.
            If m_updateData IsNot Nothing Then
                'no file=no update=no change
                commReturnValue = DeviceModel.getInstance().PortCommunication.WriteFlashData(m_updateData)

                ' Codes 0 and 1 both count as success, as for parameter writes.
                If commReturnValue = 0 Or commReturnValue = 1 Then
                    retVal = True
                Else
                    retVal = False
                End If
            End If
            log.InfoFormat("<end write flash success: {0}, comError: {1}", retVal, commReturnValue)
            Return retVal
        Catch ex As Exception
            log.Error("error while write Flash", ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the backup taken by saveFlash. Without a backup, nothing is sent and False is
    ''' returned.
    ''' </summary>
    Private Function writeOldFlash() As Boolean
        Dim commReturnValue As Long
        Dim retVal As Boolean = False

        Try
            If CurrentDevice Is Nothing Then
                Return False
            End If
            log.DebugFormat(">begin write old flash ")
            ''''''''
            retVal = False
            If m_savedOldFlash Then
                commReturnValue = DeviceModel.getInstance().PortCommunication.WriteFlashData(m_savedFlashedData)
                If commReturnValue = 0 Or commReturnValue = 1 Then
                    retVal = True
                Else
                    retVal = False
                End If
            End If
            log.InfoFormat("<end write old flash success: {0}, comError: {1}", retVal, commReturnValue)
            Return retVal
        Catch ex As Exception
            log.Error("error while write old Flash", ex)
        End Try
    End Function

    ''' <summary>
    '''   waits until the desired device is in update
    '''   mode and ask status.
    ''' </summary>
    Private Function captureDeviceInUpdate(ByVal deviceType As DeviceGroupId, ByVal desiredPort As CommDevice) As Boolean
        ' Polls the desired port until the device answers in update mode or the user cancels. Each
        ' failure is logged, and the method then returns the Boolean default, False.
        Dim timer As Integer = 0
        Dim retVal As Boolean = False
        Try

            RaiseEvent UpdateInfo(m_resource36, True)
            ' The baud rate is set on the port object before polling starts.
            DeviceModel.getInstance.PortCommunication.BaudrateOfOpenPort = 115200
            Dim iteration As Integer = 0
            ' Up to 201 attempts. Each one waits 50 ms for every one of the four identity commands
            ' plus 30 ms, so the pauses alone add up to roughly 46 seconds.
            For iteration = 0 To 200
                ' The cancel check runs without raising UpdateFinished, because the update worker
                ' raises it itself when this method returns False.
                If cancelUpdate(False) Then
                    retVal = False
                    Exit For
                End If
                RaiseEvent UpdateInfo(".", True)
                ' The identity command is DEVICE_IDENTITY offset by the requested group, so only
                ' that device type is accepted.
                m_currentDevice = identifyUpdatebleDevice(desiredPort, True, RCIcommand.DEVICE_IDENTITY.CmdValue + deviceType)
                If m_currentDevice IsNot Nothing Then
                    retVal = True
                    Exit For
                End If

                Thread.Sleep(30)
            Next

            If retVal Then
                RaiseEvent UpdateInfo(m_resource6 & vbNewLine, True)
            Else
                RaiseEvent UpdateInfo(m_resource7 & vbNewLine, True)
            End If
            log.InfoFormat("capture deviceType: {0} in update mode: {1}", deviceType, retVal)
            Return retVal
        Catch ex As Exception
            log.Error("error while capture device in update mode", ex)
        End Try
    End Function

    ''' <summary>
    ''' When a cancel is pending, this ends the update run: it clears the running flag, sends the
    ''' device back to application mode with one retry when needed and optionally raises
    ''' UpdateFinished. The cancel flag itself stays set until the worker's finally block.
    ''' </summary>
    Private Function cancelUpdate(Optional ByVal sendEvent As Boolean = True) As Boolean
        If Me.Canceled Then
            UpdateRunningW = False
            If ProcessorInUpdateMode Then
                If Not (startDeviceInApplicationMode(False)) Then startDeviceInApplicationMode(False)
            End If
            ' sendEvent is False only in captureDeviceInUpdate, whose caller raises the event
            ' itself.
            If sendEvent Then
                RaiseEvent UpdateFinished()
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The restore counterpart of cancelUpdate. It always raises RestoreFinished, since the restore
    ''' worker only returns after it.
    ''' </summary>
    Private Function cancelRestore() As Boolean
        If Me.Canceled Then
            RestoreRunningW = False
            If ProcessorInUpdateMode Then
                If Not (startDeviceInApplicationMode(False)) Then startDeviceInApplicationMode(False)
            End If
            RaiseEvent RestoreFinished()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    '''   open the port for update
    ''' </summary>
    ''' <returns>
    '''   [success|fail]
    ''' </returns>
    Public Function openPortForUpdate(ByVal portInfo As CommDeviceInfo) As Boolean
        ' Opens the given port at the rate the comm factory gives for its type, with 8 data bits,
        ' no parity and one stop bit. Without a port communication object the result is the
        ' Boolean default, False.
        If (DeviceModel.getInstance.PortCommunication IsNot Nothing) Then
            Dim baud As Integer = CommFactory.getCorrectBaudrate(portInfo.Type, True)
            openPortForUpdate = DeviceModel.getInstance.PortCommunication.Open(portInfo, baud, CommBits.BITS_8, Parity.None, StopBits.One, 16)

        Else

        End If

    End Function


    Public Sub updateProcessClosedByUser()
        ' With no device known, a following startUpdate ends at its device check unless the port
        ' is closed and no port is remembered, because only then does it search again.
        m_currentDevice = Nothing
    End Sub

#End Region


End Class
End Namespace
