' Chooses which printable documents apply to the device currently loaded in the device model, and
' starts printing a chosen set of them. DocumentarrangementOfDevice reads CurrentDevice from the
' DeviceModel singleton and builds several candidate document lists. It prunes those lists by the
' device's data source group, EEPROM saving type, software version and device ID. It then maps
' device IDs to lists and returns the list for the current device. The print method passes the
' selected documents, an image panel, the shared PrintDialog, both form references and a count to
' a new Printsession, and turns any failure there into a printer-not-available message. The nested
' Printsession holds the dialog, a PrintDocument and a page counter, and derives the centre point
' of m_ContentFrame.
#Region "Imports"

Imports System.Drawing.Printing
Imports System.Reflection
Imports log4net

Imports ObdeRa.common.ResourceTools


#End Region

Partial Public Class Printer

    Inherits Object

#Region "initialization"

    ''' <summary>
    ''' Stores the two form references unchecked. In this code they are used only to be handed on to
    ''' each Printsession that print creates, so a Nothing passed here reaches the session
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal MainForm As FrmMain, ByVal ADUForm As FrmADU)
        m_FrmMain = MainForm
        m_FrmADU = ADUForm
    End Sub

#End Region

    ''' <summary>
    ''' Created once per Printer, and this same instance is passed to every Printsession that print
    ''' creates. Being public, callers can also reach it directly.
    ''' </summary>
    Public m_PrintDialog As New System.Windows.Forms.PrintDialog

#Region "private declarations"

    '****************************************************************************************************
    ' All private  variables, constants and enumarations have to put in here
    '****************************************************************************************************

    Dim m_FrmMain As FrmMain
    Dim m_FrmADU As FrmADU

    ''' <summary>
    ''' One log4net logger per class, keyed by the declaring type Printer and shared by all
    ''' instances. Both catch blocks in this class write to it.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)


#End Region


