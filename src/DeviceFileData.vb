Imports System.IO
Imports System.Text.RegularExpressions
Imports log4net
Imports ObdeRa.common
Imports ObdeRa.devicelog

Public Class DeviceFileData
    ''' <summary>
    ''' Created by RunningInstance on first access and reused afterwards. The Shared parsing helpers
    ''' write their error text to the info box through this instance.
    ''' </summary>
    Private Shared instance As DeviceFileData = Nothing
    ''' <summary>
    ''' Shared logger named after DeviceFileData. The nested PatientDataSet also logs its own errors
    ''' through it.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' RaiseEvent calls the handlers synchronously on the raising thread. Events raised from
    ''' ThreadLoadUpAllTherapydata, such as DataUploadAbort, therefore reach their handlers on the
    ''' worker thread, not the UI thread.
    ''' </summary>
    Public Event startSDwatchTimer()
    ''' <summary>
    ''' Raised after every change to m_InfoBoxText by writeFrameTextContent and
    ''' writeNewFrameTextContent. Listeners then read InfoBoxText to get the whole text.
    ''' </summary>
    Public Event InfoTextUpdated()
    Public Event SDformattingStarts()
    Public Event SDformattingFinished()
    Public Event SDProzessDone()
    Public Event DataUploadAbort()
    Public Event AllTherapyInterpretationIsDone()
    ''' <summary>
    ''' SaveSDArchiveInformation raises InitProgressView, ShowProgressView, RaiseProgressView and
    ''' CloseProgressView in that order. The class keeps no progress state of its own.
    ''' </summary>
    Public Event InitProgressView(ByVal ProgressViewCaption As String, ByVal ProgressViewComment As String, ByVal MaxProgressValue As Integer, ByVal BtnCancelText As String, ByVal ShowCancelButton As Boolean)
    Public Event ShowProgressView()
    Public Event RaiseProgressView()
    Public Event CloseProgressView()
    ''' <summary>
    ''' Filled by getContentAndFillPatientstruct. checkParity folds each new file into an earlier
    ''' entry of the same device, so the list holds one PatientDataSet per device name and serial
    ''' number. It is cleared when RunSDReadingProzess starts and when the user cancels.
    ''' </summary>
    Private m_TemporaryPatientList As ArrayList 'Struct that contains multiple PATDataset structs 
    ''' <summary>
    ''' Set by loadDatablocksInCurPatientstruct from an entry of m_TemporaryPatientList, or by
    ''' CreateCurrentPatient. CloseAll resets it. Most members read it through CurrentPatient
    ''' without checking for Nothing.
    ''' </summary>
    Private m_CurrentPatient As PatientDataSet
    ''' <summary>
    ''' Holds the DriveInfo objects in the same order as the labels GetDrives returns. The index the
    ''' user picks in the dialog can therefore address this list in formatSelectedDrive.
    ''' </summary>
    Private m_DriveList As ArrayList
    ''' <summary>
    ''' Set by OnUserCanceled while the modal dialog is open, and read after ShowDialog returns.
    ''' </summary>
    Private m_CanceledByUser As Boolean
    Private m_ErrorMessage As String
    ''' <summary>
    ''' Text shown in the dialog's info box. writeFrameTextContent appends to it and
    ''' writeNewFrameTextContent replaces it.
    ''' </summary>
    Private m_InfoBoxText As String
    Private m_curOfflinePath As String
    ''' <summary>
    ''' Counts OnLogsCOSTHSInterpreted callbacks. It goes back to 0 when ThreadLoadUpAllTherapydata
    ''' starts and when the count reaches the number of DAT files.
    ''' </summary>
    Private m_CounterTherapysInterpreted As Integer
    ''' <summary>
    ''' Replaced by every Run… call and disposed after ShowDialog returns, but never set back to
    ''' Nothing. The IsNot Nothing checks elsewhere only tell whether any dialog was created in this
    ''' instance.
    ''' </summary>
    Private myFrmSDreader As FrmSDcard
    ''' <summary>
    ''' Worker from the last LoadUpAllTherapydata call. ThreadLoadUpAllTherapydata polls
    ''' newWorker.IsCanceled, so that method has to run through this worker.
    ''' </summary>
    Private newWorker As LoadUpAllTherapydataWorker
    ''' <summary>
    ''' Key passed to decrypt_encryptData for the patient block of version 5 files that the PC did
    ''' not create.
    ''' </summary>
    Private m_PatientDataKey() As Byte = {&H0, &H0, &H0, &H0}
    ''' <summary>
    ''' True only while RunSDInitializingProzess shows its dialog. In that case
    ''' setFoldersAfterFormatting raises SDProzessDone instead of showing the finished message.
    ''' </summary>
    Private m_isInitFormatting As Boolean = False

#Region "Constants for all PatientBlocks"
    ''' <summary>
    ''' Each block in a csw file starts with a 16-bit tag read with BitConverter.ToInt16. Dynamic
    ''' blocks follow the tag with a 32-bit length and that many payload bytes. readDataBlock and
    ''' getFileDataWithoutAPCbackupBlock walk files by these tags.
    ''' </summary>
    Private Const CONST_FILEID As Int16 = &H6C 'Ox6C
    Private Const CONST_DEVICEID As Int16 = &H6D 'Ox6D
    Private Const CONST_DEVICEPARA As Int16 = &H6E 'Ox6E
    Private Const CONST_THERAPYDATA As Int16 = &H6F 'Ox6F
    Private Const CONST_THERAPYDATABACKUP As Int16 = &H70 'Ox70
    Private Const CONST_PATIENTDATA As Int16 = &H64 'Ox64
    Private Const CONST_PDBDATA As Int16 = &H170 'Ox170
    Private Const CONST_EZMDATA As Int16 = &H172 'Ox172
    Private Const CONST_SpO2DATA As Int16 = &H171 'Ox171
    ''' <summary>
    ''' getFileDataWithoutAPCbackupBlock cuts the payload of this block out before an APC file is
    ''' checked against its checksum.
    ''' </summary>
    Private Const CONST_APC_IGNORE_DATA As Int16 = &H1F4 'Ox1F4
    ''' <summary>
    ''' readDataBlock decodes bytes 6 to 9 of this block's payload as the file offset at which the
    ''' rotated APC data starts.
    ''' </summary>
    Private Const CONST_APC_POINTER As Int16 = &H1F5 'Ox1F5
    Private Const CONST_APCDATA As Int16 = &H190 'Ox190
    ''' <summary>
    ''' Followed by a fixed 4-byte sum instead of a length. verifyWithChecksum accepts a file only
    ''' when this tag, or CONST_CHECKBLOCK, sits six bytes before the end.
    ''' </summary>
    Private Const CONST_CHECKFILE As Int16 = &H2BC 'Ox2Bc
    ''' <summary>
    ''' Inside a PDB stream, readoutPDBDataBlocks treats this tag and its four following bytes as a
    ''' 6-byte marker after good sub-blocks.
    ''' </summary>
    Private Const CONST_CHECKBLOCK As Int16 = &H2BD 'Ox2Bd
#End Region

    ''' <summary>
    ''' Selector values for the selectedBlock argument of readDataBlock. They are not the tag
    ''' values; readDataBlock's Select Case maps each tag to its selector.
    ''' </summary>
    Public Enum DataBlock As Integer
        FileID = 0
        DeviceID = 1
        DevicePara = 2
        TherapyData = 3
        TherapyDataBackup = 4
        PatientData = 5
        PDBdata = 6
        EZMdata = 7
        SpO2data = 8
        APCignoreData = 9
        APCdata = 10
        APCpointer = 11
        FileCheckSum = 12
        BlockCheckSum = 13
    End Enum
    ''' <summary>
    ''' getFileSource reads this value from byte 4 of the FileID block. A missing or short FileID
    ''' reads as 0, which is createdByPC. Files marked usedByPDB or usedByDevice are kept out of the
    ''' patient list, and setUnusedPARtoUsed writes usedByPDB into PAR files it has consumed.
    ''' </summary>
    Public Enum FileSource As Integer
        createdByPC
        createdByPALM
        createdByPDB
        usedByPDB
        createdByDevice
        usedByDevice
    End Enum
    ''' <summary>
    ''' One entry per device found in the scanned files. It holds the identity fields parsed from
    ''' the blocks, the paths of all files merged into it, and copies of the raw blocks loaded from
    ''' the newest files.
    ''' </summary>
    Public Class PatientDataSet
        Private myFirstName As String
        Private myLastName As String
        Private myPatientID As String
        Private myDeviceName As String
        Private mySwVersion As Single
        Private mySerialNumber As String
        ''' <summary>
        ''' Full paths of every file merged into this entry, in the order they were processed.
        ''' getDATfileList, getPARfileList and getAPCfileName each filter a copy of it.
        ''' </summary>
        Private myDirectoryList As ArrayList
        Private myRootFolderPath As String 'SD root path, Example: "M:/Datenbox/DEVDATA"
        ''' <summary>
        ''' Set only when the parameters came whole from a PAR file because the entry had no DAT
        ''' file.
        ''' </summary>
        Private myIsInitParaData As Boolean = False
        Private myFileVersion As Integer
        Private myTypeOfDevice As Integer 'DeviceMode
        Private myFileInfo() As Byte 'WR Information ohne Patienten Info
        Private myDeviceInfo() As Byte
        Private myDevicePara() As Byte
        ''' <summary>
        ''' One flag per parameter byte. mergeDevicePara sets a flag to True where a PAR value
        ''' replaced the DAT value.
        ''' </summary>
        Private myDeviceParaChangedInfo() As Boolean
        Private myPatientData() As Byte
        Private myAPCData() As Byte
        Private mySource As DeviceFileData.FileSource
        Private myRCIversion As Integer
        ''' <summary>
        ''' Maps the number taken from each DAT file path to that file's DevicePara block. It is
        ''' built only when an APC file exists.
        ''' </summary>
        Private myParaArraysHistoryList As Hashtable
        Public Sub New()
            myDirectoryList = New ArrayList()
        End Sub
#Region "properties"
        Public Property SD_RootFolderPath() As String 'SD root path, Example: "M:/Datenbox/DEVDATA"
            Get
                Return myRootFolderPath
            End Get
            Set(ByVal Value As String)
                myRootFolderPath = Value
            End Set
        End Property
        Public Property IsInitParaData() As Boolean
            Get
                Return myIsInitParaData
            End Get
            Set(ByVal value As Boolean)
                myIsInitParaData = value
            End Set
        End Property
        Public Property FirstName() As String

            Get
                Return myFirstName
            End Get
            Set(ByVal Value As String)
                myFirstName = Value
            End Set
        End Property
        Public Property LastName() As String
            Get
                Return myLastName
            End Get
            Set(ByVal Value As String)
                myLastName = Value
            End Set
        End Property
        Public Property PatientID() As String
            Get
                Return myPatientID
            End Get
            Set(ByVal Value As String)
                myPatientID = Value
            End Set
        End Property
        Public Property DeviceName() As String
            Get
                Return myDeviceName
            End Get
            Set(ByVal Value As String)
                myDeviceName = Value
            End Set
        End Property
        Public Property SwVersion() As Single 'SwVersion
            Get
                Return mySwVersion
            End Get
            Set(ByVal value As Single)
                mySwVersion = value
            End Set
        End Property
        Public Property SerialNumber() As String 'SerialNumber
            Get
                Return mySerialNumber
            End Get
            Set(ByVal Value As String)
                mySerialNumber = Value
            End Set
        End Property
        Public Property FileVersion() As Integer
            Get
                Return myFileVersion
            End Get
            Set(ByVal value As Integer)
                myFileVersion = value
            End Set
        End Property
        Public Property TypeOfDevice() As Integer 'DeviceMode
            Get
                Return myTypeOfDevice
            End Get
            Set(ByVal value As Integer)
                myTypeOfDevice = value
            End Set
        End Property
        Public Property Source() As DeviceFileData.FileSource
            Get
                Return mySource
            End Get
            Set(ByVal value As DeviceFileData.FileSource)
                mySource = value
            End Set
        End Property
        Public Property RCIversion() As Integer
            Get
                Return myRCIversion
            End Get
            Set(ByVal value As Integer)
                myRCIversion = value
            End Set
        End Property
        ''' <summary>
        ''' The setter allocates a new array and copies Value into it, so later edits to the
        ''' caller's array do not reach the entry. A Nothing value throws on Value.Length. The
        ''' getter returns the stored array itself, so callers that edit it change the entry. The
        ''' other byte-array properties below work the same way.
        ''' </summary>
        Public Property memoryFileInfo() As Byte() 'WR Information ohne Patienten Info
            Get
                Return myFileInfo
            End Get
            Set(ByVal Value() As Byte)
                ReDim myFileInfo(Value.Length - 1)
                Array.Copy(Value, 0, myFileInfo, 0, Value.Length)
            End Set
        End Property
        Public Property memoryDeviceInfo() As Byte()
            Get
                Return myDeviceInfo
            End Get
            Set(ByVal Value() As Byte)
                ReDim myDeviceInfo(Value.Length - 1)
                Array.Copy(Value, 0, myDeviceInfo, 0, Value.Length)
            End Set
        End Property
        Public Property memoryDevicePara() As Byte()
            Get
                Return myDevicePara
            End Get
            Set(ByVal Value() As Byte)
                ReDim myDevicePara(Value.Length - 1)
                Array.Copy(Value, 0, myDevicePara, 0, Value.Length)
            End Set
        End Property

        ''' <summary>
        ''' The setter copies the flags in the same way, so setParaChangeInfo and mergeDevicePara
        ''' callers keep their own array.
        ''' </summary>
        Public Property DeviceParaChangedInfo() As Boolean()
            Get
                Return myDeviceParaChangedInfo
            End Get
            Set(ByVal Value() As Boolean)
                ReDim myDeviceParaChangedInfo(Value.Length - 1)
                Array.Copy(Value, 0, myDeviceParaChangedInfo, 0, Value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Stored by reference and not copied, unlike the array properties.
        ''' </summary>
        Public Property ParaArraysHistoryList() As Hashtable
            Get
                Return myParaArraysHistoryList
            End Get
            Set(ByVal value As Hashtable)
                myParaArraysHistoryList = value
            End Set
        End Property
        Public Property memoryPatientData() As Byte()
            Get
                Return myPatientData
            End Get
            Set(ByVal Value() As Byte)
                ReDim myPatientData(Value.Length - 1)
                Array.Copy(Value, 0, myPatientData, 0, Value.Length)
            End Set
        End Property
        Public Property memoryAPCData() As Byte()
            Get
                Return myAPCData
            End Get
            Set(ByVal Value() As Byte)
                ReDim myAPCData(Value.Length - 1)
                Array.Copy(Value, 0, myAPCData, 0, Value.Length)
            End Set
        End Property
        Public Sub addPathList(ByVal path As String)
            myDirectoryList.Add(path)
        End Sub
        ''' <summary>
        ''' Returns the live list, so a caller that sorts or edits it changes the entry. The
        ''' filtered getters below work on clones.
        ''' </summary>
        Public Function getPathList() As ArrayList
            Return myDirectoryList
        End Function
        ''' <summary>
        ''' Works on a clone, so removing the non-DAT paths does not shorten myDirectoryList.
        ''' Example: {"D:\DEVDATA\DAT00002.csw", "D:\DEVDATA\PAR00001.csw"} gives
        ''' {"D:\DEVDATA\DAT00002.csw"}. It returns Nothing only after an exception has been logged.
        ''' </summary>
        Public Function getDATfileList() As ArrayList
            Try
                If (getPathList() IsNot Nothing) Then
                    Dim FileList As ArrayList = CType(getPathList().Clone, ArrayList)
                    DeviceFileData.matchTemplateInFileNameList("(^DAT\d{5}.csw$)|(^DAT\d{5}.CSW$)", FileList)
                    Return FileList
                End If
            Catch ex As Exception
                DeviceFileData.log.Error("error while tried to get DatFileList in CurPatientstruct in Method: getDATfileList", ex)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same filter for PAR names, but without a Try, so errors reach the caller.
        ''' </summary>
        Public Function getPARfileList() As ArrayList
            Dim FileList As ArrayList = CType(getPathList().Clone, ArrayList)
            DeviceFileData.matchTemplateInFileNameList("(^PAR\d{5}.csw$)|(^PAR\d{5}.CSW$)", FileList)
            Return FileList
        End Function
        ''' <summary>
        ''' Returns the last APC name in path-list order, which is processing order and not sorted.
        ''' With no APC file, or after a logged exception, it returns Nothing.
        ''' </summary>
        Public Function getAPCfileName() As String
            Try
                Dim FileList As ArrayList = CType(getPathList().Clone, ArrayList)
                DeviceFileData.matchTemplateInFileNameList("(^APC\d{5}.csw$)|(^APC\d{5}.CSW$)", FileList)
                If FileList.Count > 0 Then
                    Return CType(FileList(FileList.Count - 1), String)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                DeviceFileData.log.ErrorFormat("Error in method getAPCfileName " & ex.ToString, ex.StackTrace)
            End Try
        End Function
