' Part of the main form. It defines the view and print-page enums and a small structure kept in
' the Tag of each left-menu panel so the selected button survives a resize. Nearly every method
' reads the shared DeviceModel singleton (CurrentDevice, PortCommunication and its
' RegularRequester) together with prDeviceHandle, and acts only when a device is present and, for
' most actions, online. The progress view is driven indirectly: the TryTo methods only raise form
' events, and subscribed handlers do the work. Unhandled exceptions are logged and the port is
' closed.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports Printing
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports ObdeRa.common
Imports System.Exception
Imports Tools

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "typdeclaration"
    ''' <summary>
    ''' MinIndex (0) and MaxIndex (7) lie outside the real kinds 1 to 6, so a loop over real views
    ''' must run from MinIndex + 1 to MaxIndex - 1.
    ''' </summary>
    Private Enum ViewKind As Integer
        MinIndex = 0
        Patient = 1
        DeviceSettings = 2
        TherapyCalendar = 3
        DataEvents = 4
        Statistics = 5
        TimesCounter = 6
        MaxIndex = 7
    End Enum

    ''' <summary>
    ''' Unlike ViewKind, the bounds coincide with real members: MinIndex equals Patient (0) and
    ''' MaxIndex equals EventDistribution (15), so MinIndex To MaxIndex covers all 16 pages
    ''' inclusively.
    ''' </summary>
    Public Enum PrintSelection As Integer
        MinIndex = 0
        Patient = 0
        DeviceSettings = 1
        Counters = 2
        Analyse = 3
        TherapyCalendar = 4
        TherapyProtocol = 5
        DataAndEvents = 6
        PressureDistribution = 7
        PressureEffects = 8
        CentralApnae = 9
        ObstructiveApnae = 10
        MixedSleepApnae = 11
        ApnaeFrequency = 12
        AirwayConstrictionFrequency = 13
        SnoringDuration = 14
        EventDistribution = 15
        MaxIndex = 15
    End Enum

    ''' <summary>
    ''' Stored in the Tag of each panel in PnlRedMenuLeft and read back by FrmMain_SizeChanged.
    ''' Because it is a Structure, CType on the Tag yields a copy, so a changed Selected flag has to
    ''' be written back into the Tag before it takes effect.
    ''' </summary>
    Private Structure ButtonPropertys

#Region "attribute"
        Private m_isSelected As Boolean
        Private m_FramePointer As MainViews

#End Region

#Region "constructors"
        Public Sub New(ByVal selected As Boolean, ByVal FramePointer As MainViews)
            m_isSelected = selected
            m_FramePointer = FramePointer
        End Sub
#End Region

#Region "properties"
        Public Property Selected() As Boolean
            Get
                Return m_isSelected
            End Get
            Set(ByVal value As Boolean)
                m_isSelected = value
            End Set
        End Property

        Public Property FramePointer() As MainViews
            Get
                Return m_FramePointer
            End Get
            Set(ByVal value As MainViews)
                m_FramePointer = value
            End Set
        End Property

#End Region

    End Structure

#End Region

#Region "declarations"
    ' A delegate type for hooking up change notifications.
    Public Delegate Sub SetStripProgressBarCallback()

    ' A delegate type for hooking up change notifications.
    Private Delegate Sub StatusStripClosingDelegate()

    'friend Controls

#End Region