#Region "Properties"


    ''' <summary>
    ''' arrangement of the documents 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DocumentarrangementOfDevice() As IList
        Get
            ' Any exception while building the lists is logged, and the getter then falls through
            ' to the final Return Nothing. Callers therefore get Nothing both when no device is
            ' loaded and when building fails. One such failure is Hashtable.Add with a device ID
            ' that is already a key, which throws ArgumentException.
            Try
                If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
                    ' The fullest candidate set, with 23 documents. After pruning it becomes
                    ' inpany1Event, which serves the auto-type device IDs added below. The order
                    ' of this array is the order the documents keep in the returned list, because
                    ' ArrayList.Remove deletes only the matching element and leaves the rest in
                    ' place. Removing a document that is absent does nothing, so the overlapping
                    ' removals below cannot fail.
                    Dim all1EventDoc() As Document = {Document.Patientdata, _
                                                       Document.DeviceSettings, _
                                                       Document.TimesNCounters, _
                                                       Document.Evaluation, _
                                                       Document.TherapieCalendar, _
                                                       Document.TherapieProtocol, _
                                                       Document.DataNEvents, _
                                                       Document.AlertsAndEvents, _
                                                       Document.TempPressureDistribution, _
                                                       Document.PressEffect, _
                                                       Document.CentralApnoeOccurrence, _
                                                       Document.ObstructiveApnoeOccurrence, _
                                                       Document.MergedApnoeOccurrence, _
                                                       Document.HypopnoeOccurrence, _
                                                       Document.ObstructiveHypopnoeOccurrence, _
                                                       Document.AirwayContractionOccurence, _
                                                       Document.DurationOfSnoring, _
                                                       Document.HyperventilationOccurence, _
                                                       Document.AdjustmentphaseOccurence, _
                                                       Document.LeakageOccurence, _
                                                       Document.CommonArtefactOccurence, _
                                                       Document.MouthexpirationOccurence, _
                                                       Document.CPAPBasePressureOccurence}
                    ' Each array is copied into its own ArrayList, so the pruning below works on
                    ' independent lists rather than on the literal arrays.
                    Dim inpany1Event As New ArrayList(all1EventDoc)
                    ' A seven-document list with no alerts and no occurrence charts. No branch
                    ' below prunes it, and it is used only for FLEXTREND.
                    Dim allinpany1Event() As Document = {Document.Patientdata, _
                                                       Document.DeviceSettings, _
                                                       Document.TimesNCounters, _
                                                       Document.Evaluation, _
                                                       Document.TherapieCalendar, _
                                                       Document.TherapieProtocol, _
                                                       Document.DataNEvents}
                    Dim inpanyEventList As New ArrayList(allinpany1Event)
                    ' An eleven-document list that adds AlertsAndEvents and three occurrence
                    ' charts to the seven basics. After pruning it serves the flex device IDs,
                    ' apart from FLEXTREND.
                    Dim allinpany2Event() As Document = {Document.Patientdata, _
                                                       Document.DeviceSettings, _
                                                       Document.TimesNCounters, _
                                                       Document.Evaluation, _
                                                       Document.TherapieCalendar, _
                                                       Document.TherapieProtocol, _
                                                       Document.DataNEvents, _
                                                       Document.AlertsAndEvents, _
                                                       Document.HyperventilationOccurence, _
                                                       Document.LeakageOccurence, _
                                                       Document.CPAPBasePressureOccurence}
                    Dim inpany2Event As New ArrayList(allinpany2Event)
                    ' Three basic documents, never pruned, returned for TRENDLIFE and CALYPSO.
                    Dim allcpapCommonSettings() As Document = {Document.Patientdata, _
                                                                Document.DeviceSettings, _
                                                                Document.TimesNCounters}
                    Dim cpapCommonSettings As New ArrayList(allcpapCommonSettings)
                    Dim allAdditonalSettings() As Document = {Document.Evaluation, _
                                                               Document.TherapieCalendar, _
                                                               Document.TherapieProtocol}
                    Dim additonalSettings As New ArrayList(allAdditonalSettings)
                    ' The eight basic documents including AlertsAndEvents. After pruning this list
                    ' serves the largest group of device IDs.
                    Dim allEventList() As Document = {Document.Patientdata, _
                                                       Document.DeviceSettings, _
                                                       Document.TimesNCounters, _
                                                       Document.Evaluation, _
                                                       Document.TherapieCalendar, _
                                                       Document.TherapieProtocol, _
                                                       Document.DataNEvents, _
                                                       Document.AlertsAndEvents}
                    Dim eventList As New ArrayList(allEventList)
                    ' Pruning by data source group has three outcomes. PDB drops only
                    ' AlertsAndEvents from the three prunable lists. SD_Device skips this block
                    ' entirely, so its lists keep AlertsAndEvents. Every other group enters the
                    ' ElseIf branch for further pruning.
                    If _
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = _
                        devicedef.DeviceGroupId.PDB Then
                        ' no  alerts for PDB Devices
                        eventList.Remove(Document.AlertsAndEvents)
                        inpany1Event.Remove(Document.AlertsAndEvents)
                        inpany2Event.Remove(Document.AlertsAndEvents)
                    ElseIf _
                    ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> _
                    devicedef.DeviceGroupId.SD_Device Then
                        ' there are only alerts from sd devices
                        inpany1Event.Remove(Document.AlertsAndEvents)
                        inpany2Event.Remove(Document.AlertsAndEvents)

                        ' The Or here evaluates both comparisons. Only THS_COS and THS_COS_EDS
                        ' keep DataNEvents in eventList. Example: with saving type COS,
                        ' DataNEvents goes here and AlertsAndEvents goes just below, so eventList
                        ' ends with six documents, from Patientdata through TherapieProtocol.
                        If _
                        Not ((ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = _
                              devicedef.Enum_EEPROMsavingType.THS_COS) Or _
                             (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = _
                              devicedef.Enum_EEPROMsavingType.THS_COS_EDS)) Then
                            ' some start stop devices do not nave eventlists
                            eventList.Remove(Document.DataNEvents)
                        End If
                        ' In this branch eventList loses AlertsAndEvents whatever the saving type,
                        ' which matches what the two removals above do to the other lists.
                        eventList.Remove(Document.AlertsAndEvents)
                        ' And evaluates both sides. A CPAP-group device below version 2.14 falls
                        ' to the Else. Since its group is not SD_INIT, nothing more is removed
                        ' there, and it keeps all its occurrence charts.
                        If _
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = _
                        devicedef.DeviceGroupId.CPAP And _
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 2.14F Then

                            ' For COS and COS_EDS saving types, inpany1Event loses DataNEvents and
                            ' all fifteen occurrence charts. Traced: 23 documents, minus
                            ' AlertsAndEvents, minus these 16, leaves 6. inpany2Event goes from
                            ' 11, minus AlertsAndEvents, minus 4, to the same six basics. The
                            ' later Select Case then finds nothing left to remove from
                            ' inpany1Event.
                            If (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = _
                                devicedef.Enum_EEPROMsavingType.COS) Or _
                               (ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = _
                            devicedef.Enum_EEPROMsavingType.COS_EDS) Then
                                inpany1Event.Remove(Document.DataNEvents)
                                inpany1Event.Remove(Document.TempPressureDistribution)
                                inpany1Event.Remove(Document.PressEffect)
                                inpany1Event.Remove(Document.CentralApnoeOccurrence)
                                inpany1Event.Remove(Document.ObstructiveApnoeOccurrence)
                                inpany1Event.Remove(Document.MergedApnoeOccurrence)
                                inpany1Event.Remove(Document.HypopnoeOccurrence)
                                inpany1Event.Remove(Document.ObstructiveHypopnoeOccurrence)
                                inpany1Event.Remove(Document.AirwayContractionOccurence)
                                inpany1Event.Remove(Document.DurationOfSnoring)
                                inpany1Event.Remove(Document.HyperventilationOccurence)
                                inpany1Event.Remove(Document.AdjustmentphaseOccurence)
                                inpany1Event.Remove(Document.LeakageOccurence)
                                inpany1Event.Remove(Document.CommonArtefactOccurence)
                                inpany1Event.Remove(Document.MouthexpirationOccurence)
                                inpany1Event.Remove(Document.CPAPBasePressureOccurence)
                                inpany2Event.Remove(Document.DataNEvents)
                                inpany2Event.Remove(Document.HyperventilationOccurence)
                                inpany2Event.Remove(Document.LeakageOccurence)
                                inpany2Event.Remove(Document.CPAPBasePressureOccurence)
                            End If
                        Else
                            ' SD_INIT devices also lose Evaluation, TherapieCalendar and
                            ' TherapieProtocol. Both inpany lists shrink to Patientdata,
                            ' DeviceSettings and TimesNCounters. eventList is not touched here, so
                            ' SD_INIT devices mapped to it keep the evaluation documents and lose
                            ' only what the removals above took.
                            If _
                            ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = _
                            devicedef.DeviceGroupId.SD_INIT Then
                                ' no  evaluation tabs in sd ini devices
                                inpany1Event.Remove(Document.Evaluation)
                                inpany1Event.Remove(Document.TherapieCalendar)
                                inpany1Event.Remove(Document.TherapieProtocol)
                                inpany1Event.Remove(Document.DataNEvents)
                                inpany1Event.Remove(Document.TempPressureDistribution)
                                inpany1Event.Remove(Document.PressEffect)
                                inpany1Event.Remove(Document.CentralApnoeOccurrence)
                                inpany1Event.Remove(Document.ObstructiveApnoeOccurrence)
                                inpany1Event.Remove(Document.MergedApnoeOccurrence)
                                inpany1Event.Remove(Document.HypopnoeOccurrence)
                                inpany1Event.Remove(Document.ObstructiveHypopnoeOccurrence)
                                inpany1Event.Remove(Document.AirwayContractionOccurence)
                                inpany1Event.Remove(Document.DurationOfSnoring)
                                inpany1Event.Remove(Document.HyperventilationOccurence)
                                inpany1Event.Remove(Document.AdjustmentphaseOccurence)
                                inpany1Event.Remove(Document.LeakageOccurence)
                                inpany1Event.Remove(Document.CommonArtefactOccurence)
                                inpany1Event.Remove(Document.MouthexpirationOccurence)
                                inpany1Event.Remove(Document.CPAPBasePressureOccurence)
                                inpany2Event.Remove(Document.Evaluation)
                                inpany2Event.Remove(Document.TherapieCalendar)
                                inpany2Event.Remove(Document.TherapieProtocol)
                                inpany2Event.Remove(Document.DataNEvents)
                                inpany2Event.Remove(Document.HyperventilationOccurence)
                                inpany2Event.Remove(Document.LeakageOccurence)
                                inpany2Event.Remove(Document.CPAPBasePressureOccurence)
                            End If
                        End If
                    End If

                    ' This step runs after the data source pruning and changes only inpany1Event.
                    ' The four listed CPAP models drop four charts, including HypopnoeOccurrence.
                    ' Every other device drops ObstructiveHypopnoeOccurrence. As a result
                    ' inpany1Event never keeps both hypopnoe charts.
                    Select Case _
                        ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID
                        Case _
                            devicedef.AcceptedDevices.POINT2CPAP.ID, _
                            devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                            devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                            devicedef.AcceptedDevices.ATMOVITALCPAP.ID
                            inpany1Event.Remove(Document.CommonArtefactOccurence)
                            inpany1Event.Remove(Document.MouthexpirationOccurence)
                            inpany1Event.Remove(Document.AirwayContractionOccurence)
                            inpany1Event.Remove(Document.HypopnoeOccurrence)
                        Case Else
                            inpany1Event.Remove(Document.ObstructiveHypopnoeOccurrence)
                    End Select

                    ' A fresh table and fresh lists are built on every read, so a caller may
                    ' change the returned list without affecting the next read. Many keys share
                    ' one ArrayList instance, so within one read the same list object stands for
                    ' all of those IDs. A duplicate key makes Add throw, and the getter then
                    ' returns Nothing.
                    Dim allDocs As New Hashtable
                    allDocs.Add(devicedef.AcceptedDevices.AUTOTREND.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.TREND_EVENT.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETIAUTO.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETAUTO.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.CARATETIAUTO.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.TREND2AUTO.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.VIVA4AUTO.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.ICARATETIAUTO.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.PRUEFENPOINT2.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.POINT2CPAP.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.CARAAUTOCPAP.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.CARACPAP.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOVITALCPAP.ID, inpany1Event)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOIVORYAUTO.ID, inpany1Event)

                    ' FLEXTREND alone is given the unpruned seven-document list. The other flex
                    ' IDs get the pruned inpany2Event.
                    allDocs.Add(devicedef.AcceptedDevices.FLEXTREND.ID, inpanyEventList)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETIFLEX.ID, inpany2Event)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETFLEX.ID, inpany2Event)
                    allDocs.Add(devicedef.AcceptedDevices.CARATETIFLEX.ID, inpany2Event)
                    allDocs.Add(devicedef.AcceptedDevices.TREND2FLEX.ID, inpany2Event)
                    allDocs.Add(devicedef.AcceptedDevices.VIVA4FLEX.ID, inpany2Event)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOIVORYFLEX.ID, inpany2Event)

                    ' Every ID from here to the CPAP-common block shares eventList, pruned as
                    ' above.
                    allDocs.Add(devicedef.AcceptedDevices.POINT.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.POINTS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VIVA2.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.PRISMA2.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.MELODY2.ID, eventList)

                    allDocs.Add(devicedef.AcceptedDevices.VECTORETIS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETIST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.CARATETIS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.CARATETIST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.TREND2S20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.TREND2ST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.MELODY4ST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.PRISMA4S20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ICARATETIS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ICARATETIST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOIVORYS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOIVORYST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.POINT2ST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.POINT2S20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.POINT2ST25.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOVITALS20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOVITALST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOVITALST25.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETIST30.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VECTORETST30.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.CARATETIST30.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.TREND2ST30.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.MELODY4ST30.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ICARATETIST30.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.ATMOIVORYST30.ID, eventList)

                    allDocs.Add(devicedef.AcceptedDevices.MELODY.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.BILEVELST20.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.BILEVELST25.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.BILEVELST33.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.MONOLEVEL.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.BILEVEL.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.PRISMA.ID, eventList)
                    allDocs.Add(devicedef.AcceptedDevices.VIVA.ID, eventList)

                    ' These two IDs always get the three basic documents, whatever their group or
                    ' saving type.
                    allDocs.Add(devicedef.AcceptedDevices.TRENDLIFE.ID, cpapCommonSettings)
                    allDocs.Add(devicedef.AcceptedDevices.CALYPSO.ID, cpapCommonSettings)


                    ' The Hashtable indexer returns Nothing for a key it does not hold, so an
                    ' unmapped device ID yields Nothing rather than an exception. Only the current
                    ' device's entry is returned; the rest of the table is discarded.
                    Return _
                        CType(allDocs(ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.ID), IList)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' Logs the full exception text through the shared logger. The text is concatenated
                ' into the format string, so the second argument only appears where the format
                ' text contains a placeholder for it.
                log.ErrorFormat("Error in Property: DocumentarrangementOfDevice , " & ex.ToString, _
                                "PrinterModel.vb")
            End Try
            Return Nothing
        End Get
    End Property