#End Region
        ''' <summary>
        ''' Two entries are equal when device name and serial number match; patient names are not
        ''' compared. This method Shadows rather than Overrides Object.Equals, so it applies only
        ''' when called through a PatientDataSet-typed reference, as checkParity does. ArrayList and
        ''' Hashtable lookups still use Object.Equals.
        ''' </summary>
        Public Shadows Function Equals(ByVal thisObject As Object) As Boolean

            If TypeOf thisObject Is PatientDataSet Then
                Dim otherPat As PatientDataSet = CType(thisObject, PatientDataSet)
                ' VB's = operator treats a Nothing string as "", so two entries without device
                ' info compare equal.
                If Me.myDeviceName = otherPat.myDeviceName And Me.mySerialNumber = otherPat.mySerialNumber Then
                    Return True
                End If
            End If
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Every instance registers for DeviceModel's interpretation callback, not only
    ''' RunningInstance.
    ''' </summary>
    Public Sub New()
        m_TemporaryPatientList = New ArrayList
        addEventHandler()
    End Sub

    Private Sub addEventHandler()
        AddHandler DeviceModel.getInstance().OnLogsComplianceTherapyInterpreted, AddressOf OnLogsCOSTHSInterpreted

    End Sub


#Region "Propertys"
    ''' <summary>
    ''' The constructor is public, so further instances can exist beside this shared one.
    ''' </summary>
    Public Shared ReadOnly Property RunningInstance() As DeviceFileData
        Get
            If instance Is Nothing Then
                instance = New DeviceFileData
            End If
            Return instance
        End Get
    End Property
    Public ReadOnly Property CurrentPatient() As PatientDataSet
        Get
            Return m_CurrentPatient
        End Get
    End Property
    Public ReadOnly Property InfoBoxText() As String
        Get
            Return m_InfoBoxText
        End Get
    End Property
    Private Property Errormsg() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal value As String)
            m_ErrorMessage = value
        End Set
    End Property
    Public Property CurrentOfflinePath() As String
        Get
            Return m_curOfflinePath
        End Get
        Set(ByVal value As String)
            m_curOfflinePath = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Shows the reading dialog modally. Work then happens in three handlers: Activated runs
    ''' getContentAndsetFrame once to scan the card, OKSelected runs LoadDataFromSDcard with the
    ''' chosen index, and CanceledByUser runs OnUserCanceled. Returns True only when the user did
    ''' not cancel and at least one patient was found.
    ''' </summary>
    Public Function RunSDReadingProzess() As Boolean
        Try
            m_InfoBoxText = ""
            myFrmSDreader = New FrmSDcard(Me)


            AddHandler myFrmSDreader.Activated, AddressOf Me.getContentAndsetFrame
            AddHandler myFrmSDreader.OKSelected, AddressOf Me.LoadDataFromSDcard
            AddHandler myFrmSDreader.CanceledByUser, AddressOf Me.OnUserCanceled
            m_CanceledByUser = False
            ' Cleared before ShowDialog because the Activated handler fills the list while the
            ' dialog is open.
            m_TemporaryPatientList.Clear()
            ' ShowDialog blocks until the dialog closes. Scanning and loading happen in the
            ' handlers during that time.
            myFrmSDreader.ShowDialog()
            myFrmSDreader.Dispose()
            ' OnUserCanceled also clears the list, so after a cancel both conditions hold.
            If m_CanceledByUser Or m_TemporaryPatientList.Count = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            log.ErrorFormat("RunProzess, " & ex.ToString, "DeviceDataClass.vb")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same dialog as the format process but also handles cancel. m_isInitFormatting is
    ''' True only while the dialog is open, so a completed format ends with SDProzessDone. Returns
    ''' False after a cancel or an exception.
    ''' </summary>
    Public Function RunSDInitializingProzess() As Boolean
        Try
            m_InfoBoxText = ""
            'We don't need a List of all Informations, reset to prevent wrong content
            m_DriveList = New ArrayList

            myFrmSDreader = New FrmSDcard(Me)
            AddHandler myFrmSDreader.Activated, AddressOf ShowAllDrivesForInitialization
            m_isInitFormatting = True
            AddHandler myFrmSDreader.StartSelected, AddressOf formatSelectedDrive
            AddHandler myFrmSDreader.CanceledByUser, AddressOf OnUserCanceled
            m_CanceledByUser = False
            myFrmSDreader.ShowDialog()
            myFrmSDreader.Dispose()
            m_isInitFormatting = False
            Return Not m_CanceledByUser
        Catch ex As Exception
            log.ErrorFormat("RunProzess, " & ex.ToString, "DeviceDataClass.vb")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Formatting without initialization. No cancel handler is attached, and SDformattingFinished
    ''' is raised only when the dialog returns DialogResult.OK.
    ''' </summary>
    Public Sub runSDFormatProzess()
        Try
            m_InfoBoxText = ""
            'We don't need a List of all Informations, reset to prevent wrong content
            m_DriveList = New ArrayList

            myFrmSDreader = New FrmSDcard(Me)
            AddHandler myFrmSDreader.Activated, AddressOf ShowAllDrivesForFormatting
            AddHandler myFrmSDreader.StartSelected, AddressOf formatSelectedDrive
            If myFrmSDreader.ShowDialog() = DialogResult.OK Then
                RaiseEvent SDformattingFinished()
            End If
            myFrmSDreader.Dispose()
        Catch ex As Exception
            log.ErrorFormat("RunProzess, " & ex.ToString, "DeviceDataClass.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Runs once, on the dialog's first activation. Activated fires each time the form regains
    ''' focus, so the handler removes itself first; a second scan would append the same drives to
    ''' m_DriveList again.
    ''' </summary>
    Private Sub ShowAllDrivesForFormatting(ByVal sender As Object, ByVal e As EventArgs)
        Try

            RemoveHandler myFrmSDreader.Activated, AddressOf ShowAllDrivesForFormatting
            myFrmSDreader.setCaption(ResourceTools.getResourceString(Deklarationen.PRFrmMain.MnuLng, 38, "Format SD-Card"))
            myFrmSDreader.setHeadLabel(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 73, "Searching changeable drives…"))
            myFrmSDreader.changeButton(False, False, True, False, True)
            myFrmSDreader.Refresh()

            ' GetDrives fills m_DriveList as a side effect. The returned queue holds the matching
            ' labels in the same order.
            Dim driveQueue As Queue = GetDrives()

            ' When no removable drive is found, the dialog only shows the info text and the button
            ' set for leaving.
            If m_DriveList.Count < 1 Then
                myFrmSDreader.changeButton(False, False, False, True, False)
                Dim Msg As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 72, "No changeable drives found.")
                myFrmSDreader.setHeadLabel(Msg)

                writeFrameTextContent(Msg + Environment.NewLine)
                If Not myFrmSDreader Is Nothing Then
                    myFrmSDreader.TextBoxInfo.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 116, "No valid mass storage device (SD card) has been detected at your PC. Please insert SD card via card reader/SD slot at your computer. The SD card must not be at the device!")
                    myFrmSDreader.PnlInfo.Visible = True
                End If
            Else
                myFrmSDreader.setViewContentForDrives(driveQueue)
                writeFrameTextContent("Please select the drive you want to format and press start." + Environment.NewLine)
                writeFrameTextContent("Bitte wählen sie ein Laufwerk aus, welches Sie formatieren möchten und drücken Sie auf starten!" + Environment.NewLine)
                Dim msg As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 84, "Please select the drive you want to format and press the start button.")
                MsgBox(msg)
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Method ShowAllDrivesForFormatting " + ex.ToString, ex.StackTrace)
        Finally
            ' Finally closes the progress bar that GetDrives opened, also after an exception.
            If myFrmSDreader.ToolStripProgressBar1.Visible = True Then
                myFrmSDreader.CloseToolstripProgressbar()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ShowAllDrivesForFormatting. Only the captions, the messages and the buttons
    ''' enabled when nothing is found differ.
    ''' </summary>
    Private Sub ShowAllDrivesForInitialization(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RemoveHandler myFrmSDreader.Activated, AddressOf ShowAllDrivesForInitialization
            myFrmSDreader.setCaption(ResourceTools.getResourceString(Deklarationen.PRFrmMain.MnuLng, 42, "Initialize SD-Card"))
            myFrmSDreader.setHeadLabel(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 73, "Searching removable medium..."))
            myFrmSDreader.changeButton(False, False, True, False, True)
            myFrmSDreader.Refresh()

            Dim driveQueue As Queue = GetDrives()

            If m_DriveList.Count < 1 Then
                myFrmSDreader.changeButton(False, False, False, False, True)

                Dim Msg As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 72, "No removable medium found.")
                myFrmSDreader.setHeadLabel(Msg)

                writeFrameTextContent(Msg + Environment.NewLine)
                If Not myFrmSDreader Is Nothing Then
                    myFrmSDreader.TextBoxInfo.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 116, "No valid mass storage device (SD card) has been detected at your PC. Please insert SD card via card reader/SD slot at your computer. The SD card must not be at the device!")
                    myFrmSDreader.PnlInfo.Visible = True
                End If
            Else
                myFrmSDreader.setViewContentForDrives(driveQueue)
                writeFrameTextContent("Please select the drive you want to initialize and press start." + Environment.NewLine)
                writeFrameTextContent("Bitte wählen sie ein Laufwerk aus, welches Sie initialisieren möchten und drücken Sie auf starten!" + Environment.NewLine)
                Dim msg As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 94, "Please select drive which shall be initialised. Press Start to begin.")
                MsgBox(msg)
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Method ShowAllDrivesForInitialization " + ex.ToString, ex.StackTrace)
        Finally
            If myFrmSDreader.ToolStripProgressBar1.Visible = True Then
                myFrmSDreader.CloseToolstripProgressbar()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lists ready removable drives. Each one is enqueued as "label (name)", for example
    ''' "THERAPY-SD (E:\)", and its DriveInfo is added to m_DriveList at the same position. Drives
    ''' that are not ready are skipped, since reading VolumeLabel on them throws. An exception ends
    ''' the scan and returns the drives found so far.
    ''' </summary>
    Private Function GetDrives() As Queue
        Dim driveQueue As New Queue
        Try
            Dim drives() As System.IO.DriveInfo
            drives = System.IO.DriveInfo.GetDrives()

            ' Advances one progress step per drive, ready or not, so the bar maximum is
            ' drives.Length.
            myFrmSDreader.InitAndShowToolstripProgressbar(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 70, "loading…"), drives.Length, 1)
            For Each drive As System.IO.DriveInfo In drives
                myFrmSDreader.raiseStatusProgessbar()
                If drive.IsReady Then
                    Dim name As String = drive.Name
                    Dim volumeLabel As String = drive.VolumeLabel
                    Select Case drive.DriveType
                        Case IO.DriveType.Removable
                            driveQueue.Enqueue(volumeLabel + " (" + name + ")")
                            Me.m_DriveList.Add(drive)
                        Case Else

                    End Select
                End If
            Next


        Catch ex As Exception
            log.ErrorFormat("error in Method getDrives " + ex.ToString, ex.StackTrace)
        End Try

        Return driveQueue
    End Function
    ''' <summary>
    ''' Activated handler of the reading dialog. It removes itself so the scan runs once and presets
    ''' Errormsg to the generic text. It then shows the patient list, or the error when
    ''' readSdInformation fails or finds no patient.
    ''' </summary>
    Private Sub getContentAndsetFrame(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RemoveHandler myFrmSDreader.Activated, AddressOf getContentAndsetFrame
            myFrmSDreader.setCaption(ResourceTools.getResourceString(Deklarationen.PRFrmMain.MnuLng, 37, "reading SD-Card"))
            myFrmSDreader.setHeadLabel(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 74, "Searching for patient data…"))
            myFrmSDreader.Refresh()
            ' readSdInformation replaces this text only when no card is found; every other failure
            ' shows this generic message.
            Errormsg = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 76, "No information found.")
            If readSdInformation() Then
                If Not m_TemporaryPatientList.Count = 0 Then
                    myFrmSDreader.setHeadLabel(ResourceTools.getResourceString(Deklarationen.PRFrmMain.MnuLng, 17, "patient data:"))
                    myFrmSDreader.setViewContentForPatients(m_TemporaryPatientList)
                    myFrmSDreader.changeButton(True, False, False, False, True)
                Else
                    myFrmSDreader.changeButton(False, False, False, True, False)
                    myFrmSDreader.setHeadLabel(Errormsg)
                    writeFrameTextContent("No correct information on SD found." + Environment.NewLine)
                End If
            Else
                myFrmSDreader.setHeadLabel(Errormsg)
                myFrmSDreader.changeButton(False, False, False, True, False)
            End If
        Catch ex As Exception
            log.ErrorFormat("getContentAndsetFrame, " & ex.ToString, "DeviceDataClass.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Makes entry patientNumber the current patient and fills its blocks. In SD mode, the newest
    ''' DAT file (last after sorting) supplies FileID, DeviceID, DevicePara and PatientData. The
    ''' newest PAR file still marked createdByPC then overrides them, merging the parameters when a
    ''' DAT file was present. The APC file supplies the APC data, and with an APC file every DAT's
    ''' parameters are kept by number. Offline, every path counts as a DAT file.
    ''' </summary>
    Private Sub loadDatablocksInCurPatientstruct(ByVal patientNumber As Integer, ByVal isSDInformation As Boolean)
        Try
            Dim dataArray() As Byte
            Dim DatFileList As ArrayList
            Dim PARFileList As ArrayList
            Dim fileinfo() As Byte
            Dim deviceInfo() As Byte
            Dim deviceParameter() As Byte
            Dim patientData() As Byte
            Dim APCdata() As Byte
            Dim DeviceParaHistory As Hashtable
            Dim curAPCpath As String

            m_CurrentPatient = CType(m_TemporaryPatientList(patientNumber), PatientDataSet)

            If isSDInformation Then
                DatFileList = CurrentPatient.getDATfileList()
                ' Sorts the clone. Names carry five zero-padded digits, so string order matches
                ' number order: DAT00009 sorts before DAT00010.
                DatFileList.Sort()

                PARFileList = CurrentPatient.getPARfileList()
                PARFileList.Sort()

                curAPCpath = CurrentPatient.getAPCfileName()
                If curAPCpath Is Nothing Then
                    log.Info("No APC-File found for current Device with serial number: " & CurrentPatient.SerialNumber)
                End If
            Else
                ' Offline the path list itself is used, not a clone. PARFileList and curAPCpath
                ' stay Nothing, so the PAR and history steps are skipped.
                DatFileList = CurrentPatient.getPathList()
            End If

            Me.writeFrameTextContent(Environment.NewLine + "Getting device data....." + Environment.NewLine)

            Dim hasDatFiles As Boolean = False

            If Not DatFileList Is Nothing Then
                If DatFileList.Count > 0 Then
                    hasDatFiles = True
                    Dim curPath As Object = DatFileList(DatFileList.Count - 1) 'jüngste Extracted Datafrom der sortierten Liste
                    ' getDataFromFile returns Nothing when the read fails. readDataBlock then
                    ' throws on DataArray.Length, logs the error and returns False, so nothing
                    ' below is replaced.
                    dataArray = getDataFromFile(curPath)

                    ' Each call returns True only when the block exists with a positive length. A
                    ' missing block leaves the entry's earlier value in place.
                    Dim isNewFileinfo As Boolean = readDataBlock(dataArray, DataBlock.FileID, fileinfo, curPath)
                    Dim isDeviceinfo As Boolean = readDataBlock(dataArray, DataBlock.DeviceID, deviceInfo, curPath)
                    Dim isNewparameter As Boolean = readDataBlock(dataArray, DataBlock.DevicePara, deviceParameter, curPath)
                    Dim isPatientData As Boolean = readDataBlock(dataArray, DataBlock.PatientData, patientData, curPath)
                    If isNewFileinfo Then
                        CurrentPatient.memoryFileInfo = fileinfo
                    End If
                    If isDeviceinfo Then
                        CurrentPatient.memoryDeviceInfo = deviceInfo
                    End If
                    If isNewparameter Then
                        CurrentPatient.memoryDevicePara = deviceParameter
                    End If
                    If isPatientData Then
                        CurrentPatient.memoryPatientData = patientData
                    End If
                End If
            End If

            'Load all older Device Parameter-history changes
            If Not PARFileList Is Nothing Then
                If PARFileList.Count > 0 Then
                    ' Only PAR files whose source byte is still createdByPC count. Files that
                    ' setUnusedPARtoUsed has marked usedByPDB are skipped.
                    Dim unusedPARList As ArrayList = getUnusedPARfiles(PARFileList)
                    If unusedPARList.Count > 0 Then
                        ' PARFileList was sorted above, and getUnusedPARfiles keeps that order, so
                        ' the last element is the highest-numbered unused PAR file.
                        Dim curPath As Object = unusedPARList(unusedPARList.Count - 1)
                        dataArray = getDataFromFile(curPath)

                        If Not dataArray Is Nothing Then
                            Dim isNewFileinfo As Boolean = readDataBlock(dataArray, DataBlock.FileID, fileinfo, curPath)
                            Dim isDeviceinfo As Boolean = readDataBlock(dataArray, DataBlock.DeviceID, deviceInfo, curPath)
                            Dim isNewparameter As Boolean = readDataBlock(dataArray, DataBlock.DevicePara, deviceParameter, curPath)
                            Dim isPatientData As Boolean = readDataBlock(dataArray, DataBlock.PatientData, patientData, curPath)
                            If isNewFileinfo Then
                                CurrentPatient.memoryFileInfo = fileinfo
                            End If
                            If isDeviceinfo Then
                                CurrentPatient.memoryDeviceInfo = deviceInfo
                            End If
                            If isNewparameter Then
                                ' With a DAT file present, mergeDevicePara writes the PAR values
                                ' over the DAT parameters and returns the per-byte flags. VB
                                ' passes the property ByRef by copy-in/copy-out, so the
                                ' memoryDevicePara setter runs again with the merged array after
                                ' the call.
                                If hasDatFiles Then
                                    CurrentPatient.DeviceParaChangedInfo = mergeDevicePara(CurrentPatient.memoryDevicePara, deviceParameter)
                                Else
                                    ' With no DAT file, the PAR parameters are taken whole, and
                                    ' IsInitParaData records that.
                                    CurrentPatient.memoryDevicePara = deviceParameter
                                    CurrentPatient.IsInitParaData = True
                                End If
                            End If
                            If isPatientData Then
                                CurrentPatient.memoryPatientData = patientData
                            End If
                        End If
                    End If
                End If
            End If

            ' curAPCpath is Nothing offline or when the card has no APC file. getDataFromFile then
            ' returns Nothing and this step is skipped.
            dataArray = getDataFromFile(curAPCpath)
            If Not dataArray Is Nothing Then
                ' The APCdata case of readDataBlock returns the data already rotated to start at
                ' the APC start position.
                If readDataBlock(dataArray, DataBlock.APCdata, APCdata, curAPCpath) Then
                    CurrentPatient.memoryAPCData = APCdata
                End If
            End If


            ' History keys come from getIntegerFromString of each path, so
            ' "D:\DEVDATA\DAT00012.csw" gives 12. Hashtable.Add throws on a repeated key, which
            ' ends the method through the Catch.
            If Not curAPCpath Is Nothing Then
                If Not DatFileList Is Nothing Then
                    DeviceParaHistory = New Hashtable
                    For Each curDatPath As String In DatFileList
                        dataArray = getDataFromFile(curDatPath)

                        ' readDataBlock ReDims its target on every call, so each hashtable value
                        ' is a separate array.
                        If readDataBlock(dataArray, DataBlock.DevicePara, deviceParameter, curDatPath) Then
                            DeviceParaHistory.Add(getIntegerFromString(curDatPath), deviceParameter)
                        End If

                    Next
                    CurrentPatient.ParaArraysHistoryList = DeviceParaHistory

                End If
            End If
            ' myFrmSDreader is never reset after Dispose. SDProzessDone is therefore raised
            ' whenever this instance has created a dialog at some point.
            If Not myFrmSDreader Is Nothing Then
                RaiseEvent SDProzessDone()
            End If
        Catch ex As Exception
            writeFrameTextContent("Error while loading Patientdata.")
            log.ErrorFormat("loadDatablocksInCurPatientstruct, " & ex.ToString, "DeviceDataClass.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh entry from blocks the caller already holds and makes it current without
    ''' touching m_TemporaryPatientList. The parsed fields skip missing blocks, but the four memory
    ''' setters throw on Nothing. A missing block therefore leaves m_CurrentPatient unchanged and
    ''' only logs the error.
    ''' </summary>
    Public Sub CreateCurrentPatient(ByVal FileID() As Byte, ByVal DeviceID() As Byte, ByVal DeviceParameterData() As Byte, ByVal PatientData() As Byte)
        Try
            Dim newPatientDataSet As PatientDataSet = New PatientDataSet
            If FileID IsNot Nothing Then newPatientDataSet.FileVersion = getFileVersion(FileID)
            If FileID IsNot Nothing Then newPatientDataSet.TypeOfDevice = getTypeOfDevice(FileID)
            If FileID IsNot Nothing Then newPatientDataSet.Source = getFileSource(FileID)
            If FileID IsNot Nothing Then newPatientDataSet.RCIversion = getRCIversion(FileID)

            If PatientData IsNot Nothing Then newPatientDataSet.FirstName = getFirstName(PatientData)
            If PatientData IsNot Nothing Then newPatientDataSet.LastName = getLastName(PatientData)
            If PatientData IsNot Nothing Then newPatientDataSet.PatientID = getPatientID(PatientData)
            If DeviceID IsNot Nothing Then newPatientDataSet.DeviceName = getDevicename(DeviceID)
            If DeviceID IsNot Nothing Then newPatientDataSet.SwVersion = getSwVersion(DeviceID)
            If DeviceID IsNot Nothing Then newPatientDataSet.SerialNumber = getSerialNumber(DeviceID)

            newPatientDataSet.memoryFileInfo = FileID
            newPatientDataSet.memoryDeviceInfo = DeviceID
            newPatientDataSet.memoryDevicePara = DeviceParameterData
            newPatientDataSet.memoryPatientData = PatientData

            m_CurrentPatient = newPatientDataSet
        Catch ex As Exception
            log.ErrorFormat("Error in method CreateCurrentPatient " + ex.ToString, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Concatenates every run of digits in value and parses the result, so
    ''' "D:\DEVDATA\DAT00012.csw" gives "00012" and then 12. Digits in folder names are joined in as
    ''' well. A string without digits makes Convert.ToInt32 throw on the empty string.
    ''' </summary>
    Private Shared Function getIntegerFromString(ByVal value As String) As Integer
        Dim resultstring As String = String.Empty
        Dim newMatchCollection As MatchCollection = Regex.Matches(value, "\d+")
        For Each newMatch As Match In newMatchCollection
            resultstring = resultstring & newMatch.ToString()
        Next

        Return Convert.ToInt32(resultstring)
    End Function
    ''' <summary>
    ''' Starts a background worker that runs ThreadLoadUpAllTherapydata. The worker is stored in
    ''' newWorker because that method polls newWorker.IsCanceled.
    ''' </summary>
    Public Sub LoadUpAllTherapydata(ByVal isSDInformation As Boolean)
        newWorker = New LoadUpAllTherapydataWorker("ThreadLoadUpAllTherapydata", True, Nothing, isSDInformation, Me)
        newWorker.start()
    End Sub
    ''' <summary>
    ''' Requests cancellation, then blocks until the worker thread ends. The worker checks the flag
    ''' only between files, so the file in progress is finished first.
    ''' </summary>
    Public Sub cancelTherapieDataLoading()
        If Not newWorker Is Nothing Then
            newWorker.cancel()
            newWorker.join()
        End If

    End Sub
    ''' <summary>
    ''' Reads the current patient's DAT files in name order. From each it takes the therapy block,
    ''' or the backup block when the first is all zero, and the EZM block, and hands them to
    ''' DeviceModel.interpretDeviceLogs. firstDatBlock is True only for the first file. An empty
    ''' list raises DataUploadAbort instead.
    ''' </summary>
    Public Sub ThreadLoadUpAllTherapydata(ByVal isSDInformation As Boolean)
        Try
            Dim firstDatBlock As Boolean = True
            Dim RawDeviceMemoryblock() As Byte
            Dim RawRealTimeblock() As Byte
            Dim dataArray() As Byte
            Dim DatFileList As ArrayList
            ' Reset here so that OnLogsCOSTHSInterpreted counts only the callbacks from this run.
            m_CounterTherapysInterpreted = 0

            If isSDInformation Then
                DatFileList = CurrentPatient.getDATfileList()
                DatFileList.Sort()
            Else
                DatFileList = CurrentPatient.getPathList()
            End If

            If DatFileList.Count > 0 Then
                For i = 0 To DatFileList.Count - 1
                    If newWorker.IsCanceled Then
                        Exit Sub
                    End If
                    dataArray = getDataFromFile(DatFileList(i))

                    Dim newRawDeviceDatas As DeviceRawData = New DeviceRawData()

                    Dim therapyBlockRead As Object = readDataBlock(dataArray, DataBlock.TherapyData, RawDeviceMemoryblock, DatFileList(i))
                    ' readDataBlock returns four zero bytes for a missing block. A missing
                    ' TherapyData block and an all-zero one both fall back to TherapyDataBackup.
                    ' If the backup is also missing, the result below is False.
                    If (isByteArrayEmpty(RawDeviceMemoryblock)) Then
                        therapyBlockRead = readDataBlock(dataArray, DataBlock.TherapyDataBackup, RawDeviceMemoryblock, DatFileList(i))
                    End If

                    If therapyBlockRead Then
                        ' For sources other than PDB, reworkReceivedDeviceMemory lays the block
                        ' out as a device memory image. PDB data is passed on as read.
                        If DeviceModel.getInstance().CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.PDB Then
                            RawDeviceMemoryblock = reworkReceivedDeviceMemory(RawDeviceMemoryblock)
                        End If

                        newRawDeviceDatas.RawDeviceMemoryData = RawDeviceMemoryblock


                        log.Info("THS/COS- data loaded from File: " + DatFileList(i))
                    Else

                        log.ErrorFormat("Error in block reading THS/COS " + DatFileList(i))
                    End If


                    ' EZM data lives inside the PDB block. readDataBlock returns True whenever a
                    ' PDB block exists; with no EZM sub-block the array is then four zero bytes.
                    Dim realTimeBlockRead As Object = readDataBlock(dataArray, DataBlock.EZMdata, RawRealTimeblock, DatFileList(i))

                    If realTimeBlockRead Then
                        newRawDeviceDatas.RawRealTimeData = RawRealTimeblock
                        log.Info("EZM- data loaded from File: " + DatFileList(i))
                    Else
                        log.ErrorFormat("Error in block reading EZM " + DatFileList(i))
                    End If

                    ' In SD mode the file path is passed along; offline it is Nothing.
                    If isSDInformation Then
                        DeviceModel.getInstance().interpretDeviceLogs(firstDatBlock, DatFileList(i), newRawDeviceDatas)
                    Else
                        DeviceModel.getInstance().interpretDeviceLogs(firstDatBlock, Nothing, newRawDeviceDatas)
                    End If
                    firstDatBlock = False

                    log.Info("all data from File: " + DatFileList(i) + " loaded and send to data processing unit.")

                Next
            Else
                RaiseEvent DataUploadAbort()
            End If

        Catch ex As Exception
            log.Error("error in ThreadMethod: ThreadLoadUpAllTherapydata " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shared variant for a caller-chosen set of DAT files. It sorts the passed list in place, also
    ''' reads SpO2 data, and feeds each file to the device's DeviceLogs.interpretPartialDeviceLogs.
    ''' It never checks for cancellation and does not touch the interpretation counter.
    ''' </summary>
    Public Shared Sub LoadUpSelectedTherapydata(ByVal DATfileList As ArrayList)
        Try

            Dim firstDatBlock As Boolean = True
            Dim dataArray() As Byte
            Dim RawDeviceMemoryblock() As Byte
            Dim RawRealTimeblock() As Byte
            Dim RawOxygenblock() As Byte

            DATfileList.Sort()

            If DATfileList.Count > 0 Then
                For i = 0 To DATfileList.Count - 1
                    dataArray = getDataFromFile(DATfileList(i))

                    Dim newRawDeviceDatas As DeviceRawData = New DeviceRawData()

                    Dim therapyBlockRead As Object = readDataBlock(dataArray, DataBlock.TherapyData, RawDeviceMemoryblock, DATfileList(i))
                    If (isByteArrayEmpty(RawDeviceMemoryblock)) Then
                        therapyBlockRead = readDataBlock(dataArray, DataBlock.TherapyDataBackup, RawDeviceMemoryblock, DATfileList(i))
                    End If

                    If therapyBlockRead Then
                        If DeviceModel.getInstance().CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.PDB Then
                            RawDeviceMemoryblock = reworkReceivedDeviceMemory(RawDeviceMemoryblock)
                        End If

                        newRawDeviceDatas.RawDeviceMemoryData = RawDeviceMemoryblock
                        log.Info("THS/COS- data loaded from File: " + DATfileList(i))
                    Else
                        log.ErrorFormat("Error in block reading THS/COS " + DATfileList(i))
                    End If


                    Dim realTimeBlockRead As Object = readDataBlock(dataArray, DataBlock.EZMdata, RawRealTimeblock, DATfileList(i))

                    If realTimeBlockRead Then
                        newRawDeviceDatas.RawRealTimeData = RawRealTimeblock
                        log.Info("EZM- data loaded from File: " + DATfileList(i))
                    Else
                        log.ErrorFormat("Error in block reading EZM " + DATfileList(i))
                    End If

                    Dim oxygenBlockRead As Object = readDataBlock(dataArray, DataBlock.SpO2data, RawOxygenblock, DATfileList(i))

                    If oxygenBlockRead Then
                        newRawDeviceDatas.RawOxygenData = RawOxygenblock
                        log.Info("Oxigendata loaded from File: " + DATfileList(i))
                    Else
                        log.ErrorFormat("Error in block reading SpO2 " + DATfileList(i))
                    End If
                    DeviceModel.getInstance().CurrentDevice.DeviceLogs.interpretPartialDeviceLogs(firstDatBlock, newRawDeviceDatas)


                    firstDatBlock = False

                    log.Info("all data from File: " + DATfileList(i) + " loaded and send to data processing unit.")

                Next
            End If

        Catch ex As Exception
            log.Error("error in Method: LoadUpSelectedTherapydata " + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens one file outside SD mode. The file becomes a patient entry and is loaded as entry 0.
    ''' m_TemporaryPatientList is not cleared first, so entry 0 is this file only if the list was
    ''' empty. The helpers log their own errors, so the method still returns True after most
    ''' failures.
    ''' </summary>
    Public Function OpenNewFilePatientData(ByVal path As String) As Boolean
        Try
            Dim FileArray() As Byte = getDataFromFile(path)
            getContentAndFillPatientstruct(path, FileArray, 0, Nothing)
            loadDatablocksInCurPatientstruct(0, False)
            Return True
        Catch ex As Exception
            log.Error("error while opening File from Path in Method: OpenNewFilePatientData", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a copy of the file with the payload of the first CONST_APC_IGNORE_DATA block cut
    ''' out, keeping that block's tag and length field, so verifyWithChecksum can check APC files.
    ''' With no such block, the input array itself is returned. Tags not listed below move the walk
    ''' on by two bytes only.
    ''' </summary>
    Private Function getFileDataWithoutAPCbackupBlock(ByRef curFileArray() As Byte, ByVal currentFilePath As String) As Byte()
        Dim blockLength As Int64
        Dim curPosition As Int32 = 0
        Try

            While curPosition < curFileArray.Length - 2
                Dim tag As Int16 = BitConverter.ToInt16(curFileArray, curPosition)
                curPosition += 2
                Select Case tag
                    Case CONST_FILEID, CONST_DEVICEID, CONST_DEVICEPARA, CONST_THERAPYDATA, CONST_THERAPYDATABACKUP, _
                    CONST_PATIENTDATA, CONST_PDBDATA, CONST_EZMDATA, CONST_SpO2DATA, CONST_APCDATA, CONST_CHECKFILE, _
                    CONST_CHECKBLOCK 'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(curFileArray, curPosition)
                        curPosition += 4
                        curPosition += blockLength

                    Case CONST_APC_IGNORE_DATA
                        ' position is where the ignore block's payload starts: the tag ends at
                        ' curPosition, then come four length bytes.
                        Dim position As Integer = curPosition + 4 'start-end apcIgnoreData
                        blockLength = BitConverter.ToInt32(curFileArray, curPosition)
                        ' Example: a tag at offset 100 puts curPosition at 102. With a length of
                        ' 50, position is 106, the payload spans 106 to 155, and
                        ' endApcignoreDataBlock is 156. Bytes 0 to 105 are kept, and copying
                        ' resumes at 156.
                        Dim endApcignoreDataBlock As Integer = curPosition + 4 + blockLength
                        Dim ByteLengthAfterApcIgnoreData As Integer = curFileArray.Length - 1 - endApcignoreDataBlock 'count of all Data smaller Position
                        Dim newByteArray(position + ByteLengthAfterApcIgnoreData) As Byte
                        Array.Copy(curFileArray, 0, newByteArray, 0, position)
                        Array.Copy(curFileArray, endApcignoreDataBlock, newByteArray, position, ByteLengthAfterApcIgnoreData)
                        Return newByteArray

                End Select
            End While
            Return curFileArray

        Catch ex As Exception
            log.ErrorFormat("error while parsing APC-Data from file: " + currentFilePath + " catched in method getAPCdataWithoutIgnoreBlocks  " + ex.ToString, ex.StackTrace)
            RunningInstance.writeFrameTextContent("Error while deleting ignoreblock in csw-Data from file: " + currentFilePath + Environment.NewLine)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the tag-length-value blocks from the start and copies the payload of the first block
    ''' of the selected kind into targetArray, returning True. targetArray is first set to four zero
    ''' bytes, which is what callers get when the block is missing. Any exception, including Nothing
    ''' input or a length that runs past the end, is logged, written to RunningInstance's info text,
    ''' and returns False.
    ''' </summary>
    Private Shared Function readDataBlock(ByVal DataArray() As Byte, ByVal selectedBlock As Integer, ByRef targetArray() As Byte, ByVal curPath As String) As Boolean
        Dim curPosition As Int32 = 0 'Für spätere Non-Debug Varianten ruhig bei Deklaration 0 setzen
        Try
            'Deklaration
            Dim blockLength As Int64
            targetArray = BitConverter.GetBytes(0)
            ' The result is preset to True, so every Exit Function after a copy reports success.
            readDataBlock = True
            ' The loop runs while at least three bytes remain ahead of curPosition.
            While curPosition < DataArray.Length - 2
                Dim tag As Int16 = BitConverter.ToInt16(DataArray, curPosition)
                curPosition = curPosition + 2 'startposition
                ' An unknown tag matches no Case, so the walk moves on by two bytes and reads the
                ' next tag there.
                Select Case tag
                    Case CONST_FILEID  'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        ' A block with zero length is skipped over its 6-byte header and is never
                        ' returned.
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.FileID Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_DEVICEID
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.DeviceID Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_DEVICEPARA
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.DevicePara Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_PATIENTDATA
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.PatientData Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_APC_IGNORE_DATA
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.APCignoreData Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_APCDATA 'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.APCdata Then
                                Dim tempDivResult As Int64

                                ' APC data is kept in whole 13-byte records and any remainder is
                                ' dropped. For example, a length of 100 leaves 100 mod 13 = 9, so
                                ' 91 bytes (7 records) are used.
                                Math.DivRem(blockLength, 13, tempDivResult)
                                blockLength -= tempDivResult

                                ReDim targetArray(blockLength - 1)

                                Dim APCfileInfo() As Byte
                                ' A recursive call searches the whole file again for the
                                ' APCpointer block. ByteTools.decodeByte reads its payload bytes 6
                                ' to 9 as the file offset where the returned data must start.
                                readDataBlock(DataArray, DataBlock.APCpointer, APCfileInfo, curPath)
                                Dim APCStartPosition As Integer = ByteTools.decodeByte(APCfileInfo, 6, 4, True)

                                ' The data is rotated: the bytes from the start position to the
                                ' block end come first, then the bytes from the block start up to
                                ' the start position. Example: payload at 1000, length 91, start
                                ' 1050. The 41 bytes at 1050 to 1090 go to 0 to 40, then the 50
                                ' bytes at 1000 to 1049 go to 41 to 90.
                                Dim lengthBeforeAPCstartPos As Integer = blockLength + curPosition - APCStartPosition
                                Array.Copy(DataArray, APCStartPosition, targetArray, 0, lengthBeforeAPCstartPos)
                                Array.Copy(DataArray, curPosition, targetArray, lengthBeforeAPCstartPos, APCStartPosition - curPosition)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_APC_POINTER  'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.APCpointer Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_THERAPYDATA  'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.TherapyData Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_THERAPYDATABACKUP  'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        If blockLength > 0 Then
                            If selectedBlock = DataBlock.TherapyDataBackup Then
                                ReDim targetArray(blockLength - 1)
                                Array.Copy(DataArray, curPosition, targetArray, 0, blockLength)
                                Exit Function
                            End If
                            curPosition = curPosition + blockLength
                        End If

                    Case CONST_PDBDATA 'blocks with dynamic length
                        blockLength = BitConverter.ToInt32(DataArray, curPosition)
                        curPosition = curPosition + 4
                        ' The PDB block holds sub-blocks, and readoutPDBDataBlocks extracts the
                        ' SpO2 or EZM ones. No length check precedes the hand-off, and the result
                        ' is True whenever a PDB block exists.
                        If selectedBlock = DataBlock.SpO2data Or selectedBlock = DataBlock.EZMdata Then
                            targetArray = readoutPDBDataBlocks(DataArray, blockLength, curPosition, selectedBlock, curPath)
                            Exit Function
                        End If
                        curPosition = curPosition + blockLength

                    ' After this tag comes a 4-byte sum and no length. check1Array covers every
                    ' byte up to the end of that sum, so verifyWithChecksum finds the tag six
                    ' bytes before its end.
                    Case CONST_CHECKFILE  'blocks with fixed length
                        curPosition = curPosition + 4
                        If selectedBlock = DataBlock.FileCheckSum Then
                            Dim check1Array() As Byte = New Byte(curPosition - 1) {} 'datablock + tag 
                            Array.Copy(DataArray, check1Array, curPosition)
                            If verifyWithChecksum(check1Array) Then
                                ' On success, targetArray gets the length of the verified prefix.
                                ' The walk continues, so with several check blocks the last one
                                ' that verifies wins. repairOrDeleteFiles uses this as the size to
                                ' keep.
                                targetArray = BitConverter.GetBytes(curPosition)
                            End If
                        End If

                End Select

            End While
            ' Reached only when the selected block was never found. Only FileCheckSum reports True
            ' here, and its value was already set inside the loop.
            readDataBlock = (selectedBlock = DataBlock.FileCheckSum)
        Catch ex As Exception
            log.ErrorFormat("error while parsing csw-Data from file: " + curPath + " catched in method readDataBlock  " + ex.ToString)
            RunningInstance.writeFrameTextContent("Error while parsing csw-Data from file: " + curPath + Environment.NewLine)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans PDBblockLength bytes from offset i. It skips 0xFF filler and reads sub-blocks tagged
    ''' CONST_SpO2DATA or CONST_EZMDATA, each with an Int32 length accepted only from 1 to 500.
    ''' Payloads of the selected kind are joined in stream order; with none, four zero bytes come
    ''' back. In BlockCheckSum mode it returns the position after the last accepted check block, as
    ''' four bytes. Exceptions give Nothing.
    ''' </summary>
    Private Shared Function readoutPDBDataBlocks(ByVal BlockData() As Byte, ByVal PDBblockLength As Long, ByVal i As Integer, ByVal selectedBlock As Integer, ByVal curPath As String) As Byte()
        Dim datapointer As Queue = New Queue
        Dim waste As Queue = New Queue
        Dim lastdatapoint As Byte
        Dim testHead As Int32
        Dim invblocks As Integer = 0
        Dim PDBhead As Boolean = False
        Dim PDBTAG As Int16
        Dim lastPDBblockposition() As Byte
        Try
            lastPDBblockposition = BitConverter.GetBytes(0)

            If PDBblockLength > 0 Then
                ' lastPosition is the offset of the block's last byte. The loop stops before
                ' reading a tag that starts there.
                Dim lastPosition As Object = i + PDBblockLength - 1

                While i < lastPosition
                    lastdatapoint = BlockData(i)
                    If lastdatapoint <> 255 Then

                        Dim tempBlockSuccessful As Boolean = False
                        PDBTAG = BitConverter.ToInt16(BlockData, i)

                        Select Case PDBTAG

                            Case CONST_SpO2DATA
                                testHead = BitConverter.ToInt32(BlockData, i + 2)
                                ' A length outside 1 to 500 is rejected. For example, a header
                                ' length of 600 is logged, and the scan moves on by one byte to
                                ' find the next valid tag.
                                If testHead > 0 And testHead < 501 Then
                                    tempBlockSuccessful = True
                                    waste.Clear()
                                    i = i + 6
                                    If selectedBlock = DataBlock.SpO2data Then
                                        While testHead > 0
                                            datapointer.Enqueue(BlockData(i))
                                            testHead = testHead - 1
                                            i = i + 1
                                        End While
                                    Else
                                        ' A valid sub-block of the kind not selected is skipped
                                        ' whole.
                                        i = i + testHead
                                    End If

                                Else
                                    log.Error(">> Error in PDB Datastream in Path: " + curPath + " The current blocklength is not guilty, at digit: " + i.ToString)
                                    waste.Enqueue(BlockData(i))
                                    i = i + 1
                                End If

                            Case CONST_EZMDATA 'Check if dataheld is >0 and < 500
                                testHead = BitConverter.ToInt32(BlockData, i + 2)
                                If testHead > 0 And testHead < 501 Then
                                    tempBlockSuccessful = True
                                    waste.Clear()
                                    i = i + 6
                                    If selectedBlock = DataBlock.EZMdata Then
                                        While testHead > 0
                                            datapointer.Enqueue(BlockData(i))
                                            testHead = testHead - 1
                                            i = i + 1
                                        End While
                                    Else
                                        i = i + testHead
                                    End If

                                Else
                                    log.Error(">> Error in PDB Datastream in Path: " + curPath + " The current blocklength is not guilty, at digit: " + i.ToString)
                                    waste.Enqueue(BlockData(i))
                                    i = i + 1

                                End If

                            Case CONST_CHECKBLOCK
                                If selectedBlock = DataBlock.BlockCheckSum Then
                                    ' PDBhead tells whether the previous step read a valid
                                    ' sub-block. Only then is this check block accepted and the
                                    ' position after it recorded. A check block that follows
                                    ' another check block or waste bytes ends the scan with the
                                    ' last recorded position.
                                    If PDBhead Then
                                        i = i + 6
                                        lastPDBblockposition = BitConverter.GetBytes(i)
                                    Else
                                        Return lastPDBblockposition

                                    End If
                                Else
                                    ' Outside BlockCheckSum mode, the check block, a tag plus four
                                    ' bytes, is simply skipped.
                                    i = i + 6
                                End If

                            ' Unknown data is passed over one byte at a time. invblocks counts the
                            ' steps since the last valid sub-block, and more than 512 stop the
                            ' scan while keeping what was collected.
                            Case Else
                                log.DebugFormat(">> Not guilty PDB-TAG found in PDB datastream in Path: " + curPath + " Just found data waste at digit: " + i.ToString)
                                i = i + 1
                                invblocks = invblocks + 1
                                waste.Enqueue(BlockData(i - 1))
                                If invblocks > 512 Then 'Abort
                                    log.Error(">> Error in PDB Datastream in Path: " + curPath + " Found more than 512Bytes in a row with invalid blocks . Stop reading the PDB datablock!")
                                    Exit While
                                End If
                        End Select

                        ' Updated after every step that is not filler, so a check block or a waste
                        ' byte clears it.
                        PDBhead = tempBlockSuccessful
                        If tempBlockSuccessful Then
                            invblocks = 0

                        End If
                    Else
                        i = i + 1
                    End If
                End While

                ' The collected payload replaces the four zero bytes. For example, EZM sub-blocks
                ' of 10 and 20 bytes give a 30-byte array in stream order.
                If datapointer.Count > 0 Then

                    ReDim lastPDBblockposition(datapointer.Count - 1)
                    For count = 0 To (datapointer.Count - 1)
                        lastPDBblockposition(count) = CType(datapointer.Dequeue, Byte)
                    Next
                End If
            End If
            Return lastPDBblockposition
        Catch ex As Exception
            log.ErrorFormat("Error while parsing PDB-Datablock in csw-Data from file: " + curPath + " catched in method readDataBlock  " + ex.ToString)

            RunningInstance.writeFrameTextContent("Error while parsing PDB-Datablock in csw-Data from file: " + curPath + Environment.NewLine)
        End Try

    End Function

    ''' <summary>
    ''' Reads a whole file into memory. A Nothing path gives Nothing. A read error is logged and
    ''' also gives Nothing, and a file longer than Integer.MaxValue makes CInt throw with the same
    ''' result.
    ''' </summary>
    Public Shared Function getDataFromFile(ByVal path As String) As Byte()
        Dim fs As IO.FileStream
        Try
            If path IsNot Nothing Then
                fs = IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.Read)
                Dim reader As IO.BinaryReader = New IO.BinaryReader(fs)

                Dim fileArray() As Byte = reader.ReadBytes(CInt(fs.Length))
                If Not fs Is Nothing Then fs.Close()

                Return fileArray
            Else
                Return Nothing
            End If
        Catch ex As Exception
            log.Error("error, while tried to read bytearray from File in Method: getDataFromFile" + ex.ToString)
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Finds the card with getSdPath, lists the csw files in its DEVDATA folder and keeps only DAT,
    ''' PAR and APC names. It checks them, repairing what it can, and turns every file that passes
    ''' into a patient entry, merging files of the same device. Returns False when no card, folder
    ''' or csw file exists, and True otherwise, even if every file was corrupt. Files that still
    ''' fail are listed in the info text.
    ''' </summary>
    Public Function readSdInformation() As Boolean
        'SDcard-Functions
        Dim FileList As ArrayList
        Dim corruptCSWactionList As Queue = New Queue
        Dim Fileliste As ArrayList = New ArrayList
        Try
            Dim Statustxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 70, "loading…")
            Me.writeFrameTextContent("Search SD Card..." + Environment.NewLine)
            Dim SDPath As String = Me.getSdPath()

            If SDPath Is Nothing Then
                Me.writeFrameTextContent("Couldn't found a correct SD-Card." + Environment.NewLine)
                Errormsg = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 77, "No SD-Card found")
                If Not myFrmSDreader Is Nothing Then
                    'SDCardUserinfo
                    myFrmSDreader.TextBoxInfo.Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 116, "No valid mass storage device (SD card) has been detected at your PC. Please insert SD card via card reader/SD slot at your computer. The SD card must not be at the device!")
                    myFrmSDreader.PnlInfo.Visible = True

                End If
                Return False
            End If

            Dim sdDir As IO.DirectoryInfo = New IO.DirectoryInfo(SDPath)
            Dim FileInfoList() As IO.FileInfo
            ' GetFiles without a search option reads only the top folder, so subfolders of DEVDATA
            ' are ignored.
            If sdDir.Exists Then
                Me.writeFrameTextContent("SD data found in " + SDPath + Environment.NewLine)
                'nur zugriff auf erstes Verzeichnis
                FileInfoList = sdDir.GetFiles("*.csw")
            Else
                Me.writeFrameTextContent("Error, couldn't find rootfolder on SD-card Path: " + SDPath + Environment.NewLine)
                log.ErrorFormat("error couldn't find rootfolder on SD-card, in Function ...()  sdPath: {0}", SDPath)
                Return False
            End If
            Dim countFiles As Integer = FileInfoList.GetLength(0)
            If countFiles = 0 Then
                Me.writeFrameTextContent("There is no *.csw File in the rootfolder on the SD-card. Path: " + SDPath + Environment.NewLine)
                log.InfoFormat("there is no .csw File in the rootfolder on the SD-card, in Function ...()  sdPath: {0}", SDPath)
                Return False
            End If
            For iloop = 0 To (countFiles - 1)

                Fileliste.Add(FileInfoList(iloop).FullName())

            Next

            'This is the main differentiation of PAR and CSW for offline viewing anf for getting list of PARs for upload 2012
            matchTemplateInFileNameList("(^DAT\d{5}.csw$)|(^DAT\d{5}.CSW$)|(^PAR\d{5}.csw$)|(^PAR\d{5}.CSW$)|(^APC\d{5}.csw$)|(^APC\d{5}.CSW$)", Fileliste)
            ' Full paths sort APC before DAT before PAR, and by number within each kind.
            ' getCheckedAndRepairedFiles then puts repaired files ahead of the intact ones.
            Fileliste.Sort()
            'Get the current Size of dataArray
            myFrmSDreader.InitAndShowToolstripProgressbar(Statustxt, Fileliste.Count * 2, 1)

            Me.writeFrameTextContent("looking for corrupt files..." + Environment.NewLine)
            ' getCheckedAndRepairedFiles edits Fileliste in place, removing the corrupt paths. The
            ' returned list holds the repaired paths followed by the intact ones.
            FileList = getCheckedAndRepairedFiles(Fileliste)
            countFiles = FileList.Count
            myFrmSDreader.changeToolstripprogeressMaxvalue(Fileliste.Count - countFiles)
            Me.writeFrameTextContent("reading all DATAbox information...")
            ' Saved so that each progress update below rewrites the info text as this prefix plus
            ' the current percentage, instead of appending a new line every time.
            Dim oldInfoBoxText As String = InfoBoxText
            For i = 0 To (FileList.Count - 1) '
                myFrmSDreader.raiseStatusProgessbar()
                Dim curDatFilepath As String = CType(FileList(i), String)

                Dim datafirstarray() As Byte = getDataFromFile(curDatFilepath)
                ' An APC file's checksum leaves out its ignore block, so the file is verified
                ' without that block, while the full array is still what gets parsed.
                If matchTemplateInFileName("(^APC\d{5}.csw$)|(^APC\d{5}.CSW$)", curDatFilepath) Then
                    Dim datafirstarrayWithoutAPCbackupBlock() As Byte = getFileDataWithoutAPCbackupBlock(datafirstarray, curDatFilepath)
                    ' Repaired files were given a new checksum and are checked again here. Files
                    ' that still fail are queued and listed after the loop.
                    If verifyWithChecksum(datafirstarrayWithoutAPCbackupBlock) Then
                        getContentAndFillPatientstruct(curDatFilepath, datafirstarray, i, SDPath)
                    Else
                        corruptCSWactionList.Enqueue(curDatFilepath)
                    End If
                Else
                    If verifyWithChecksum(datafirstarray) Then
                        getContentAndFillPatientstruct(curDatFilepath, datafirstarray, i, SDPath)
                    Else
                        corruptCSWactionList.Enqueue(curDatFilepath)
                    End If
                End If

                ' Percentage over the checked list. The third of eight files gives
                ' Math.Round(37.5) = 38, since Math.Round rounds halves to the even neighbour.
                Dim progess As Object = Math.Round((i + 1) / countFiles * 100)
                writeNewFrameTextContent(oldInfoBoxText + progess.ToString + "%" + Environment.NewLine)
                myFrmSDreader.Refresh()
                ' DoEvents keeps the modal dialog painting during the loop. It also lets queued UI
                ' events, such as a click on a button, run in the middle of the scan.
                Application.DoEvents()
            Next
            If Not corruptCSWactionList.Count = 0 Then
                writeFrameTextContent(Environment.NewLine + "The following files are corrupt or empty:" + Environment.NewLine)
                ' A For loop evaluates its upper bound once, so dequeuing inside it still writes
                ' every queued name.
                For i = 0 To corruptCSWactionList.Count - 1

                    writeFrameTextContent(CType(corruptCSWactionList.Dequeue(), String) + Environment.NewLine)

                Next
            End If
            Return True

        Catch ex As Exception

            log.ErrorFormat("error while getting csw-Data on SD-Card catched in method readSdInformation" + ex.ToString)

            Me.writeFrameTextContent(Environment.NewLine + "Error while getting csw-Data on SD-Card." + Environment.NewLine)
            Return False
        Finally
            ' The Finally also runs for the early returns above, so the progress bar is always
            ' closed.
            If myFrmSDreader.ToolStripProgressBar1.Visible = True Then
                myFrmSDreader.CloseToolstripProgressbar()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Parses one file into a new PatientDataSet and appends it unless its FileID marks it
    ''' usedByPDB or usedByDevice. checkParity then folds it into an earlier entry of the same
    ''' device. readDataBlock returns missing blocks as four zero bytes, so version, type and source
    ''' become 0. The names, ID and serial number become "", because the getters' length checks
    ''' reject four bytes.
    ''' </summary>
    Private Sub getContentAndFillPatientstruct(ByVal path As String, ByVal curFileArray() As Byte, ByVal number As Integer, ByVal SDFolderPath As String) 'get the important content in curPatientstruct and fill the complete curPatientstruct
        Try
            Dim m_FileInfo() As Byte
            Dim m_DeviceInfo() As Byte
            Dim m_PatientData() As Byte
            readDataBlock(curFileArray, DataBlock.FileID, m_FileInfo, path)
            readDataBlock(curFileArray, DataBlock.PatientData, m_PatientData, path)
            readDataBlock(curFileArray, DataBlock.DeviceID, m_DeviceInfo, path)

            'this current file will be compared with the others in the structlist, if it is a existing patient 
            'we have to add datapath to that file and raise the therapycounter
            'if not: create a new entry and add all the informations of this file 
            Dim newPatientDataSet As PatientDataSet = New PatientDataSet
            ' Nothing for an opened file or an archive. isSdPathAvailable and getNewPARPath depend
            ' on this path being set.
            newPatientDataSet.SD_RootFolderPath = SDFolderPath
            If m_FileInfo IsNot Nothing Then newPatientDataSet.FileVersion = getFileVersion(m_FileInfo)
            If m_FileInfo IsNot Nothing Then newPatientDataSet.TypeOfDevice = getTypeOfDevice(m_FileInfo)

            If m_FileInfo IsNot Nothing Then newPatientDataSet.Source = getFileSource(m_FileInfo)

            If m_FileInfo IsNot Nothing Then newPatientDataSet.RCIversion = getRCIversion(m_FileInfo)

            ' Only version 5 files whose source is not createdByPC pass their patient block
            ' through decrypt_encryptData before the names are read.
            If newPatientDataSet.FileVersion = 5 And newPatientDataSet.Source <> FileSource.createdByPC Then
                m_PatientData = decrypt_encryptData(m_PatientData, m_PatientDataKey)
            End If

            If m_PatientData IsNot Nothing Then newPatientDataSet.FirstName = getFirstName(m_PatientData)
            If m_PatientData IsNot Nothing Then newPatientDataSet.LastName = getLastName(m_PatientData)
            If m_PatientData IsNot Nothing Then newPatientDataSet.PatientID = getPatientID(m_PatientData)
            If m_DeviceInfo IsNot Nothing Then newPatientDataSet.DeviceName = getDevicename(m_DeviceInfo)
            If m_DeviceInfo IsNot Nothing Then newPatientDataSet.SwVersion = getSwVersion(m_DeviceInfo)
            If m_DeviceInfo IsNot Nothing Then newPatientDataSet.SerialNumber = getSerialNumber(m_DeviceInfo)

            ' The new entry starts with this single path. If the entry is a duplicate, checkParity
            ' reads this path back with getPathList(0).
            If path IsNot Nothing Then newPatientDataSet.addPathList(path)

            ' Every other source value is added, including 0 from a missing FileID.
            If newPatientDataSet.Source <> DeviceFileData.FileSource.usedByPDB And newPatientDataSet.Source <> DeviceFileData.FileSource.usedByDevice Then
                m_TemporaryPatientList.Add(newPatientDataSet)
                checkParity()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function decrypt_encryptSDData(ByVal curData() As Byte) As Byte()
        Try
            Return decrypt_encryptData(curData, m_PatientDataKey)
        Catch ex As Exception
            log.ErrorFormat("Error in method decrypt_encryptData " + ex.ToString, ex.StackTrace)
        End Try
    End Function

    Private Function decrypt_encryptData(ByVal Data() As Byte, ByVal aKey() As Byte) As Byte()
        Try
            Return Data
        Catch ex As Exception
            log.ErrorFormat("Error in method decrypt_encryptData " + ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' StartSelected handler. selectedDrive is an index into m_DriveList, which is valid because
    ''' GetDrives built the dialog's list in the same order. After the user confirms,
    ''' FormatLibrary.Format formats the drive and reports through three handlers, and completion
    ''' continues in setFoldersAfterFormatting. An exception shows a message and switches the
    ''' buttons for leaving.
    ''' </summary>
    Public Sub formatSelectedDrive(ByVal selectedDrive As Integer)
        Try
            Dim drive As IO.DriveInfo = CType(m_DriveList.Item(selectedDrive), IO.DriveInfo)

            'save user choice to cancel Format if necessary
            Dim QuestionTxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 93, "WARNING: Formatting will erase all data on this disk. To format the disk, click OK. To quit, click CANCEL.")
            Dim DialogueCaption As String = drive.VolumeLabel + " (" + drive.Name + ") " + ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 71, "formatting…")  'e.g. THERAPY-SD (creating... )
            If Not MessageBox.Show(QuestionTxt, DialogueCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                RaiseEvent SDformattingStarts()
                ' The bar has 20 steps. interpretFormatMsg adds one per formatter message, and
                ' setFoldersAfterFormatting adds up to three more.
                myFrmSDreader.InitAndShowToolstripProgressbar(ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 71, "formatting…"), 20, 1)
                Dim formater As FormatLibrary.Format = New FormatLibrary.Format
                AddHandler formater.MsgOutput, AddressOf Me.interpretFormatMsg
                AddHandler formater.MsgErrorOutput, AddressOf Me.showFormatErrors
                AddHandler formater.ProcessCompleted, AddressOf Me.setFoldersAfterFormatting

                ' DriveInfo.Name looks like "E:\", so Left(…, 2) gives "E:".
                Dim selectedDriveLetter As String = Left(drive.Name, 2)
                ' The options include /V:THERAPY-SD. setFoldersAfterFormatting checks for exactly
                ' that label, and getSdPath finds cards by it.
                formater.formatDrive(selectedDriveLetter, " /FS:FAT  /V:THERAPY-SD /Q /X", myFrmSDreader)
            End If
        Catch ex As Exception
            Dim errTxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 67, "Formatting Error ")
            log.ErrorFormat(errTxt + ex.ToString, ex.StackTrace)
            writeFrameTextContent(Environment.NewLine + errTxt + Environment.NewLine)
            MessageBox.Show(errTxt, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            myFrmSDreader.changeButton(False, False, False, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Appends each formatter message to the info text and advances the progress bar one step.
    ''' </summary>
    Private Sub interpretFormatMsg(ByVal message As String)
        Try
            writeFrameTextContent(Environment.NewLine + message)

            myFrmSDreader.raiseStatusProgessbar()
        Catch ex As Exception
            log.ErrorFormat("Error in interpretFormatMsg in DeviceData.vb" + ex.ToString)
        End Try
    End Sub

    Private Sub showFormatErrors(ByVal message As String)
        log.ErrorFormat("formating error: " & message)
        MessageBox.Show(message, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Completion handler. It finds the drive again by name ("E:" becomes "E:\"), checks that the
    ''' label is THERAPY-SD and the file system is FAT, and creates DEVDATA with LOGFILE.log. If the
    ''' drive is no longer listed, theDrive stays Nothing and the exception ends in the Catch with
    ''' the generic formatting error. The Finally always switches the buttons and closes the
    ''' progress bar.
    ''' </summary>
    Private Sub setFoldersAfterFormatting(ByVal DriveLetter As String)
        Try
            Dim theDrive As System.IO.DriveInfo
            Dim drivepath As String = DriveLetter & "\" 'Path i.e. "G:" of formatted Drive
            Dim drives() As System.IO.DriveInfo
            drives = System.IO.DriveInfo.GetDrives()
            For Each drive As System.IO.DriveInfo In drives
                If drive.Name = drivepath Then
                    theDrive = drive
                    Exit For
                End If
            Next
            If Not theDrive.VolumeLabel = "THERAPY-SD" Then
                Dim errTxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 69, "This SD-Card cannot be formatted.")
                errTxt += Environment.NewLine & ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 82, "Insufficient user rights?")
                MessageBox.Show(errTxt, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                log.InfoFormat(errTxt)
                writeFrameTextContent(Environment.NewLine + errTxt)
                Return
            End If

            myFrmSDreader.raiseStatusProgessbar()

            ' DriveFormat must be exactly "FAT"; any other file system name stops here with the
            ' buttons set for a new start.
            If Not theDrive.DriveFormat = "FAT" Then
                Dim errTxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 67, "Formatting Error ")
                MsgBox(errTxt)
                log.InfoFormat("The filesystem is wrong. ")
                writeFrameTextContent(Environment.NewLine + "The filesystem is wrong. ")
                myFrmSDreader.changeButton(False, False, True, False, True)
                Return
            End If

            myFrmSDreader.raiseStatusProgessbar()

            If theDrive.IsReady Then
                Dim theFolder As DirectoryInfo = theDrive.RootDirectory
                ' CreateSubdirectory does not fail if DEVDATA already exists.
                Dim newFolderA As DirectoryInfo = theFolder.CreateSubdirectory("DEVDATA")

                'Create Logfile
                Dim LogFilename As String = newFolderA.FullName + "\LOGFILE.log"
                ' The log file holds only the two characters written here. The attributes set
                ' afterwards make it read-only, hidden and archive.
                Dim sw As StreamWriter = New StreamWriter(LogFilename)
                sw.WriteLine(Chr(3) + Chr(26))
                sw.Close()
                File.SetAttributes(LogFilename, FileAttributes.ReadOnly Or FileAttributes.Hidden Or FileAttributes.Archive)
            End If

            myFrmSDreader.raiseStatusProgessbar()
            writeFrameTextContent(Environment.NewLine & Environment.NewLine & "Die Formatierung des Wechseldatenträgers war erfolgreich.")
            writeFrameTextContent(Environment.NewLine & "Bitte drücken Sie auf Beenden.")
            writeFrameTextContent(Environment.NewLine & Environment.NewLine & "Changeable drive formatting was successful.")
            writeFrameTextContent(Environment.NewLine & "Please press the exit button.")
            ' During RunSDInitializingProzess, SDProzessDone drives the next step; plain
            ' formatting shows a message instead.
            If m_isInitFormatting = False Then
                Dim finishMsg As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 85, "Formatting finished.")
                MsgBox(finishMsg)
            Else
                RaiseEvent SDProzessDone()
            End If
        Catch ex As Exception
            Dim errTxt As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 67, "Formatting Error ")
            writeFrameTextContent(Environment.NewLine + errTxt + Environment.NewLine)
            MsgBox(errTxt)
            log.ErrorFormat("Error in setFoldersAfterFormatting in DeviceData.vb" + ex.ToString)
        Finally
            If Not myFrmSDreader Is Nothing Then

                myFrmSDreader.changeButton(False, True, False, False, False)
                myFrmSDreader.CloseToolstripProgressbar()

            End If
        End Try
    End Sub

    Private Function UserHasPermissionToFormat() As Boolean
        Try
            UserHasPermissionToFormat = False
            If My.User.IsInRole(Microsoft.VisualBasic.ApplicationServices.BuiltInRole.Administrator) Then
                UserHasPermissionToFormat = True
            Else
                UserHasPermissionToFormat = False
            End If
        Catch ex As Exception
            log.Error("Error in Method UserHasPermissionToFormat", ex)
        End Try
    End Function

    'Destination an Archive information to a path
    Public Function SaveSDArchiveInformation(ByVal path As String) As Boolean
        ' The archive holds one record per path of the current patient: an Int32 name length, the
        ' name as Encoding.Default bytes, the Int64 file length, then the file bytes.
        ' OpenSDArchiveInformation reads the same sequence. Only file names are stored, not
        ' folders.
        Dim fs As IO.FileStream

        Dim SDfilePaths As ArrayList = New ArrayList()
        'Data en-/deconding variables
        Dim encoding As Text.Encoding = Text.Encoding.Default '.Unicode
        Try

            ' A missing current patient throws here; the error is logged and the method returns
            ' False.
            SDfilePaths = CurrentPatient.getPathList()
            Dim FileCaption As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 13, "File")
            Dim SavingCaption As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 63, "Saving data file")
            Dim ButtonCaption As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.BtnLng, 3, "Cancel")
            Dim maxProgressValue As Integer = (SDfilePaths.Count - 1) * 4
            Dim ShowCancelButton As Boolean = False
            RaiseEvent InitProgressView(FileCaption, SavingCaption, maxProgressValue, ButtonCaption, ShowCancelButton)
            RaiseEvent ShowProgressView()
            RaiseEvent RaiseProgressView()
            ' FileMode.Create overwrites an existing archive. FileShare.Read lets other readers
            ' open it while it is being written.
            fs = IO.File.Open(path, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.Read)
            Dim writer As IO.BinaryWriter = New IO.BinaryWriter(fs)
            For i As Integer = 0 To SDfilePaths.Count - 1
                Dim SDfilePath As FileInfo = New FileInfo(CStr(SDfilePaths(i)))
                Dim fileName As String = SDfilePath.Name ' i.e. DAT01869.csw
                Dim ByteFileName() As Byte = encoding.GetBytes(fileName) 'convert string to bytearray
                writer.Write(ByteFileName.Length)
                RaiseEvent RaiseProgressView()
                writer.Write(ByteFileName)
                RaiseEvent RaiseProgressView()
                ' FileInfo.Length is a Long, so BinaryWriter writes 8 bytes here, which matches
                ' ReadInt64 when the archive is opened. If getDataFromFile fails below, writing a
                ' Nothing array throws and the save returns False.
                writer.Write(SDfilePath.Length)
                RaiseEvent RaiseProgressView()
                writer.Write(getDataFromFile(CStr(SDfilePaths(i))))
                RaiseEvent RaiseProgressView()
            Next
        Catch ex As Exception
            log.Error("error, while tried to save SD-Archive Information", ex)
            Return False
        Finally
            ' The Finally runs before either Return, so the file and the progress view are always
            ' closed.
            If fs IsNot Nothing Then fs.Close()
            RaiseEvent CloseProgressView()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Unpacks an archive written by SaveSDArchiveInformation into TEMPpath, then treats every csw
    ''' file there like readSdInformation does, but without repair. Files that fail the checksum are
    ''' skipped, the rest become patient entries, and entry 0 is loaded in SD mode. Neither TEMPpath
    ''' nor m_TemporaryPatientList is cleared first, so earlier files and entries take part too.
    ''' </summary>
    Public Function OpenSDArchiveInformation(ByVal path As String, ByVal TEMPpath As String) As Boolean
        Dim FileList As ArrayList = New ArrayList()
        Dim fs As IO.FileStream
        Dim DataArray() As IO.FileInfo
        Dim fileName As String
        Dim DirInfo As IO.DirectoryInfo
        Dim encoding As Text.Encoding = Text.Encoding.Default
        Dim fileNameArray() As Byte
        Dim fileSize As Int64
        Dim fileArray() As Byte
        Dim CswAmount As Integer
        Dim corruptList As Boolean = False

        Try
            'Read from File and save to temppath folder
            fs = IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.Read)
            Dim reader As IO.BinaryReader = New IO.BinaryReader(fs)
            ' PeekChar returns -1 at the end of the stream. A record cut short makes ReadInt32 or
            ' ReadInt64 throw, which ends in the Catch.
            While Not reader.PeekChar() = -1
                Dim fileNameLength As Integer = reader.ReadInt32()
                fileNameArray = reader.ReadBytes(fileNameLength)
                fileName = encoding.GetString(fileNameArray)
                fileSize = reader.ReadInt64()
                fileArray = reader.ReadBytes(CInt(fileSize))
                ' Names that are empty, "." or "..", or that contain a character from
                ' GetInvalidFileNameChars, are skipped. Every file written therefore lands
                ' directly in TEMPpath.
                If isPlainFileName(fileName) Then
                    IO.File.WriteAllBytes(TEMPpath + "\" + fileName, fileArray) 'This Method open and save in only one line!
                Else
                    log.ErrorFormat("invalid file name in archive, in Function OpenSDArchiveInformation()  FileName: {0}", fileName)
                End If
                Application.DoEvents()
            End While

            ' The reader is closed only on the normal path; the Catch closes fs instead.
            reader.Close()


            DirInfo = New IO.DirectoryInfo(TEMPpath)
            If DirInfo.Exists Then
                'nur zugriff auf erstes Verzeichnis
                DataArray = DirInfo.GetFiles("*.csw")
            Else
                log.ErrorFormat("error couldn't find Tempfolder, in Function OpenSDArchiveInformation()  TempPath: {0}", TEMPpath)
                Return False
            End If

            CswAmount = DataArray.GetLength(0)
            If CswAmount = 0 Then
                log.ErrorFormat("there is no .csw File in the Tempfolder, in Function OpenSDArchiveInformation()  TempPath: {0}", TEMPpath)
                Return False
            End If

            For iloop = 0 To (CswAmount - 1)
                FileList.Add(DataArray(iloop).FullName())
            Next
            FileList.Sort()
            For i = 0 To (FileList.Count - 1)
                Dim curFilePath As String = CStr(FileList(i))

                Dim CurFileArray() As Byte = getDataFromFile(curFilePath)
                If matchTemplateInFileName("(^APC\d{5}.csw$)|(^APC\d{5}.CSW$)", curFilePath) Then '
                    ' Unlike readSdInformation, the trimmed array is both verified and parsed
                    ' here.
                    CurFileArray = getFileDataWithoutAPCbackupBlock(CurFileArray, curFilePath)
                End If
                If verifyWithChecksum(CurFileArray) Then
                    getContentAndFillPatientstruct(curFilePath, CurFileArray, i, Nothing)
                Else
                    corruptList = True
                End If
                Application.DoEvents()
            Next

            ' Loads entry 0 in SD mode, which filters its path list by DAT, PAR and APC names.
            loadDatablocksInCurPatientstruct(0, True)
            Return True
        Catch ex As Exception
            log.Error("error while opening SD-Archive Information in Method: OpenSDArchiveInformation", ex)
            If fs IsNot Nothing Then fs.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' "DAT00001.csw" passes. "sub/x.csw" fails because the directory separator is among the
    ''' invalid file name characters.
    ''' </summary>
    Private Shared Function isPlainFileName(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) OrElse fileName = "." OrElse fileName = ".." Then
            Return False
        End If
        Return fileName.IndexOfAny(IO.Path.GetInvalidFileNameChars()) < 0
    End Function

    ''' <summary>
    ''' Verifies every file, checking APC files without their ignore block. Failing paths are
    ''' removed from curFilepaths, the caller's own list, and passed to repairOrDeleteFiles. Returns
    ''' the repaired paths followed by the intact ones, or curFilepaths itself when nothing failed,
    ''' and Nothing after an exception.
    ''' </summary>
    Private Function getCheckedAndRepairedFiles(ByVal curFilepaths As ArrayList) As ArrayList
        Dim corruptFiles As ArrayList = New ArrayList
        Try

            For i = 0 To (curFilepaths.Count - 1)
                myFrmSDreader.raiseStatusProgessbar()
                myFrmSDreader.Refresh()
                Application.DoEvents()
                Dim curFilePath As String = CStr(curFilepaths(i))
                Dim dataArray() As Byte = getDataFromFile(curFilePath)

                If matchTemplateInFileName("(^APC\d{5}.csw$)|(^APC\d{5}.CSW$)", curFilePath) Then '
                    dataArray = getFileDataWithoutAPCbackupBlock(dataArray, curFilePath)
                End If

                If Not verifyWithChecksum(dataArray) Then
                    corruptFiles.Add(curFilePath) '
                End If

            Next

            ' Removing only after the loop keeps the indexes stable while it runs.
            For Each item As String In corruptFiles
                curFilepaths.Remove(item)
            Next

            If corruptFiles.Count > 0 Then
                log.Info("function getCheckedAndRepairedFiles : some files are corrupt, try to repair... ")
                Me.writeFrameTextContent("some files are corrupt, try to repair..." + Environment.NewLine)
                Dim repairedFiles As ArrayList = repairOrDeleteFiles(corruptFiles)
                repairedFiles.AddRange(curFilepaths)
                Return repairedFiles
            Else
                log.Info("all files are consistent (ok)")
                Me.writeFrameTextContent("all files are consistent (ok)" + Environment.NewLine)
                Return curFilepaths
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in getCheckedAndRepairedFiles in DeviceData.vb" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' For each corrupt file, the verified prefix length comes from the last FileCheckSum that
    ''' still verifies. With such a prefix, the file is cut to it, or repairPDBdatablock extends it
    ''' when a PDB block follows. The original is renamed to .cs~ and made read-only, and the
    ''' repaired bytes are written under the original name. Without a prefix the file is only
    ''' renamed and is missing from the returned list.
    ''' </summary>
    Private Function repairOrDeleteFiles(ByVal corruptFiles As ArrayList) As ArrayList
        Dim checkedFilesPath As ArrayList = New ArrayList
        Dim nextTag As Single = 0
        Dim maxFilesize As Int32
        Dim curArray() As Byte
        Dim tempArray() As Byte
        Dim loadBarText As String
        Dim cs_Path As String
        Try
            loadBarText = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 70, "loading…")


            myFrmSDreader.InitAndShowToolstripProgressbar(loadBarText, corruptFiles.Count, 1)
            Dim zeroByteArray() As Byte = BitConverter.GetBytes(0)

            For Each curFilePath As String In corruptFiles
                myFrmSDreader.raiseStatusProgessbar()
                curArray = getDataFromFile(curFilePath)
                If curArray Is Nothing Then
                    Me.writeFrameTextContent("The following file: " + curFilePath + " is not readable. No file changing will be done." + Environment.NewLine)
                    log.Info("File Reading Error: The following file: " + curFilePath + " is not readable. No file changing will be done.")
                Else

                    ' zeroByteArray is passed ByRef. readDataBlock replaces it with four zero
                    ' bytes, then with the prefix length, so a valid check ending at byte 4096
                    ' gives maxFilesize 4096.
                    readDataBlock(curArray, DataBlock.FileCheckSum, zeroByteArray, curFilePath)
                    maxFilesize = BitConverter.ToInt32(zeroByteArray, 0)

                    If maxFilesize > 0 Then
                        ' Reads the tag that follows the verified prefix when at least two bytes
                        ' are left.
                        If (curArray.Length - maxFilesize) >= 2 Then
                            nextTag = BitConverter.ToInt16(curArray, maxFilesize)
                        End If

                        If nextTag = CONST_PDBDATA Then

                            ' The PDB case extends the kept part up to the last intact PDB
                            ' sub-block and rewrites the PDB length field.
                            tempArray = repairPDBdatablock(curArray, maxFilesize, curFilePath)
                        Else
                            ReDim tempArray(maxFilesize - 1)
                            Array.Copy(curArray, tempArray, maxFilesize)
                        End If


                        If Not tempArray Is Nothing Then
                            ' The original moves to the .cs~ name first, so saveFileArray below
                            ' creates a new file under the original name.
                            cs_Path = changeFileExtension(curFilePath, "cs~")
                            setFileAttributesToHidden(cs_Path)
                            Me.writeFrameTextContent("a copy of the corrupt file: " + curFilePath + " was made and the extension was changed to cs~  for debugging" + Environment.NewLine)

                            saveFileArray(tempArray, curFilePath)
                            checkedFilesPath.Add(curFilePath)
                            ' When the length equals the prefix, the data ends on its own verified
                            ' check sum. A longer PDB repair needs a new sum appended.
                            If tempArray.Length <> maxFilesize Then
                                Dim list As ArrayList = New ArrayList
                                list.Add(tempArray)

                                getAndWriteChecksum(curFilePath, list)
                            End If
                            setFileAttributesToHidden(curFilePath)
                            Me.writeFrameTextContent("following corrupt file repaired: " + curFilePath + Environment.NewLine)
                            log.Info("following corrupt file repaired: " + curFilePath)
                        End If
                    Else
                        Dim cs_Path1 As String = changeFileExtension(curFilePath, "cs~")

                        'Setfileattributes hidden
                        setFileAttributesToHidden(cs_Path1)
                        Me.writeFrameTextContent("following corrupt file extension changed to cs~: " + curFilePath + Environment.NewLine)
                        log.Info("the first FileChecksum is already corrupt in File: " + curFilePath)
                        log.Info("following corrupt file name changed to cs~: " + curFilePath)
                    End If
                End If

            Next

        Catch ex As Exception
            log.ErrorFormat("Error in repairOrDeleteFiles in DeviceData.vb" + ex.ToString)
        End Try
        Return checkedFilesPath
    End Function

    ''' <summary>
    ''' PDBstartByteNumber is the offset of the PDB tag. Scans the PDB payload in BlockCheckSum
    ''' mode, writes the new payload length into the PDB header and cuts the file there. With no
    ''' accepted check block, the PDB block is dropped and the file ends before the tag. Example:
    ''' tag at 2000, payload from 2006, last good check ending at 2600. The length 594 goes into
    ''' bytes 2002 to 2005, and 2600 bytes are kept.
    ''' </summary>
    Private Function repairPDBdatablock(ByVal corruptFileData() As Byte, ByVal PDBstartByteNumber As Integer, ByVal curFilePath As String) As Byte()
        Try
            Dim PDBstartPosition As Integer = PDBstartByteNumber + 6
            ' The scan length covers everything from the payload start to the end of the file.
            Dim recMaxdataSize As Int32 = corruptFileData.Length - PDBstartPosition
            Dim RawDeviceMemoryblock() As Byte
            RawDeviceMemoryblock = readoutPDBDataBlocks(corruptFileData, recMaxdataSize, PDBstartPosition, DataBlock.BlockCheckSum, curFilePath)

            'Read out the DataLaenge of the new without waste (the PDBfilesize on Device)
            Dim maxFilesize As Integer = BitConverter.ToInt32(RawDeviceMemoryblock, 0)
            ' readoutPDBDataBlocks returns Nothing on error. ToInt32 then throws, and this method
            ' returns Nothing.
            If maxFilesize <> 0 Then
                'newFilesize
                Dim newDataSize As Integer = maxFilesize - PDBstartPosition 'minus PDBtag
                Dim newDataSizeArray() As Byte = BitConverter.GetBytes(newDataSize)
                'include newFileSize
                Array.ConstrainedCopy(newDataSizeArray, 0, corruptFileData, PDBstartByteNumber + 2, 4)
            Else 'PDBtag + PDBDatalength nicht vorhanden
                maxFilesize = PDBstartByteNumber
            End If

            Dim newArray(maxFilesize - 1) As Byte
            Array.Copy(corruptFileData, newArray, maxFilesize)
            Return newArray
        Catch ex As Exception
            log.ErrorFormat("Error in repairPDBdatablock in DeviceData.vb" + ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' SDProzessDone handlers run synchronously while the current patient is still set; only
    ''' afterwards is it dropped and the list emptied.
    ''' </summary>
    Public Sub CloseAll()
        RaiseEvent SDProzessDone()
        If Not CurrentPatient Is Nothing Then
            m_CurrentPatient = Nothing
        End If
        If Not m_TemporaryPatientList Is Nothing Then
            m_TemporaryPatientList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Handler for DeviceModel's OnLogsComplianceTherapyInterpreted. It counts callbacks, and when
    ''' the count reaches the current patient's number of DAT files it calls
    ''' OnAllLogsComplianceTherapyInterpretationDone and restarts at 0. With three DAT files, the
    ''' third callback triggers it. Callbacks that arrive while no patient is current are not
    ''' counted.
    ''' </summary>
    Private Sub OnLogsCOSTHSInterpreted()
        If CurrentPatient Is Nothing Then
            Return
        End If

        m_CounterTherapysInterpreted = m_CounterTherapysInterpreted + 1
        Dim counts As ArrayList = CurrentPatient.getDATfileList()
        If counts Is Nothing Then
            Return
        End If
        If m_CounterTherapysInterpreted >= counts.Count Then
            DeviceModel.getInstance().OnAllLogsComplianceTherapyInterpretationDone()
            m_CounterTherapysInterpreted = 0
        End If

    End Sub


    ''' <summary>
    ''' True for a file version above 2. A missing or short FileID reads as version 0.
    ''' </summary>
    Public Function IsNewFileVersion(ByVal path As String) As Boolean
        Dim FileArray() As Byte = getDataFromFile(path)
        Dim FileInfo() As Byte
        readDataBlock(FileArray, DataBlock.FileID, FileInfo, path)
        Dim currentFileVersion As Integer = getFileVersion(FileInfo)

        If currentFileVersion > 2 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' True only for files whose FileID source is createdByPC, createdByPDB or createdByDevice. A
    ''' missing FileID reads as createdByPC and so passes.
    ''' </summary>
    Public Function IsFileSourceGuilty(ByVal path As String) As Boolean
        Dim FileArray() As Byte = getDataFromFile(path)
        Dim FileInfo() As Byte
        readDataBlock(FileArray, DataBlock.FileID, FileInfo, path)
        Dim curFileSource As Integer = getFileSource(FileInfo)

        Select Case curFileSource
            Case FileSource.createdByPC, FileSource.createdByPDB, FileSource.createdByDevice
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Checks the whole file; unlike the scan, it does not cut out an APC ignore block first.
    ''' </summary>
    Public Function IsFileChecksumCorrect(ByVal path As String) As Boolean
        If Not path Is Nothing Then
            Dim FileArray() As Byte = getDataFromFile(path)
            If verifyWithChecksum(FileArray) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies into the DAT parameters, in place, every parameter from the device definitions whose
    ''' PAR value is set. Returns one flag per DAT byte marking the copied bytes. Unset means 255
    ''' for a byte, 65535 for a little-endian UInt16, Int32.MaxValue for an Int32, and only 0xFF or
    ''' blanks for a string. Example: a UInt16 at index 4 with PAR bytes 0x34, 0x12 gives 4660, so
    ''' DAT bytes 4 and 5 are replaced. Exceptions give Nothing.
    ''' </summary>
    Public Function mergeDevicePara(ByRef DatFilePara() As Byte, ByVal PARFilePara() As Byte) As Boolean()
        Dim isPARFileparaNewer() As Boolean
        Try
            ReDim isPARFileparaNewer(DatFilePara.Length - 1)

            For i As Integer = 0 To DatFilePara.Length - 1
                isPARFileparaNewer(i) = False
            Next

            For Each param As devicedef.RCIParameterDefinition In devicedef.DeviceParameters.Parameters
                ' Only the start index is checked against the DAT length. Parameters starting at
                ' or beyond the end of the DAT array are skipped.
                If param.DataIndex < isPARFileparaNewer.Length Then
                    If param.Type.Equals(GetType(System.Byte)) Then
                        If Not PARFilePara(param.DataIndex) = 255 Then
                            DatFilePara(param.DataIndex) = PARFilePara(param.DataIndex)
                            isPARFileparaNewer(param.DataIndex) = True
                        End If
                    ElseIf param.Type.Equals(GetType(System.UInt16)) Then
                        Dim paraValue As Object = PARFilePara(param.DataIndex) + (PARFilePara(param.DataIndex + 1) * 256)
                        If Not paraValue = 65535 Then
                            For i As Integer = 0 To param.Length - 1
                                DatFilePara(param.DataIndex + i) = PARFilePara(param.DataIndex + i)
                                isPARFileparaNewer(param.DataIndex + i) = True
                            Next
                        End If
                    ElseIf param.Type.Equals(GetType(System.Int32)) Then
                        Dim paraValue As Object = PARFilePara(param.DataIndex) + (PARFilePara(param.DataIndex + 1) * 256) + (PARFilePara(param.DataIndex + 2) * 256 ^ 2) + (PARFilePara(param.DataIndex + 3) * 256 ^ 3)
                        If Not paraValue = Int32.MaxValue Then
                            For i As Integer = 0 To param.Length - 1
                                DatFilePara(param.DataIndex + i) = PARFilePara(param.DataIndex + i)
                                isPARFileparaNewer(param.DataIndex + i) = True
                            Next
                        End If
                    ElseIf param.Type.Equals(GetType(System.String)) Then
                        Dim curASCII As Char
                        Dim paraValue As String
                        For i As Integer = 0 To param.Length - 1
                            ' 0xFF bytes count as spaces, so a field holding only 0xFF or blanks
                            ' trims to "" and is left alone.
                            If PARFilePara(param.DataIndex + i) = 255 Then
                                curASCII = " "c
                            Else
                                curASCII = Chr(PARFilePara(param.DataIndex + i))
                            End If
                            paraValue = paraValue & curASCII
                        Next
                        paraValue = paraValue.Trim()
                        If Not paraValue = String.Empty Then
                            For i As Integer = 0 To param.Length - 1
                                DatFilePara(param.DataIndex + i) = PARFilePara(param.DataIndex + i)
                                isPARFileparaNewer(param.DataIndex + i) = True
                            Next
                            paraValue = paraValue.Remove(0, paraValue.Length)
                        End If
                    End If
                End If
            Next

            Return isPARFileparaNewer
        Catch ex As Exception
            log.ErrorFormat("Error while merging PAR-FileData with DatFileData." + ex.ToString)
            Me.writeFrameTextContent(Environment.NewLine + "Error while merging PAR-FileData with DatFileData." + Environment.NewLine)
        End Try

    End Function
    ''' <summary>
    ''' writeNewFrameTextContent replaces the info text, and writeFrameTextContent below appends to
    ''' it. Both raise InfoTextUpdated.
    ''' </summary>
    Private Sub writeNewFrameTextContent(ByVal text As String)
        Try
            m_InfoBoxText = text
            RaiseEvent InfoTextUpdated()
        Catch ex As Exception
            log.ErrorFormat("Error in method writeNewFrameTextContent" + ex.ToString, ex.StackTrace)
        End Try
    End Sub
    Private Sub writeFrameTextContent(ByVal text As String)
        Try
            m_InfoBoxText = m_InfoBoxText + text
            RaiseEvent InfoTextUpdated()
        Catch ex As Exception
            log.ErrorFormat("Error in method writeFrameTextContent" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The last six bytes must be a CONST_CHECKFILE or CONST_CHECKBLOCK tag plus a 4-byte sum.
    ''' Every byte before the sum, the tag included, is added up as an Integer and compared with it.
    ''' For a 10-byte array, bytes 0 to 5 are summed and compared with the Int32 in bytes 6 to 9.
    ''' Nothing, or an array shorter than six bytes, gives False.
    ''' </summary>
    Private Shared Function verifyWithChecksum(ByVal DataArray() As Byte) As Boolean
        If DataArray Is Nothing Then
            Return False
        End If

        Try
            Dim checkedSum As Integer = 0
            Dim checkSum As Int32
            Dim curPosition As Integer
            Dim tag As Int16

            tag = BitConverter.ToInt16(DataArray, DataArray.Length - 6)

            If Not (tag = CONST_CHECKFILE) And Not (tag = CONST_CHECKBLOCK) Then
                Return False
            End If

            ' curPosition starts at the Integer default of 0 and stops at Length - 4, where the
            ' sum is read.
            While curPosition < DataArray.Length - 4
                checkedSum = checkedSum + CInt(DataArray(curPosition))
                curPosition = curPosition + 1
            End While

            checkSum = BitConverter.ToInt32(DataArray, curPosition)

            If checkedSum = checkSum Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method verifyWithChecksum" + ex.ToString, ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Called after each append. It compares the newest entry with every earlier one. On the first
    ''' match by device name and serial number, it adds the newest entry's only path to the match,
    ''' copies over version, device type, source, names, patient ID and software version, and
    ''' removes the newest entry. The match's blocks, RCI version and root folder stay unchanged.
    ''' </summary>
    Private Sub checkParity()

        Try
            Dim numberelement As Integer = 0
            ' The entry to check is always the last one, since the caller has just appended it.
            Dim curCheckElement As PatientDataSet = CType(Me.m_TemporaryPatientList((m_TemporaryPatientList.Count - 1)), PatientDataSet)
            While numberelement < (m_TemporaryPatientList.Count - 1)
                Dim curElement As PatientDataSet = CType(m_TemporaryPatientList(numberelement), PatientDataSet)
                If curCheckElement.Equals(curElement) Then
                    'somehow make change on struct data
                    curElement.addPathList(CStr(curCheckElement.getPathList(0)))
                    curElement.FileVersion = curCheckElement.FileVersion
                    curElement.TypeOfDevice = curCheckElement.TypeOfDevice
                    curElement.Source = curCheckElement.Source
                    curElement.FirstName = curCheckElement.FirstName
                    curElement.LastName = curCheckElement.LastName
                    curElement.PatientID = curCheckElement.PatientID
                    curElement.SwVersion = curCheckElement.SwVersion
                    ' Writes the same reference back; curElement was already changed in place.
                    m_TemporaryPatientList(numberelement) = curElement 'write back change
                    'delete last element
                    m_TemporaryPatientList.RemoveAt(m_TemporaryPatientList.Count - 1)
                    Exit While

                End If
                numberelement += 1
            End While
        Catch ex As Exception
            log.ErrorFormat("error while comparing objects in structlist catched in method checkParity  " + ex.ToString)
            writeFrameTextContent("Error while comparing objects in structlist.")

            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("error while comparing objects in structlist catched in method checkParity, " + ex.ToString, "DeviceDataClass.vb")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Needs at least 1024 bytes. Reads two-byte little-endian characters from offset 128 while
    ''' below 192, so at most 32 characters, and stops at a character whose low byte is 0 or 0xFF.
    ''' Trailing spaces are trimmed. The bytes 0x41, 0x00, 0x42, 0x00, 0x00 give "AB". An exception
    ''' gives Nothing.
    ''' </summary>
    Private Function getFirstName(ByVal PatientInfo() As Byte) As String
        Try
            If Not PatientInfo Is Nothing Then
                If UBound(PatientInfo) >= 1023 Then
                    Dim FirstName As String
                    Dim curSign As Long
                    Dim curPosition As Integer = 128
                    While curPosition < 192 And Not PatientInfo(curPosition) = 0 And Not PatientInfo(curPosition) = 255
                        curSign = CLng(PatientInfo(curPosition)) + (CLng(PatientInfo(curPosition + 1)) * 256)
                        If curSign <> 0 Then
                            FirstName = FirstName + ChrW(curSign)
                        End If
                        curPosition = curPosition + 2
                    End While

                    FirstName = RTrim(FirstName)

                    Return FirstName
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array FileInfo in function getFirstName" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Same layout as getFirstName, but read from offset 64 up to 128.
    ''' </summary>
    Private Function getLastName(ByVal PatientInfo() As Byte) As String
        Try
            If Not PatientInfo Is Nothing Then
                If UBound(PatientInfo) >= 1023 Then
                    Dim sLastName As String
                    Dim curSign As Long
                    Dim curPosition As Integer = 64
                    While curPosition < 128 And Not PatientInfo(curPosition) = 0 And Not PatientInfo(curPosition) = 255
                        curSign = CLng(PatientInfo(curPosition)) + (CLng(PatientInfo(curPosition + 1)) * 256)
                        If curSign <> 0 Then
                            sLastName = sLastName + ChrW(curSign)
                        End If
                        curPosition = curPosition + 2
                    End While

                    sLastName = RTrim(sLastName)

                    Return sLastName
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array FileInfo in function getLastName" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Little-endian 24-bit value from bytes 0 to 2, so {5, 0, 0, …} gives 5 and {0, 1, 0} gives
    ''' 256. Arrays shorter than three bytes give 0.
    ''' </summary>
    Private Function getFileVersion(ByVal FileInfo() As Byte) As Integer
        Try
            If Not FileInfo Is Nothing Then
                If Not FileInfo.Length - 1 < 2 Then
                    Return CInt(FileInfo(0) + (FileInfo(1) * 256) + (FileInfo(2) * 256 ^ 2))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array FileInfo in function getFileVersion" + ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Byte 3 of the FileID block; arrays shorter than four bytes give 0.
    ''' </summary>
    Private Function getTypeOfDevice(ByVal FileInfo() As Byte) As Integer 'Device
        Try
            If Not FileInfo Is Nothing Then
                If Not FileInfo.Length - 1 < 3 Then
                    Return FileInfo(3)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array FileInfo in function getTypeOfDevice" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Byte 4 of the FileID block; arrays shorter than five bytes give 0. That equals
    ''' FileSource.createdByPC, so readDataBlock's four-byte placeholder reads as created by the PC.
    ''' </summary>
    Private Function getFileSource(ByVal FileInfo() As Byte) As Integer
        Try
            If Not FileInfo Is Nothing Then
                If Not FileInfo.Length - 1 < 4 Then
                    Return FileInfo(4)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array FileInfo in function getFileSource" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Int16 from bytes 9 and 10 in the machine byte order BitConverter uses. At least 11 bytes are
    ''' needed.
    ''' </summary>
    Private Function getRCIversion(ByVal FileInfo() As Byte) As Integer
        Try
            If Not FileInfo Is Nothing Then
                If Not FileInfo.Length < 11 Then
                    Return BitConverter.ToInt16(FileInfo, 9)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array FileInfo in function getRCIversion" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Hands the first 64 bytes to ByteTools.getString. Arrays shorter than 1023 bytes give "".
    ''' </summary>
    Private Function getPatientID(ByVal PatientInfo() As Byte) As String
        Try
            If Not PatientInfo Is Nothing Then
                If Not PatientInfo.Length < 1023 Then
                    Return ByteTools.getString(PatientInfo, 0, 64, True)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array PatientInfo in function getPatientID" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Hands 16 bytes from offset 32 to ByteTools.getString. At least 49 bytes are needed.
    ''' </summary>
    Private Function getSerialNumber(ByVal DeviceInfo() As Byte) As String
        Try
            If Not DeviceInfo Is Nothing Then
                If Not DeviceInfo.Length - 1 < 48 Then
                    Return ByteTools.getString(DeviceInfo, 32, 16, False)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array SerialNumber in function getSerialNumber" + ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' ByteTools.decodeByte reads three bytes from offset 29, and the result is divided by 1000, so
    ''' a decoded 2105 becomes 2.105. At least 33 bytes are needed.
    ''' </summary>
    Private Function getSwVersion(ByVal DeviceInfo() As Byte) As Single
        Try
            If Not DeviceInfo Is Nothing Then
                If Not DeviceInfo.Length - 1 < 32 Then
                    Dim SwVersion As Single = ByteTools.decodeByte(DeviceInfo, 29, 3, True) / 1000.0
                    Return SwVersion
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array DeviceInfo in function getSwVersion" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Takes the first 28 bytes as ASCII through getString below. Arrays shorter than 29 bytes give
    ''' "".
    ''' </summary>
    Private Function getDevicename(ByVal DeviceInfo() As Byte) As String
        Try
            If Not DeviceInfo Is Nothing Then
                If Not DeviceInfo.Length < 29 Then
                    Return getString(DeviceInfo, 0, 28)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array DeviceInfo in function getDevicename" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Decodes count bytes from beginIndex as ASCII, cuts the text at the first NUL character and
    ''' trims spaces. Bytes "ABC", 0x00, "XY" give "ABC". Bad arguments throw, are logged and give
    ''' Nothing.
    ''' </summary>
    Private Function getString(ByVal buffer() As Byte, ByVal beginIndex As Integer, ByVal count As Integer) As String
        Try
            Dim result As String = String.Empty
            If (count <= 0) Or (beginIndex < 0) Then
                Throw New ArgumentException()
            End If
            If buffer.Length < (beginIndex + count) Then
                Throw New IndexOutOfRangeException()
            End If
            Dim data() As Char = System.Text.Encoding.ASCII.GetChars(buffer, beginIndex, count)
            result = New String(data)
            For i As Integer = 0 To data.Length - 1
                If Convert.ToByte(data(i)) = &H0 Or Convert.ToByte(data(i)) = &HFF Then
                    result = New String(data, 0, i)
                    Exit For
                End If
            Next
            Return result.Trim()
        Catch ex As Exception
            log.ErrorFormat("error in method getString " + ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Byte 9 of the parameter block. Arrays with fewer than 11 bytes give 0.
    ''' </summary>
    Public Function getSelectedMode(ByVal DevicePara() As Byte) As Byte
        Try
            If Not DevicePara Is Nothing Then
                If Not UBound(DevicePara) < 10 Then
                    Return DevicePara(9)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while reading array DeviceMode in function getSelectedMode" + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns DEVDATA under the root of the first ready drive labelled DATABOX or THERAPY-SD,
    ''' without checking that the folder exists. Gives Nothing when nothing matches or on error. The
    ''' label is compared from after its last "/": "/mnt/THERAPY-SD" matches, and "THERAPY-SD"
    ''' matches too, since InStrRev gives 0 and Mid from 1 keeps it all.
    ''' </summary>
    Public Function getSdPath() As String
        'get all drives
        Try
            Dim drives() As System.IO.DriveInfo
            drives = System.IO.DriveInfo.GetDrives()

            'walk through all drives
            For Each drive As System.IO.DriveInfo In drives
                If drive.IsReady Then
                    If Mid(drive.VolumeLabel, InStrRev(drive.VolumeLabel, "/") + 1) = "DATABOX" Or Mid(drive.VolumeLabel, InStrRev(drive.VolumeLabel, "/") + 1) = "THERAPY-SD" Then 'Mono gives the mount path as label
                        Dim resultPath As String = IO.Path.Combine(drive.RootDirectory.FullName, "DEVDATA")
                        Return resultPath
                    End If
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error while looking for all drives catched in method getSdPath()  " + ex.ToString)
            writeFrameTextContent("Error while looking for all drives.")

        End Try
    End Function

    ''' <summary>
    ''' Works like getSdPath, but returns only a card whose DEVDATA folder exists and holds no csw
    ''' file. Cards without DEVDATA are passed over, and with no such card the result is Nothing.
    ''' </summary>
    Public Function getEmptySdRootPath() As String
        'get all drives
        Try
            Dim drives() As System.IO.DriveInfo
            drives = System.IO.DriveInfo.GetDrives()

            'walk through all drives
            For Each drive As System.IO.DriveInfo In drives
                If drive.IsReady Then
                    If Mid(drive.VolumeLabel, InStrRev(drive.VolumeLabel, "/") + 1) = "DATABOX" Or Mid(drive.VolumeLabel, InStrRev(drive.VolumeLabel, "/") + 1) = "THERAPY-SD" Then 'Mono gives the mount path as label
                        Dim resultPath As String = IO.Path.Combine(drive.RootDirectory.FullName, "DEVDATA")
                        Dim sdDirectoryInfo As IO.DirectoryInfo = New IO.DirectoryInfo(resultPath)
                        Dim FileInfoList() As IO.FileInfo
                        If sdDirectoryInfo.Exists Then 'Directory exists
                            'nur zugriff auf erstes Verzeichnis
                            FileInfoList = sdDirectoryInfo.GetFiles("*.csw")
                            Dim countFiles As Integer = FileInfoList.GetLength(0)
                            If countFiles = 0 Then 'Directory is empty
                                Return resultPath
                            End If
                        End If


                    End If
                End If
            Next
        Catch ex As Exception
            log.ErrorFormat("error while looking for all drives catched in method getSdPath()  " + ex.ToString)
            writeFrameTextContent("Error while looking for all drives.")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' True only when the current patient came from a card scan, which sets SD_RootFolderPath, and
    ''' that folder still exists.
    ''' </summary>
    Public Function isSdPathAvailable() As Boolean
        Dim isAvailable As Boolean = False
        Try
            Dim SdPath As String
            If Not CurrentPatient Is Nothing Then
                SdPath = CurrentPatient.SD_RootFolderPath
            End If
            If Not SdPath Is Nothing Then
                Dim sdDir As IO.DirectoryInfo = New IO.DirectoryInfo(SdPath)
                If sdDir.Exists Then Return True
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method isSdPathAvailable " + ex.ToString, ex.StackTrace)
        End Try
        Return isAvailable
    End Function

    ''' <summary>
    ''' First marks the current patient's unused PAR files as used. Then returns the path for the
    ''' next PAR file: the highest PAR number in the root folder plus one, or PAR00001.csw when
    ''' there is none. "D:\DEVDATA\PAR00007.csw" gives "00007", then 8, then "    8", then "00008",
    ''' then "D:\DEVDATA\PAR00008.csw". Without a current patient, or on error, the result is
    ''' Nothing.
    ''' </summary>
    Public Function getNewPARPath() As String
        Try
            If Not CurrentPatient Is Nothing Then
                Dim PARFileList As ArrayList = CurrentPatient.getPARfileList()
                If PARFileList.Count > 0 Then
                    Dim unusedPARList As ArrayList = getUnusedPARfiles(PARFileList)
                    If unusedPARList.Count > 0 Then
                        setUnusedPARtoUsed(unusedPARList)
                    End If
                End If
                PARFileList.Clear()
                PARFileList = getAllParFilesOnSDCard()
                If PARFileList.Count > 0 Then
                    PARFileList.Sort()
                    Dim PARpath As String = CType(PARFileList(PARFileList.Count - 1), String) 'DirectoryFullpath with highest number
                    ' The five digits sit just before ".csw": they start 9 characters from the end
                    ' and run for 5.
                    Dim parNumber As Integer = CInt(PARpath.Substring(PARpath.Length - 9, 5))
                    parNumber = parNumber + 1
                    Dim tempNumber As String = parNumber.ToString
                    tempNumber = tempNumber.PadLeft(5)
                    tempNumber = tempNumber.Replace(" ", "0")
                    PARpath = PARpath.Remove(PARpath.Length - 9, 9)
                    PARpath = PARpath + tempNumber + ".csw"
                    Return PARpath

                Else
                    Return CurrentPatient.SD_RootFolderPath + "\PAR00001.csw"
                End If


            End If
        Catch ex As Exception
            log.ErrorFormat("error while getting new PARPath in method getSdPath()  " + ex.ToString)
            writeFrameTextContent("Error while getting new PARPath in function: getNewPARPath()")
        End Try

    End Function

    ''' <summary>
    ''' Full paths of the files in the current patient's root folder that match PAR plus five digits
    ''' with a lowercase csw extension. The list is empty when that folder is unknown or missing,
    ''' and Nothing on error.
    ''' </summary>
    Private Function getAllParFilesOnSDCard() As ArrayList
        Dim FileList As ArrayList = New ArrayList
        Try
            Dim SDpath As String
            If Not CurrentPatient Is Nothing Then
                SDpath = CurrentPatient.SD_RootFolderPath
            End If
            If Not SDpath Is Nothing Then
                Dim sdDir As IO.DirectoryInfo = New IO.DirectoryInfo(SDpath)
                If sdDir.Exists Then
                    Dim FileInfoList() As IO.FileInfo = sdDir.GetFiles("*.csw")
                    Dim countFiles As Integer = FileInfoList.GetLength(0)
                    If countFiles > 0 Then

                        For i = 0 To countFiles - 1
                            FileList.Add(FileInfoList(i).FullName())
                        Next

                        matchTemplateInFileNameList("^PAR\d{5}.csw$", FileList)
                    End If
                    'otherwiese ohne Inhalt
                End If
            End If
            Return FileList
        Catch ex As Exception
            log.ErrorFormat("error while getting all PAR-Files on SD-Card  " + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Keeps, in the given order, the PAR files whose FileID source byte is createdByPC.
    ''' </summary>
    Private Function getUnusedPARfiles(ByVal parFileList As ArrayList) As ArrayList
        Dim dataArray() As Byte
        Dim fileArray() As Byte
        Dim resultList As New ArrayList
        Dim i As Integer
        Dim FileSource As DeviceFileData.FileSource
        Try
            For i = 0 To parFileList.Count - 1
                dataArray = getDataFromFile(CStr(parFileList(i)))
                readDataBlock(dataArray, DataBlock.FileID, fileArray, CStr(parFileList(i)))
                If Not fileArray Is Nothing Then FileSource = getFileSource(fileArray)
                If FileSource = DeviceFileData.FileSource.createdByPC Then
                    resultList.Add(parFileList(i))
                End If
            Next
            Return resultList
        Catch ex As Exception
            log.ErrorFormat("error while checking Markings in  PARPath in method getUnusedPARfiles()  " + ex.ToString)
            writeFrameTextContent("Error while checking File Version Number in function getUnusedPARfiles()" + parFileList(i))
        End Try

    End Function

    ''' <summary>
    ''' For each file: sets byte 10 to 3, drops the last six bytes (the old check tag and sum),
    ''' rewrites the file, appends a new check sum and sets it read-only. When the file starts with
    ''' its FileID block, byte 10 is FileID byte 4, the source byte getFileSource reads, and 3 is
    ''' FileSource.usedByPDB.
    ''' </summary>
    Private Sub setUnusedPARtoUsed(ByVal unusedPARList As ArrayList)
        Try
            Dim dataArray() As Byte
            For i = 0 To unusedPARList.Count - 1

                dataArray = getDataFromFile(CStr(unusedPARList(i)))
                dataArray(10) = &H3
                ' ReDim Preserve with upper bound Length - 7 keeps Length - 6 bytes, so a 206-byte
                ' file becomes 200 bytes.
                ReDim Preserve dataArray(dataArray.Length - 7)
                saveFileArray(dataArray, CStr(unusedPARList(i)))
                Dim PARArraylist As ArrayList = New ArrayList
                PARArraylist.Add(dataArray)
                getAndWriteChecksum(CStr(unusedPARList(i)), PARArraylist)
                setFileAttributesToHidden(unusedPARList(i))
            Next
        Catch ex As Exception
            log.ErrorFormat("error while setting unused PAR-Files to 'used by PDB' " + ex.ToString)
            writeFrameTextContent("Error while setting unused PAR-Files to 'used by PDB' ")
        End Try


    End Sub

    ''' <summary>
    ''' setFileAttributesToHidden leaves files read-only, which would make WriteAllBytes fail, so
    ''' the attributes are reset first. Errors are logged and not thrown.
    ''' </summary>
    Private Sub saveFileArray(ByVal ByteArray() As Byte, ByVal path As String)
        Try
            If IO.File.Exists(path) Then IO.File.SetAttributes(path, IO.FileAttributes.Normal)
            IO.File.WriteAllBytes(path, ByteArray)
        Catch ex As Exception
            log.ErrorFormat("error while writing File in method saveFileArray()  " + ex.ToString)
            writeFrameTextContent("Error while writing File in method saveFileArray() ")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the file does not exist or the delete fails. The read-only attribute is
    ''' cleared first so Delete can succeed.
    ''' </summary>
    Public Function deleteFile(ByVal path As String) As Boolean
        Try
            If IO.File.Exists(path) Then
                IO.File.SetAttributes(path, IO.FileAttributes.Normal)
                IO.File.Delete(path)
            Else
                Return False
            End If
        Catch ex As Exception
            log.ErrorFormat("error while deleting File in method deleteFile()  " + ex.ToString)
            writeFrameTextContent("Error while deleting File in method deleteFile() ")
            Return False
        End Try
        Return True
    End Function

    'Change File extension and delete existing same files
    Private Function changeFileExtension(ByVal FilePath As String, ByVal Extension As String) As String
        ' Replaces the last three characters of the full name, so "DAT00001.csw" becomes
        ' "DAT00001.cs~". An existing file of that name is deleted first, because FileInfo.MoveTo
        ' fails when the target exists. Returns the new path, or Nothing when the source is
        ' missing or an error occurs.
        Try
            If IO.File.Exists(FilePath) Then
                IO.File.SetAttributes(FilePath, IO.FileAttributes.Normal)
                Dim theFile As FileInfo = New FileInfo(FilePath)
                Dim newFilename As String = theFile.FullName
                newFilename = newFilename.Remove(newFilename.Length - 3, 3) + Extension
                If IO.File.Exists(newFilename) Then 'Delete existing File with same name
                    IO.File.SetAttributes(newFilename, IO.FileAttributes.Normal)
                    IO.File.Delete(newFilename)
                End If
                theFile.MoveTo(newFilename)
                Return newFilename
            End If
        Catch ex As Exception
            log.Error("error in Method: changeFileName", ex)
        End Try
    End Function

    ''' <summary>
    ''' Adds up every byte of the non-Nothing arrays in FileContent as an Integer, adds two fixed
    ''' constants, then appends the CONST_CHECKFILE tag (an Int16, two bytes) and the 4-byte sum.
    ''' The arrays must be exactly the file's content for verifyWithChecksum to accept the result,
    ''' so callers write the array first and pass the same array. Nothing happens when the file is
    ''' missing.
    ''' </summary>
    Public Sub getAndWriteChecksum(ByVal FilePath As String, ByVal FileContent As ArrayList)
        Try
            If IO.File.Exists(FilePath) Then
                Dim checksum As Integer
                For Each DataBlock() As Byte In FileContent
                    If Not DataBlock Is Nothing Then
                        For Each spot As Byte In DataBlock
                            checksum = checksum + spot
                        Next
                    End If
                Next

                checksum = checksum + 188  'Checksum der Checksumme
                'Addiere die aktuelle Checksumme dazu, da diese mit in den Wert geschrieben hat.
                checksum = checksum + 2

                Dim checksumdata() As Byte = BitConverter.GetBytes(checksum)
                IO.File.SetAttributes(FilePath, IO.FileAttributes.Normal)
                ' FileMode.Append opens the file at its end, so the tag and sum land after the
                ' content already written.
                Dim fs As IO.FileStream = IO.File.Open(FilePath, IO.FileMode.Append)
                Dim writer As IO.BinaryWriter = New IO.BinaryWriter(fs)
                writer.Write(CONST_CHECKFILE)

                writer.Write(checksumdata)
                fs.Close()
            End If

        Catch ex As Exception
            log.ErrorFormat("error while writing checksum in method getAndWriteChecksum()  " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the ReadOnly and Archive attributes. saveFileArray, deleteFile and changeFileExtension
    ''' clear them again before they write.
    ''' </summary>
    Public Sub setFileAttributesToHidden(ByVal FilePath As Object)
        Try
            If IO.File.Exists(FilePath) Then
                IO.File.SetAttributes(FilePath, IO.FileAttributes.ReadOnly Or IO.FileAttributes.Archive)
            End If
        Catch ex As Exception
            log.ErrorFormat("error while setting FileAttributes in method setFileAttributesToHidden()  " + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Removes, in place, every path whose last 12 characters do not match template. Walking
    ''' backwards keeps the unvisited indexes valid after RemoveAt. A list that is Nothing or empty
    ''' is left alone.
    ''' </summary>
    Public Shared Sub matchTemplateInFileNameList(ByVal template As String, ByRef filelist As ArrayList)
        Try
            If Not filelist Is Nothing Then
                If filelist.Count > 0 Then

                    For i As Integer = filelist.Count - 1 To 0 Step -1
                        Dim FilePath As String = CType(filelist(i), String)
                        If Not matchTemplateInFileName(template, FilePath) Then
                            filelist.RemoveAt(i)
                        End If

                    Next
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method matchTemplateInFileNameList " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Tests only the last 12 characters, the length of names like "DAT00001.csw", so the ^ and $
    ''' anchors apply to the file name alone. Paths shorter than 12 characters make Remove throw,
    ''' and the result is False.
    ''' </summary>
    Private Shared Function matchTemplateInFileName(ByVal template As String, ByVal FileName As String) As Boolean
        Try
            'cut the full path for the RegEx comparing
            FileName = FileName.Remove(0, FileName.Length - 12)
            Return Text.RegularExpressions.Regex.IsMatch(FileName, template)
        Catch ex As Exception
            log.ErrorFormat("Error in method matchTemplateInFileName " + ex.ToString, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' OKSelected handler. It raises startSDwatchTimer before loading, then loads the chosen entry
    ''' in SD mode.
    ''' </summary>
    Private Sub LoadDataFromSDcard(ByVal patientNumber As Integer)
        RaiseEvent startSDwatchTimer()
        loadDatablocksInCurPatientstruct(patientNumber, True)
    End Sub
    ''' <summary>
    ''' CanceledByUser handler. The cleared list also makes RunSDReadingProzess return False.
    ''' </summary>
    Private Sub OnUserCanceled()
        m_CanceledByUser = True
        m_TemporaryPatientList.Clear()
    End Sub

    ''' <summary>
    ''' The property setter stores a copy of the flags. With no current patient this throws.
    ''' </summary>
    Public Sub setParaChangeInfo(ByVal changedInfoArray() As Boolean)
        CurrentPatient.DeviceParaChangedInfo = changedInfoArray
    End Sub
    ''' <summary>
    ''' True when every byte is 0, and also for an empty array. Nothing throws inside the Try and
    ''' gives False.
    ''' </summary>
    Private Shared Function isByteArrayEmpty(ByVal curByteArray() As Byte) As Boolean
        Dim byteposition As Integer
        Dim isAllPositions0 As Boolean = True
        Try


            For byteposition = 0 To (curByteArray.Length - 1)
                If Not curByteArray(byteposition) = 0 Then
                    isAllPositions0 = False
                End If
            Next
            Return isAllPositions0
        Catch ex As Exception
            log.ErrorFormat("error while checking ByteArray in Method: isByteArrayEmpty " + ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' For devices not using the CI protocol, builds a device memory image of Max+1 bytes filled
    ''' with 255. Compliance-only devices get the raw bytes copied at UsedComplianceRange.Min: the
    ''' compliance plus EDS counts when the buffer is long enough, otherwise the compliance count
    ''' alone. Other devices get the buffer back unchanged. A compliance-only buffer shorter than
    ''' the compliance count reaches no Return and gives Nothing.
    ''' </summary>
    Public Shared Function reworkReceivedDeviceMemory(ByVal rawDeviceLogsBuffer() As Byte) As Byte()
        Try
            Dim curDevice As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
            If Not curDevice.IsCIProtocoll Then

                Dim recMaxdataSize As Integer
                ' The EDS maximum sets the image size when it is positive, otherwise the
                ' compliance maximum does. A maximum of 99 gives 100 bytes, indexed 0 to 99.
                If curDevice.UsedEDSRange.Max > 0 Then
                    recMaxdataSize = curDevice.UsedEDSRange.Max 'Max (waste after end of BerDaten)
                Else
                    recMaxdataSize = curDevice.UsedComplianceRange.Max
                End If

                Dim OutMemory(recMaxdataSize) As Byte
                For i As Integer = 0 To recMaxdataSize 'Ganzen DeviceMemory fuellen
                    OutMemory(i) = 255
                Next

                ' And evaluates both flags, so devices that can record therapy data skip the copy
                ' and return their raw buffer.
                If curDevice.CanComplianceDataRecording And Not curDevice.CanTherapyDataRecording Then

                    If rawDeviceLogsBuffer.Length >= (curDevice.UsedComplianceRange.Count + curDevice.UsedEDSRange.Count) Then
                        Array.Copy(rawDeviceLogsBuffer, 0, OutMemory, curDevice.UsedComplianceRange.Min, (curDevice.UsedComplianceRange.Count + curDevice.UsedEDSRange.Count))
                        Return OutMemory

                    ElseIf rawDeviceLogsBuffer.Length >= curDevice.UsedComplianceRange.Count Then
                        Array.Copy(rawDeviceLogsBuffer, 0, OutMemory, curDevice.UsedComplianceRange.Min, curDevice.UsedComplianceRange.Count)
                        Return OutMemory
                    End If

                Else

                    Return rawDeviceLogsBuffer
                End If
            Else
                Return rawDeviceLogsBuffer
            End If
            curDevice = Nothing

        Catch ex As Exception
            log.ErrorFormat("error in Method reworkReceivedDeviceMemory  ", ex.ToString, ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' ThreadWorker subclass that runs ThreadLoadUpAllTherapydata on its own thread for the given
    ''' instance and mode.
    ''' </summary>
    Private Class LoadUpAllTherapydataWorker : Inherits common.ThreadWorker

        Private m_IsSDInformation As Boolean
        Private m_DeviceDataInstance As DeviceFileData

        Public Sub New(ByVal name As String, ByVal isBackround As Boolean, ByVal forerunner As common.ThreadWorker, ByVal isSDInfo As Boolean, ByVal DeviceDataInstance As DeviceFileData)
            MyBase.New(name, isBackround, forerunner)
            m_IsSDInformation = isSDInfo
            m_DeviceDataInstance = DeviceDataInstance
        End Sub

        ''' <summary>
        ''' Waits for the forerunner's ResetEvent when one is given; LoadUpAllTherapydata passes
        ''' Nothing. It then runs the load and sets m_resetEvent, so a worker chained after this one
        ''' can start.
        ''' </summary>
        Public Overrides Sub doWork()
            If Not Forerunner Is Nothing Then Forerunner.ResetEvent.WaitOne()

            If Not m_DeviceDataInstance Is Nothing Then
                m_DeviceDataInstance.ThreadLoadUpAllTherapydata(m_IsSDInformation)
            End If

            m_resetEvent.Set()
        End Sub

        Public Overrides Sub cancel()
            MyBase.cancel()
        End Sub
    End Class

End Class