#Region "helperFunctions"

    ''' <summary>
    ''' Returns the first line of StandardStoragePath.ini in the startup folder. It returns
    ''' String.Empty if the file is missing, Nothing if the file is empty (ReadLine at end of
    ''' stream), and Nothing after a logged exception, because the Catch falls through to the
    ''' default return.
    ''' </summary>
    Private Function getStandardStorageLocation() As String

        Try
            Dim instream As StreamReader
            Dim infile As FileStream
            Dim tmpStr As String
            Dim ResultStr As String
            tmpStr = Application.StartupPath
            ' need a \ at the end of the path?
            If (Not Strings.Right(tmpStr, 1) = "\") Then tmpStr = tmpStr & "\"
            tmpStr &= "StandardStoragePath.ini"

            log.InfoFormat("Try to find a standard storage path in " & _
                            " the appropriate folder: " & tmpStr)

            If (File.Exists(tmpStr)) Then

                'Open the file.
                infile = File.Open(tmpStr, FileMode.Open, FileAccess.Read)
                instream = New StreamReader(infile)

                ' Only the first line counts; any further lines in the file are ignored.
                ResultStr = instream.ReadLine()

                instream.Close()
                infile.Close()

                log.InfoFormat("Standard storage path found: " & ResultStr)
                Return ResultStr
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            log.Error("Error, while tried to get a standard storage location " & _
                      "in method: getStandardStorageLocation" & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the file currently named in SaveFileDlg. When that is not possible, it falls back
    ''' to the Save As handler. Nothing happens without a current device, and saving is refused
    ''' while realtime monitoring runs.
    ''' </summary>
    Private Sub saveExistentFile(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If (devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then
                If (Not devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning) Then
                    ' A file name that no longer exists on disk goes through Save As instead of
                    ' being recreated silently.
                    If (System.IO.File.Exists(SaveFileDlg.FileName)) Then

                        Dim fileinfo As New System.IO.FileInfo(SaveFileDlg.FileName)

                        Dim cdevice As BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
                        ' Online CPAP data may only be written to a .csw file; any other extension
                        ' is routed to Save As.
                        If (cdevice.DataSource Is DeviceGroup.CPAP) And (cdevice.OnlineState = OnlineState.ONLINE) Then
                            If (fileinfo.Extension = ".csw") Then
                                ' The blocks to write are FileID, DeviceID, DeviceParameterData,
                                ' Memory and PatientData, in this order. SaveFile receives them
                                ' together with the full path.
                                Dim idList As New System.Collections.ArrayList
                                idList.Add(FileID)
                                idList.Add(DeviceID)
                                idList.Add(DeviceParameterData)
                                idList.Add(Memory)
                                idList.Add(PatientData)

                                SaveFile(fileinfo.FullName, idList)
                                ' Marks the patient data as saved so later close checks on
                                ' prDeviceHandle see no pending changes.
                                prDeviceHandle.PatDataSave = True
                            Else
                                MnuSaveAs_Click(sender, e)
                            End If
                        ElseIf ((cdevice.DataSource.ID = DeviceGroupId.PDB) Or (cdevice.DataSource.ID = DeviceGroupId.SD_Device)) _
                        And (cdevice.OnlineState = OnlineState.ONLINE) Then
                            If (fileinfo.Extension = ".csa") Then
                                ' Failure is reported by the Boolean return rather than by an
                                ' exception, so it is logged and shown here. The Catch block below
                                ' covers thrown errors.
                                If Not (m_deviceFileData.SaveSDArchiveInformation(fileinfo.FullName)) Then
                                    log.ErrorFormat("error while saving SD-Data-Archive in deviceDataClass.SaveSDPatientInformation ", "FrmMain.vb")
                                    MsgBox(ResourceTools.getResourceString(PRFrmMain.IniLng, 64, "Fehler beim speichern"), MsgBoxStyle.Critical)
                                End If
                            Else
                                MnuSaveAs_Click(sender, e)
                            End If
                        Else
                            MnuSaveAs_Click(sender, e)
                        End If

                    Else
                        MnuSaveAs_Click(sender, e)
                    End If
                Else
                    MsgBox(ResourceTools.getResourceString(PRFrmMain.IniLng, 58, "Das Echtzeit-Monitoring kann nicht gespeichert werden."), MsgBoxStyle.Critical)
                End If
            End If
        Catch ex As Exception
            log.Error("error, while tried to overwrite an existing File", ex)
            MsgBox(ResourceTools.getResourceString(PRFrmMain.IniLng, 64, "Fehler beim speichern"), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the parameter view only when a device is connected and online and prDeviceHandle
    ''' exists; in every other case it does nothing.
    ''' </summary>
    Private Sub showParameterPopup()
        Try
            If (Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                If (devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE) Then
                    If prDeviceHandle IsNot Nothing Then
                        prDeviceHandle.showParameterView()
                    End If
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: ToolStripBtnPara_Click, " + ex.ToString, "FrmMain.vb")
        End Try
    End Sub
    ''' <summary>
    ''' Check if the serialnumber or the mode has changed, and set it if it is necessary
    ''' </summary>
    ''' <param name="SerialnumberWasChanged">was the serialnumber in the corresponding Radio button changed</param>
    ''' <param name="ModusWasChanged">was the modus in the corresponding Radio button changed</param>
    ''' <remarks></remarks>
    Public Sub updateCurrentDeviceData(ByVal SerialnumberWasChanged As Boolean, ByVal ModusWasChanged As Boolean)
        ' Has no null checks, so CurrentDevice and prDeviceHandle must already be set. The serial
        ' is rebuilt from the device parameter, and the caption is refreshed because it shows the
        ' serial.
        If SerialnumberWasChanged Then
            devicelog.DeviceModel.getInstance().CurrentDevice.SerialNumber = New SerialNumber(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value)
            UpdateMainCaption()
        End If
        If ModusWasChanged Then
            ' Convert.ToByte throws OverflowException for a mode value outside 0 to 255.
            devicelog.DeviceModel.getInstance().CurrentDevice.selectedMode = Convert.ToByte(prDeviceHandle.DevicePara(ParaNames.Mode).Value)
        End If
    End Sub

    ''' <summary>
    ''' Update the caption of the Mainform
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateMainCaption()
        Try
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                ' The title changes only while the device is online. When offline, or with no
                ' device, the previous title stays.
                If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                    If devicelog.DeviceModel.getInstance().CurrentDevice.SerialNumber IsNot Nothing Then
                        ' An empty serial or the value "ZZA9900001" gives the plain program name.
                        ' Any other serial is appended, so "ABC123" gives ProgName & " - ABC123".
                        If devicelog.DeviceModel.getInstance().CurrentDevice.SerialNumber.ToString = String.Empty Or _
                           devicelog.DeviceModel.getInstance().CurrentDevice.SerialNumber.ToString = "ZZA9900001" Then
                            Me.Text = ProgName
                        Else
                            Me.Text = ProgName + " - " + devicelog.DeviceModel.getInstance().CurrentDevice.SerialNumber.ToString
                        End If
                    Else
                        Me.Text = ProgName
                    End If
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: UpdateMainCaption " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Eventhandler"

    ''' <summary>
    ''' The selected menu index is captured before designLeftPanelMainMenu runs. Afterwards
    ''' changeButtonState is applied to the panel at the same position, so the highlight is restored
    ''' after the redesign.
    ''' </summary>
    Private Sub FrmMain_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim buttonPropertys As ButtonPropertys
        Dim selectedIndex As Integer = -1
        Dim i As Integer

        ' left Panel redesignen
        ' find selected button
        For i = 0 To PnlRedMenuLeft.Controls.Count - 1 Step 1
            ' A panel whose Tag holds Nothing gives a default structure with Selected False, so it
            ' is simply skipped.
            buttonPropertys = CType(PnlRedMenuLeft.Controls.Item(i).Tag, ButtonPropertys)

            If buttonPropertys.Selected Then
                selectedIndex = i
                Exit For
            End If
        Next


        designLeftPanelMainMenu()

        ' calc the distance from the left to center the label
        LblDeviceName.Left = CInt((PnlTop.Width - LblDeviceName.Width) / 2)

        'Button unten,links positionieren
        If selectedIndex <> -1 Then
            changeButtonState(CType(PnlRedMenuLeft.Controls.Item(selectedIndex), Panel))

        End If
    End Sub

#End Region

#Region "Unhandled Exception Handling"

    ''' <summary>
    ''' Handler for AppDomain-level unhandled exceptions. It logs the message and stack, then tries
    ''' to close the serial port. Errors from the close are swallowed so the handler itself never
    ''' throws.
    ''' </summary>
    Private Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim exception As System.Exception = CType(e.ExceptionObject, System.Exception)

        log.ErrorFormat("unhandled exception, err: {0}, stack: {1}", exception.Message, exception.StackTrace)

        Try
            If devicelog.DeviceModel.getInstance().PortCommunication IsNot Nothing Then
                devicelog.DeviceModel.getInstance().PortCommunication.close()
            End If
        Catch ex As Exception
        End Try
    End Sub 'OnUnhandledException


    ''' <summary>
    ''' Same cleanup as OnUnhandledException, but for exceptions raised on a Windows Forms thread.
    ''' </summary>
    Private Sub OnThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)

        log.ErrorFormat("unhandled exception, err: {0}, stack: {1}", e.Exception.Message, e.Exception.StackTrace)
        Try
            If devicelog.DeviceModel.getInstance().PortCommunication IsNot Nothing Then
                devicelog.DeviceModel.getInstance().PortCommunication.close()
            End If
        Catch ex As Exception
        End Try
    End Sub 'OnThreadException

#End Region


#Region "Freigabe"

    ''' <summary>
    ''' With an online device it opens the parameter popup. When offline, a Yes answer starts the
    ''' device search through PRFrmMain. Without a device the click is ignored.
    ''' </summary>
    Private Sub MnuParaPopup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuParaPopup.Click
        If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
            If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                openParaPopup()
            Else
                ' The prompt text joins two localized lines by index.
                If MsgBox(PRFrmMain.IniLng(7) + vbCrLf + PRFrmMain.IniLng(25), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(sender, e)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Public Method"
    'If the user want to open or close a patientmodule this sub check if the
    'communication can be closed or a realtime monitoring shouldn't is running and 
    'try to close it.
    Public Function CheckPermissionToCloseAndClose() As Boolean
        ' Returns True only if everything was closed and reset. Each early Exit Function returns
        ' False.
        Dim bRes As Boolean = False
        Dim portEngaged As Boolean = False
        Try
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                ' Closing is refused while realtime monitoring is running, and the user is told
                ' why.
                If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                    MsgBox(ResourceTools.getResourceString(PRFrmMain.DataLng, 23, "Please conclude the transmitting of the real time monitoring first."), MsgBoxStyle.Critical)
                    Exit Function
                Else
                    If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                        ' The port is engaged while IsAllChangesSaved is asked. If changes are not
                        ' saved, the port is released and the close is cancelled.
                        devicelog.DeviceModel.getInstance().PortCommunication.engageCurPort()
                        portEngaged = True
                        If prDeviceHandle.IsAllChangesSaved = False Then
                            devicelog.DeviceModel.getInstance().PortCommunication.disengageCurPort()
                            Exit Function
                        End If
                        ' Cleared so that an exception in CloseAndFreeAll or later does not
                        ' disengage the port again in the Catch.
                        portEngaged = False
                    End If
                End If
            End If
            CloseAndFreeAll()
            ' The times-counter timer is stopped before ReSetValues clears the form state.
            If prFrmTimesCounters IsNot Nothing Then prFrmTimesCounters.TimerNow.Enabled = False
            ReSetValues()
            bRes = True
        Catch ex As Exception
            log.Error("error, while closing and checking before Device Search", ex)
            If portEngaged Then devicelog.DeviceModel.getInstance().PortCommunication.disengageCurPort()
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Triggert das Event ProgressViewSetDelegate zum Initialisieren des ProgressView.
    ''' </summary>
    ''' <param name="ProgressViewCaption">Der Hauptstatustext.</param>
    ''' <param name="ProgressViewComment">Der Unterstatustext.</param>
    ''' <param name="MaxProgressValue">Der maximale Status-Wert.</param>
    ''' <param name="BtnCancelText">Der zu übergebende Text für den Abbruch Button</param>
    ''' <param name="ShowCancelButton">Sichtbarer Zustand des Abbruch Button</param>
    ''' <remarks>Es darf nur eine der Triggermethoden ausgeführt werden. Eine alleinige Ausführung genügt nicht!</remarks>
    Public Sub TryToInitProgressView(ByVal ProgressViewCaption As String, _
                                     ByVal ProgressViewComment As String, _
                                     ByVal MaxProgressValue As Integer, _
                                     ByVal BtnCancelText As String, _
                                     ByVal ShowCancelButton As Boolean)
        ' Each TryTo method only raises an event. If no handler is subscribed, RaiseEvent does
        ' nothing and no error occurs.
        RaiseEvent SetProgressView(ProgressViewCaption, ProgressViewComment, MaxProgressValue, BtnCancelText, ShowCancelButton)
    End Sub

    ''' <summary>
    ''' Triggert das Event ProgressViewShowDelegate zum Anzeigen des ProgressView.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TryToShowProgressView()
        RaiseEvent ShowProgressView()
    End Sub

    ''' <summary>
    ''' Triggert das Event ProgressViewClosingDelegate zum Schließen des ProgressView.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TryToCloseProgressView()
        RaiseEvent CloseProgressView()
    End Sub

    ''' <summary>
    ''' Triggert das Event ProgressViewRaiseToMaxDelegate zum Setzen des Statuswertes auf den Maximalwert.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TryToRaiseProgressbarToMax()
        RaiseEvent RaiseProgressBarToMax()
    End Sub

    ''' <summary>
    ''' Triggert das Event ProgressViewCommentChangingDelegate zum Ändern des Unterstatustextes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TryToChangeProgressViewComment(ByVal comment As String)
        RaiseEvent ChangeProgressViewComment(comment)
    End Sub


    ''' <summary>
    ''' Refreshes the device state after a parameter change. Non-CI devices request realtime data;
    ''' CI devices have all parameters read and pushed into the RegularRequester.
    ''' </summary>
    Public Sub catchParameterChangedStatus()
        Try
            log.Info("Read out realtimedata to catch parameter changed status of the device.")

            If (Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                If (Not devicelog.DeviceModel.getInstance().CurrentDevice.IsCIProtocoll) Then
                    devicelog.DeviceModel.getInstance().PortCommunication.getRealtimeData()
                Else
                    ' Blocks the calling thread for 2 seconds before the CI parameter read.
                    System.Threading.Thread.Sleep(2000)
                    Dim CIPara As Byte() = devicelog.DeviceModel.getInstance().PortCommunication.getAllParameterCI()
                    ' A Nothing result from the CI read is skipped, so the requester keeps its
                    ' previous data.
                    If Not CIPara Is Nothing Then
                        Dim tmpParameters As New CIParameter(CIPara)
                        devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.updateEzmData(tmpParameters)
                    End If
                End If
            End If
        Catch ex As Exception
            log.Error("error in Method catchParameterChangedStatus", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a calibration is running, after showing a two-line message. The caller
    ''' should then abort the action. It returns False (the Boolean default) when no calibration
    ''' runs, when there is no device, or after a logged exception.
    ''' </summary>
    Public Function checkCalibrationAndShowMessage() As Boolean
        Try
            If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                If DeviceModel.getInstance().CurrentDevice.IsCalibrationRunning Then
                    Dim caption As String = ResourceTools.getResourceString(IniLng, 86, "This action is currently not possible.")
                    Dim message As String = ResourceTools.getResourceString(IniLng, 87, "The calibration is running.")
                    MsgBox(caption & Environment.NewLine & message)
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Method checkCalibration " + ex.ToString, ex.StackTrace)
        End Try
    End Function

#End Region

End Class