#End Region


#Region "public functions"

    '****************************************************************************************************
    'All public subs and functions have to put in here
    '****************************************************************************************************


    ''' <summary>
    ''' print all the documents of the printsession
    ''' </summary>
    ''' <param name="selectedDocuments"></param>
    ''' <param name="ImageCollection"></param>
    ''' <remarks></remarks>
    Public Sub print(ByVal selectedDocuments As ArrayList, ByVal ImageCollection As System.Windows.Forms.Panel, _
                     ByVal printAllTherapyDays As Boolean, ByVal CntOfAPCValues As Integer)
        ' The new session is not stored, so all the printing work depends on what the Printsession
        ' constructor does with these arguments. Any exception it throws, whatever the cause, ends
        ' in the same printer-not-available message.
        Try
            Dim printSession As New Printsession(selectedDocuments, ImageCollection, Me.m_PrintDialog, _
                                                 printAllTherapyDays, m_FrmMain, m_FrmADU, CntOfAPCValues)
        Catch ex As Exception
            Dim Merker As String
            ' Looks up entry 14 of the print language resources, with English text as the
            ' fallback. The message box is titled with ProgName, and the exception is logged after
            ' the user dismisses the box.
            Merker = getResourceString(PRFrmMain.PrintLng, 14, "The Printer is not available.")
            MsgBox(Merker, , ProgName)
            log.ErrorFormat("Error in Method: print , " & ex.ToString, "PrinterModel.vb")
        End Try
    End Sub


#End Region

    Partial Public Class Printsession

        Inherits Object

#Region "private declarations"

        ''' <summary>
        ''' Holds the dialog for this session. Printer.print passes in the Printer's shared dialog.
        ''' </summary>
        Private m_PrintDialog As System.Windows.Forms.PrintDialog
        ''' <summary>
        ''' Declared WithEvents so that methods with Handles clauses in this class can receive the
        ''' document's printing events.
        ''' </summary>
        Private WithEvents m_PrintDoc As Drawing.Printing.PrintDocument
        ''' <summary>
        ''' Page counter for the running print job; as an Integer field it starts at zero.
        ''' </summary>
        Private m_curPrintingPageNumber As Integer

#End Region

#Region "Properties"

        ''' <summary>
        ''' The horizontal centre is X + Width / 2. In VB the / operator divides as floating point,
        ''' so an odd width keeps its half. Example: X 10 and Width 101 give 60.5, which is
        ''' converted to Single.
        ''' </summary>
        Private ReadOnly Property ContentFrameMiddleX() As Single
            Get
                Return Convert.ToSingle(m_ContentFrame.X + m_ContentFrame.Width / 2)
            End Get
        End Property

        ''' <summary>
        ''' Computed the same way as the horizontal centre. Example: Y 20 and Height 50 give 45.
        ''' </summary>
        Private ReadOnly Property ContentFrameMiddleY() As Single
            Get
                Return Convert.ToSingle(m_ContentFrame.Y + m_ContentFrame.Height / 2)
            End Get
        End Property

#End Region

    End Class


End Class
