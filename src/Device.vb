Option Strict Off
Option Explicit On

Imports log4net

''' <summary>
''' Base class of all device families (AutoCPAP, BiLevel, MonoLevel, VetT2, FlexTREND1700 and their
''' leaves). Holds the parameter and patient tables shared by the views, the progress and view
''' events, and the members the families override or call.
''' </summary>
Public MustInherit Class Device

    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#Region "Types"

    ''' <summary>
    ''' One entry of the parameter table (DevicePara) or the patient table (PatientPara).
    ''' Value and Saved hold device steps; shown value = Value / Convert (+ ConvertAdd) and Unit.
    ''' </summary>
    Public Structure Parameter
        Public Name As String
        Public DataTyp As DataTypes
        Public Min As Integer
        Public Max As Integer
        Public VStep As Integer
        Public Convert As Integer
        Public ConvertAdd As Integer
        Public Def As Object
        Public Unit As String
        Public Mode As String
        Public Changed As Integer
        Public Saved As Object
        Public Value As Object
        Public Form As Integer
        Public Factory As Boolean
        Public Corrected As Boolean

        ''' <summary>
        ''' The selectable values Min to Max in steps of VStep, each shown as value / Convert
        ''' (plus ConvertAdd when withAddConvert is True) followed by the unit.
        ''' </summary>
        Public Function getAvailableValues(ByVal withAddConvert As Boolean) As IList
            Dim list As New ArrayList
            Dim lStep As Integer = VStep
            Dim lConvert As Double = Convert

            If lStep <= 0 Then lStep = 1
            If lConvert = 0 Then lConvert = 1

            Dim i As Integer = Min
            Do While i <= Max
                Dim shown As Double = i / lConvert
                If withAddConvert Then shown = shown + ConvertAdd
                Dim text As String = CStr(shown)
                If Unit IsNot Nothing AndAlso Unit <> String.Empty Then
                    text = text & " " & Unit
                End If
                list.Add(New devicedef.Value_NameEntry(i, text))
                If i > Integer.MaxValue - lStep Then Exit Do
                i = i + lStep
            Loop
            Return list
        End Function
    End Structure

    Public Enum DataTypes
        Int = 0
        Str = 1
        Bool = 2
    End Enum

    Public Enum ParaChangedState
        NotChanged = 0
        Changed = 1
    End Enum

    ''' <summary>
    ''' Service levels, compared with Deklarationen.ServiceMode (0 user, 1 service, 2 internal).
    ''' Names of the same numbers in the twin code: AutoCPAP.vb NONE/CONTROLLER/PHTController as
    ''' PointCPAP.DesignViewTimesCounters.vb Intro/Extern/Internal, MELODY2.DesignViewTimesCounters.vb
    ''' and Viva2.TimesCountersView.vb Factory/Service/Manufacturer.
    ''' VetT2 has its own levels (VetT2.ServiceModes).
    ''' </summary>
    Public Enum ServiceModes
        NONE = 0
        CONTROLLER = 1
        PHTController = 2
        Factory = 0
        Service = 1
        Manufacturer = 2
    End Enum

    ''' <summary>
    ''' Same numbers as devicedef.DeviceMode CPAP/APAP/FPAP and DevicePara(Mode).Value.
    ''' </summary>
    Public Enum AutoCPAPModes
        CPAP = 0
        APAP = 1
        Flex = 2
    End Enum

    ''' <summary>
    ''' Index into FrmEndcheck.EndcheckOptions.
    ''' </summary>
    Public Enum EndcheckSteps
        Para = 0
        Memory = 1
        TimeCounters = 2
        Language = 3
        SerialNumber = 4
        IntroText = 5
    End Enum

    ''' <summary>
    ''' Patient table index (saveParaChanges gets it as index - 256), joined with
    ''' Deklarationen.PatientNames; the last two have no field in the patient table.
    ''' </summary>
    Public Enum PatientParaNames
        PatientID = Deklarationen.PatientNames.ID
        DateOfBirth = Deklarationen.PatientNames.Birthday
        Weight = Deklarationen.PatientNames.Weight
        Height = Deklarationen.PatientNames.Height
        PatientYear = 16
        CragePercentage = 17
    End Enum

    Public Delegate Sub SetProgressCaptionDelegate(ByVal Caption As String)

#End Region

#Region "Shared tables and fields"

    ''' <summary>Settings table, index ParaNames.X (ParaNameCollection).</summary>
    Public Shared DevicePara() As Parameter
    ''' <summary>Patient table, index Deklarationen.PatientNames.</summary>
    Public Shared PatientPara() As Parameter
    Public Shared RealTimeData(,) As Object
    Public Shared Days(,) As Object
    Public Shared DaysUsage(,) As Object

    Public PrSWVersion As Single
    Public PrDeviceName As String
    Public PrSerialNumber As String
    Public PatDataSave As Boolean
    Public Bound As Integer
    Public ShowAll As Boolean
    Public ParaSendAdress As Integer
    Public LastTimeFrameIndex As Integer

    ''' <summary>
    ''' Blower running, as the regular data requester last saw it on the current device.
    ''' </summary>
    Public Property PrBlowerState() As Boolean
        Get
            Dim current As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
            If current Is Nothing Then Return False
            Return current.IsBlowerRunning
        End Get
        Set(ByVal value As Boolean)
            Dim current As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
            If current IsNot Nothing Then current.IsBlowerRunning = value
        End Set
    End Property

#End Region

#Region "Construction"

    ''' <summary>
    ''' Takes name, serial number and software version of the current device (CreateDevice sets
    ''' it before the device class is built).
    ''' </summary>
    Protected Sub New()
        Dim current As devicedef.BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
        If current IsNot Nothing Then
            PrDeviceName = current.DeviceName
            If current.SerialNumber IsNot Nothing Then PrSerialNumber = current.SerialNumber.ToString
            PrSWVersion = current.SoftwareVersion
        End If
    End Sub

#End Region

#Region "Events"

    Public Event RaiseProgressBar()
    Public Event SetProgressComment(ByVal Comment As String)
    Public Event SetProgressCaption As SetProgressCaptionDelegate
    Public Event ChangeView(ByVal selectedView As MainViews)
    Public Shared Event ParameterChanged(ByVal parameter As Parameter)

#End Region

#Region "Progress and view helpers"

    Protected Sub ChangeProgressComment(ByVal text As String)
        RaiseEvent SetProgressComment(text)
    End Sub

    Protected Sub ChangeProgressCaption(ByVal text As String)
        RaiseEvent SetProgressCaption(text)
    End Sub

    Protected Sub TryToRaiseProgressBar()
        RaiseEvent RaiseProgressBar()
    End Sub

    Protected Sub SelectView(ByVal view As MainViews)
        RaiseEvent ChangeView(view)
    End Sub

    ''' <summary>
    ''' Tells the listeners (the parameter popup, the VET views) that a parameter got a new value.
    ''' </summary>
    Protected Shared Sub RaiseParameterChanged(ByVal parameter As Parameter)
        RaiseEvent ParameterChanged(parameter)
    End Sub

    ''' <summary>
    ''' The device's code for one character of a text sent to it: umlauts and sharp s go out in the
    ''' codes that reading maps back to them (132, 142, 129, 154, 148, 153, 224), any other character
    ''' as it is. An empty string throws in Asc, as a text shorter than its field does.
    ''' </summary>
    Protected Shared Function DeviceTextCode(ByVal character As String) As Integer
        Select Case character
            Case Chr(228) : Return 132
            Case Chr(196) : Return 142
            Case Chr(252) : Return 129
            Case Chr(220) : Return 154
            Case Chr(246) : Return 148
            Case Chr(214) : Return 153
            Case Chr(223) : Return 224
            Case Else : Return Asc(character)
        End Select
    End Function

#End Region

#Region "Overridable members"

    ''' <summary>
    ''' Common setup of the parameter popup, done first by every family: the button captions, all
    ''' parameter rows hidden (each family shows its own rows), and the popup joined to the
    ''' ParameterChanged event.
    ''' </summary>
    Public Overridable Sub DesignView(ByVal Frm As FrmParameterPopup)
        Try
            RemoveHandler ParameterChanged, AddressOf Frm.OnParameterChanged
            AddHandler ParameterChanged, AddressOf Frm.OnParameterChanged

            For Each row As FrmParameterPopup.ParameterCtrlNames In [Enum].GetValues(GetType(FrmParameterPopup.ParameterCtrlNames))
                Frm.setParameterVisible(row, False)
            Next

            Frm.BtnSend.Text = PRFrmMain.DeviceLng(31)
            Frm.BtnReset.Text = PRFrmMain.DeviceLng(30)
            Frm.BtnBlower.Text = PRFrmMain.PatLng(30) & PRFrmMain.DeviceLng(20)
        Catch ex As Exception
            log.Error("error in Method DesignView(FrmParameterPopup)", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Designs the settings view once: the family fills its controls from DevicePara
    ''' (WriteValuesOfView), then the view takes user changes.
    ''' </summary>
    Public Overridable Sub DesignView(ByVal Frm As FrmSettings)
        Frm.IsInitialized = False
        Try
            WriteValuesOfView(Frm)
        Catch ex As Exception
            log.Error("error in Method DesignView(FrmSettings)", ex)
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Creates the views of the device: patient, settings, times and counters and the parameter
    ''' popup. Views of an earlier device are released first.
    ''' </summary>
    Public Overridable Function CreateViews() As Object
        Try
            If prFrmPatient IsNot Nothing AndAlso Not prFrmPatient.IsDisposed Then prFrmPatient.Dispose()
            prFrmPatient = New FrmPatient()

            If prFrmSettings IsNot Nothing AndAlso Not prFrmSettings.IsDisposed Then prFrmSettings.Dispose()
            prFrmSettings = New FrmSettings()

            If prFrmTimesCounters IsNot Nothing AndAlso Not prFrmTimesCounters.IsDisposed Then prFrmTimesCounters.Dispose()
            prFrmTimesCounters = New FrmTimesCounters()

            If prFrmParameterPopup IsNot Nothing Then
                RemoveHandler ParameterChanged, AddressOf prFrmParameterPopup.OnParameterChanged
                If Not prFrmParameterPopup.IsDisposed Then prFrmParameterPopup.Dispose()
            End If
            prFrmParameterPopup = New FrmParameterPopup()
            Return True
        Catch ex As Exception
            log.Error("error in Method CreateViews", ex)
        End Try
        Return False
    End Function

    Public Overridable Sub DefViewIndex()
        ViewPatient = 0
        ViewSettings = 1
        ViewTherapy = 2
        ViewDataEvents = 3
        ViewTimesCounters = 4
    End Sub

    ''' <summary>
    ''' Reads the parameter block of the device into DevicePara; each family reads its own block.
    ''' </summary>
    Public Overridable Function ReadParameters() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Sizes of the sequences of a write command (RCI WriteData); each family has its own blocks.
    ''' </summary>
    Public Overridable Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills ParaSend with the empty patient record (all "unchanged" bytes); family specific.
    ''' </summary>
    Public Overridable Function IniPatientSend() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the changed patient values into ParaSend; family specific.
    ''' </summary>
    Public Overridable Function WritePatientSend() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes a patient record into PatientPara; family specific.
    ''' </summary>
    Public Overridable Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData() As Byte)
    End Sub

    ''' <summary>
    ''' Text of the current mode for the views.
    ''' </summary>
    Protected Overridable Function getModeLabel() As String
        Dim mode As devicedef.DeviceMode = devicedef.DeviceMode.getMode(CInt(DevicePara(ParaNames.Mode).Value))
        If mode Is Nothing Then Return String.Empty
        Return mode.DisplayValue
    End Function

    ''' <summary>
    ''' Shows the settings view's boxes and buttons (scrolled where the window is smaller) and
    ''' designs the parameter popup, whose rows the settings rows of the same name take
    ''' (setParameterVisible, mirrorPopupLists).
    ''' </summary>
    Protected Sub showSettingsBoxes(ByVal Frm As FrmSettings)
        For Each box As Control In New Control() {Frm.PnlTherapy, Frm.PnlPressure, Frm.PnlSoftstart, Frm.PnlMaskAlarm, Frm.PnlDevice, Frm.PnlAccuracy, Frm.BtnSend, Frm.BtnReset}
            box.Visible = True
        Next
        Frm.AutoScroll = True
        DesignView(prFrmParameterPopup)
        mirrorPopupLists(prFrmParameterPopup)
    End Sub

    ''' <summary>
    ''' Writes the parameter values into the settings view of the families that have no own
    ''' (AutoCPAP, VetT2, ...): its boxes and buttons are shown (scrolled where the window is
    ''' smaller), the parameter popup is designed and the settings rows of the same name take its
    ''' rows (setParameterVisible, mirrorPopupLists), the family's changeAllPressureUnits fills the
    ''' pressure lists the popup lacks, and the other lists take their parameter's values (Min to
    ''' Max by VStep, as the settings handlers count them). PnlGraphic stays hidden: no family
    ''' draws its canvas.
    ''' </summary>
    Public Overridable Function WriteValuesOfView(ByVal Frm As FrmSettings) As Object
        Dim wasInitialized As Boolean = Frm.IsInitialized
        Try
            showSettingsBoxes(Frm)
            Frm.IsInitialized = False
            Dim handle As Object = Me
            handle.changeAllPressureUnits()
            gui.ViewUtils.initializeLanguageCombo(Frm.CboLanguage, getExistingLanguagesList())
            gui.ViewUtils.initParameterControl(Frm.CboSTime, DevicePara(ParaNames.SoftStartTime))
            gui.ViewUtils.initParameterControl(Frm.CboMaskTest, DevicePara(ParaNames.MaskTestTime))
            gui.ViewUtils.initParameterControl(Frm.CboDelay, DevicePara(ParaNames.AutoTime))
            gui.ViewUtils.initParameterControl(Frm.CboAlarmDelay, DevicePara(ParaNames.MaskAlarmTime))
            ' The rows the popup lacks take their parameter's list (with the texts Off/On of
            ' BtnAutomatic_Click, basic/advanced and the units) and value, each shown where the
            ' device has its parameter (index not -1) and the family sends it: the AutoCPAP family
            ' its menu type, the VetT2 family unit, brightness (LCD), ramp, heating level, mask type
            ' and breath status (its menu type list saves the unit, CboMenuType_SelectedIndexChanged).
            Dim onOff As String() = {PRFrmMain.DeviceLng(19), PRFrmMain.DeviceLng(18)}
            Dim vet As Boolean = TypeOf Me Is VetT2
            For Each row As Object() In New Object()() {New Object() {Frm.CboAutomatic, ParaNames.AutoState, True, onOff}, New Object() {Frm.CboMaskAlertOnOff, ParaNames.MaskAlarmState, True, onOff}, _
                    New Object() {Frm.CboMenuType, ParaNames.MenuType, TypeOf Me Is AutoCPAP, New String() {PRFrmMain.DeviceLng(34), PRFrmMain.DeviceLng(35)}}, _
                    New Object() {Frm.CboUnit, ParaNames.PressureUnit, vet, New String() {gui.ViewUtils.getUnitString(0), gui.ViewUtils.getUnitString(1), gui.ViewUtils.getUnitString(2)}}, New Object() {Frm.CboHeating, ParaNames.LCD, vet, New String() {}}, _
                    New Object() {Frm.CboRampP, ParaNames.RampAtPressureChange, vet, New String() {}}, New Object() {Frm.CboHeatingStep, ParaNames.HeatingStep, vet, New String() {}}, _
                    New Object() {Frm.CboMaskType, ParaNames.MaskType, vet, New String() {}}, New Object() {Frm.CboAZV, ParaNames.AZV, vet, New String() {}}}
                Dim shown As Boolean = row(2) AndAlso row(1) <> -1
                row(0).Parent.Visible = shown
                If shown Then
                    Dim values As IList = DevicePara(row(1)).getAvailableValues(False)
                    For i As Integer = 0 To Math.Min(values.Count, row(3).Length) - 1
                        values(i) = New devicedef.Value_NameEntry(values(i).Value, row(3)(i))
                    Next
                    gui.ViewUtils.initParameterControl(row(0), DevicePara(row(1)), values)
                    gui.ViewUtils.colorControl(row(0), row(1))
                End If
            Next
            ' The intro text in the two lines of 16 characters TxtIntro1_TextChanged joins, and the
            ' intro list with its own text chosen (CboIntroText_SelectedIndexChanged).
            Frm.TxtIntro1.Text = RTrim(Left(CStr(DevicePara(ParaNames.IntroText).Value), 16))
            Frm.TxtIntro2.Text = RTrim(Mid(CStr(DevicePara(ParaNames.IntroText).Value), 17, 16))
            Frm.CboIntroText.Items.Clear()
            For i As Integer = 1 To 18
                Frm.CboIntroText.Items.Add("Intro" & i)
            Next
            Frm.CboIntroText.Items.Add(PRFrmMain.DeviceLng(32))
            Frm.CboIntroText.SelectedIndex = 18
            Frm.ChkPINActive.Checked = (DevicePara(ParaNames.PinState).Value = 1)
            Frm.TxtPINCode.Text = CStr(DevicePara(ParaNames.PinCode).Value)
            ' The texts BtnAutomatic_Click gives for automatic start on (1) and off (0).
            Frm.LblAutomaticValue.Text = PRFrmMain.DeviceLng(19 - DevicePara(ParaNames.AutoState).Value)
            Frm.BtnAutomatic.Text = PRFrmMain.DeviceLng(18 + DevicePara(ParaNames.AutoState).Value)
            ' Red where a value is not yet sent, as the popup colours its rows (mirrorPopupLists);
            ' the soft start pressure is the mode's (CboSPress_SelectedIndexChanged).
            Dim softPress As Integer = ParaNames.SoftPressBIPAP
            If DevicePara(ParaNames.Mode).Value < 3 Then softPress = New Integer() {ParaNames.SoftPressCPAP, ParaNames.SoftPressAPAP, ParaNames.SoftPressFlex}(CInt(DevicePara(ParaNames.Mode).Value))
            For Each row As Object() In New Object()() {New Object() {Frm.CboLanguage, ParaNames.Language}, New Object() {Frm.CboSTime, ParaNames.SoftStartTime}, _
                    New Object() {Frm.CboMaskTest, ParaNames.MaskTestTime}, New Object() {Frm.CboDelay, ParaNames.AutoTime}, New Object() {Frm.LblAutomaticValue, ParaNames.AutoState}, _
                    New Object() {Frm.CboMaskAlertOnOff, ParaNames.MaskAlarmState}, New Object() {Frm.CboAlarmDelay, ParaNames.MaskAlarmTime}, New Object() {Frm.CboThreshold, ParaNames.AutoPress}, _
                    New Object() {Frm.CboAccuracy, ParaNames.AutoPress2}, New Object() {Frm.CboPressDiff, ParaNames.MaskAlarmPress}, New Object() {Frm.TxtPINCode, ParaNames.PinCode}, New Object() {Frm.ChkPINActive, ParaNames.PinState}, _
                    New Object() {Frm.CboSPress, softPress}, New Object() {Frm.TxtIntro1, ParaNames.IntroText}, New Object() {Frm.TxtIntro2, ParaNames.IntroText}}
                gui.ViewUtils.colorControl(row(0), row(1))
            Next
        Catch ex As Exception
            log.Error("error in Method WriteValuesOfView(FrmSettings)", ex)
        End Try
        Frm.IsInitialized = wasInitialized
        Frm.PnlGraphic.Invalidate()
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the patient table PatientPara, index Deklarationen.PatientNames: the texts of the
    ''' patient record (with their lengths in characters as Max), sex (1 male, 2 female), birthday
    ''' (day + month * 256 + year * 65536), weight in 0.1 kg, height in cm and blood pressure in
    ''' mmHg; 0 or an empty text stands for "not set".
    ''' </summary>
    Public Overridable Sub DefStructPatient()
        Dim count As Integer = [Enum].GetValues(GetType(Deklarationen.PatientNames)).Length
        ReDim PatientPara(count - 1)

        For Each index As Deklarationen.PatientNames In [Enum].GetValues(GetType(Deklarationen.PatientNames))
            PatientPara(index).Name = index.ToString()
            PatientPara(index).Min = 0
            PatientPara(index).VStep = 1
            PatientPara(index).Convert = 1
            PatientPara(index).ConvertAdd = 0
            PatientPara(index).Unit = ""
            PatientPara(index).Mode = "All"
            PatientPara(index).Changed = ParaChangedState.NotChanged
            PatientPara(index).Form = 0
            PatientPara(index).Factory = False
            PatientPara(index).Corrected = False

            Select Case index
                Case Deklarationen.PatientNames.Sex
                    PatientPara(index).DataTyp = DataTypes.Int
                    PatientPara(index).Max = 2
                    PatientPara(index).Def = 0
                Case Deklarationen.PatientNames.Birthday
                    PatientPara(index).DataTyp = DataTypes.Int
                    PatientPara(index).Max = 9999 * 65536 + 12 * 256 + 31
                    PatientPara(index).Def = 0
                Case Deklarationen.PatientNames.Weight
                    PatientPara(index).DataTyp = DataTypes.Int
                    PatientPara(index).Max = 65534
                    PatientPara(index).Convert = 10
                    PatientPara(index).Unit = "kg"
                    PatientPara(index).Def = 0
                Case Deklarationen.PatientNames.Height
                    PatientPara(index).DataTyp = DataTypes.Int
                    PatientPara(index).Max = 254
                    PatientPara(index).Unit = "cm"
                    PatientPara(index).Def = 0
                Case Deklarationen.PatientNames.BPsys, Deklarationen.PatientNames.BPdias
                    PatientPara(index).DataTyp = DataTypes.Int
                    PatientPara(index).Max = 999
                    PatientPara(index).Unit = "mmHg"
                    PatientPara(index).Def = 0
                Case Deklarationen.PatientNames.Zip
                    PatientPara(index).DataTyp = DataTypes.Str
                    PatientPara(index).Max = 16
                    PatientPara(index).Def = ""
                Case Deklarationen.PatientNames.Comment
                    PatientPara(index).DataTyp = DataTypes.Str
                    PatientPara(index).Max = 1024
                    PatientPara(index).Def = ""
                Case Else
                    PatientPara(index).DataTyp = DataTypes.Str
                    PatientPara(index).Max = 32
                    PatientPara(index).Def = ""
            End Select

            PatientPara(index).Saved = PatientPara(index).Def
            PatientPara(index).Value = PatientPara(index).Def
        Next
    End Sub

#End Region

#Region "Device communication"

    ''' <summary>
    ''' Reads the identity of the connected device again (after a serial number or firmware
    ''' change) and takes its serial number and software version.
    ''' </summary>
    Public Function identifyDevice() As devicedef.BreathDevice
        Dim identity As devicedef.BreathDevice = Nothing
        Try
            Dim model As devicelog.DeviceModel = devicelog.DeviceModel.getInstance()
            If model.CurrentDevice Is Nothing Then Return Nothing

            If model.CurrentDevice.IsCIProtocoll Then
                identity = model.PortCommunication.getCiDevice()
            Else
                identity = model.PortCommunication.identifyRCIDevice()
            End If

            If identity IsNot Nothing Then
                model.CurrentDevice.SerialNumber = identity.SerialNumber
                model.CurrentDevice.SoftwareVersion = identity.SoftwareVersion
                If identity.SerialNumber IsNot Nothing Then PrSerialNumber = identity.SerialNumber.ToString
                PrSWVersion = identity.SoftwareVersion
                PRFrmMain.UpdateMainCaption()
            End If
        Catch ex As Exception
            log.Error("error in Method identifyDevice", ex)
        End Try
        Return identity
    End Function

    ''' <summary>
    ''' Reads the realtime data of an RCI device into Deklarationen.CurrentValues.
    ''' </summary>
    Public Function GetRealtimeDataRCI() As Boolean
        Try
            Dim data As Byte() = devicelog.DeviceModel.getInstance().PortCommunication.getRealtimeData()
            If data IsNot Nothing Then
                CurrentValues = data
                Return True
            End If
        Catch ex As Exception
            log.Error("error in Method GetRealtimeDataRCI", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the parameter block of a CI device, which carries its current state, into
    ''' Deklarationen.CurrentValues.
    ''' </summary>
    Public Function GetRealtimeDataCI() As Boolean
        Try
            Dim data As Byte() = devicelog.DeviceModel.getInstance().PortCommunication.getAllParameterCI()
            If data IsNot Nothing Then
                CurrentValues = data
                Return True
            End If
        Catch ex As Exception
            log.Error("error in Method GetRealtimeDataCI", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Menu byte of the RCI parameter block (RCIParameterDefinition.MenuActive): bit 7 set means
    ''' the menu is blocked (MenuTypeChangeBlocked, "Disable Complete Menu" of the parameter change
    ''' log, APC_Entry.vb), bits 0-6 hold the menu type (MenuType).
    ''' </summary>
    Private Const MENU_BLOCKED_BIT As Integer = &H80

    ''' <summary>
    ''' CI parameter block: byte of MenuTypeChangeBlocked as read (between Trigger, byte 41, and
    ''' DelayTime, byte 44); the send block starts at read byte 16 (ParaSend(j) = read byte j + 16).
    ''' </summary>
    Private Const CI_MENU_BLOCKED_READ_INDEX As Integer = 43
    Private Const CI_SEND_OFFSET As Integer = 16

    ''' <summary>
    ''' Writes MenuType or MenuTypeChangeBlocked into the menu byte of an RCI send block. The whole
    ''' byte is built from both parameters, so either call leaves the byte consistent.
    ''' </summary>
    Public Sub saveRCIParameter(ByVal paraIndex As Integer, ByVal paraSend() As Byte)
        Try
            If paraIndex <> ParaNames.MenuType And paraIndex <> ParaNames.MenuTypeChangeBlocked Then Exit Sub
            Dim pos As Integer = devicedef.RCIParameterDefinition.MenuActive.DataIndex
            If paraSend Is Nothing OrElse UBound(paraSend) < pos Then Exit Sub

            Dim menuByte As Integer = CInt(DevicePara(ParaNames.MenuType).Value) And (MENU_BLOCKED_BIT - 1)
            If CBool(DevicePara(ParaNames.MenuTypeChangeBlocked).Value) Then menuByte = menuByte Or MENU_BLOCKED_BIT
            paraSend(pos) = CByte(menuByte)
        Catch ex As Exception
            log.Error("error in Method saveRCIParameter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes MenuType or MenuTypeChangeBlocked from the menu byte of an RCI parameter block. An
    ''' unwritten byte (&amp;HFF) gives the default.
    ''' </summary>
    Public Sub initializeRCIParameter(ByVal paraIndex As Integer, ByVal rawData() As Byte)
        Try
            Dim pos As Integer = devicedef.RCIParameterDefinition.MenuActive.DataIndex
            If rawData Is Nothing OrElse UBound(rawData) < pos Then Exit Sub
            Dim menuByte As Integer = rawData(pos)

            Select Case paraIndex
                Case ParaNames.MenuType
                    If menuByte = &HFF Then
                        DevicePara(paraIndex).Value = DevicePara(paraIndex).Def
                    Else
                        DevicePara(paraIndex).Value = menuByte And (MENU_BLOCKED_BIT - 1)
                    End If
                Case ParaNames.MenuTypeChangeBlocked
                    If menuByte = &HFF Then
                        DevicePara(paraIndex).Value = DevicePara(paraIndex).Def
                    Else
                        DevicePara(paraIndex).Value = (menuByte And MENU_BLOCKED_BIT) <> 0
                    End If
                Case Else
                    Exit Sub
            End Select
            DevicePara(paraIndex).Saved = DevicePara(paraIndex).Value
            DevicePara(paraIndex).Changed = ParaChangedState.NotChanged
        Catch ex As Exception
            log.Error("error in Method initializeRCIParameter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes MenuTypeChangeBlocked into a CI send block (1 blocked, 0 free).
    ''' </summary>
    Public Sub saveCIParameter(ByVal paraIndex As Integer, ByVal paraSend() As Byte)
        Try
            If paraIndex <> ParaNames.MenuTypeChangeBlocked Then Exit Sub
            Dim pos As Integer = CI_MENU_BLOCKED_READ_INDEX - CI_SEND_OFFSET
            If paraSend Is Nothing OrElse UBound(paraSend) < pos Then Exit Sub
            If CBool(DevicePara(paraIndex).Value) Then paraSend(pos) = 1 Else paraSend(pos) = 0
        Catch ex As Exception
            log.Error("error in Method saveCIParameter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes MenuTypeChangeBlocked from a CI parameter block; an unwritten byte (255) gives the
    ''' default.
    ''' </summary>
    Public Sub initializeCIParameter(ByVal paraIndex As Integer, ByVal rawData() As Byte)
        Try
            If paraIndex <> ParaNames.MenuTypeChangeBlocked Then Exit Sub
            If rawData Is Nothing OrElse UBound(rawData) < CI_MENU_BLOCKED_READ_INDEX Then Exit Sub
            If rawData(CI_MENU_BLOCKED_READ_INDEX) = 255 Then
                DevicePara(paraIndex).Value = DevicePara(paraIndex).Def
            Else
                DevicePara(paraIndex).Value = rawData(CI_MENU_BLOCKED_READ_INDEX) <> 0
            End If
            DevicePara(paraIndex).Saved = DevicePara(paraIndex).Value
            DevicePara(paraIndex).Changed = ParaChangedState.NotChanged
        Catch ex As Exception
            log.Error("error in Method initializeCIParameter", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the blower off (0) or on (1). RCI: the turbine byte of the parameter block is
    ''' written alone (all other bytes "unchanged"). CI: the turbine command toggles the blower, so
    ''' it is sent only when the blower is not yet in the wanted state.
    ''' </summary>
    Public Overridable Function TurbineOnOff(ByVal OnOff As Integer) As Boolean
        Dim result As Integer = 0
        Try
            Dim model As devicelog.DeviceModel = devicelog.DeviceModel.getInstance()
            If model.CurrentDevice Is Nothing Then Return False

            If model.CurrentDevice.IsCIProtocoll Then
                Dim running As Boolean = PrBlowerState
                If GetRealtimeDataCI() AndAlso UBound(CurrentValues) >= 16 Then
                    running = (CurrentValues(16) And 16) <> 0
                End If
                If running <> (OnOff <> 0) Then
                    model.PortCommunication.write(New Byte() {CByte(devicecom.CiCommand.TURBINE_ON_OFF.CmdValue)})
                End If
            Else
                Dim handle As Object = Me
                handle.IniParaSend()
                ParaSend(devicedef.RCIParameterDefinition.DeviceTurbineOn.DataIndex) = CByte(OnOff)
                Dim cmd As Integer = CInt(devicecom.RCIcommand.PARAMETER_WRITE_CPAP.CmdValue)
                result = model.PortCommunication.WriteData(cmd, ParaSend, GetBlockNumber(cmd))
            End If

            If result <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & result & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Return False
            End If
            PrBlowerState = (OnOff <> 0)
            Return True
        Catch ex As Exception
            log.Error("error in Method TurbineOnOff", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes the therapy memory of the device (RCI command THERAPY_DELETE). The CI commands
    ''' known here have no delete, so a CI device is left as it is and False is returned.
    ''' </summary>
    Public Overridable Function DeleteMemory() As Boolean
        Try
            Dim model As devicelog.DeviceModel = devicelog.DeviceModel.getInstance()
            If model.CurrentDevice Is Nothing Then Return False
            If model.CurrentDevice.IsCIProtocoll Then
                log.Warn("delete memory: no delete command for CI devices")
                Return False
            End If

            Dim result As Integer = model.PortCommunication.ReadData(CByte(devicecom.RCIcommand.THERAPY_DELETE.CmdValue), devicecom.RCISubCommand.EMPTY_COMMAND)
            If result = 0 Then Return True
            If result <> 1111 Then
                MsgBox(PRFrmMain.IniLng(4) & result & vbCrLf & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
            End If
        Catch ex As Exception
            log.Error("error in Method DeleteMemory", ex)
        End Try
        Return False
    End Function

#End Region

#Region "Views"

    ''' <summary>
    ''' Opens the parameter popup with the current settings.
    ''' </summary>
    Public Overridable Sub showParameterView()
        Try
            If prFrmParameterPopup Is Nothing OrElse prFrmParameterPopup.IsDisposed Then
                prFrmParameterPopup = New FrmParameterPopup()
            End If
            DesignView(prFrmParameterPopup)
            mirrorPopupLists(prFrmParameterPopup)
            prFrmParameterPopup.Show()
            prFrmParameterPopup.BringToFront()
        Catch ex As Exception
            log.Error("error in Method showParameterView", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The popup forwards a choice to the settings view's handler of the same name, which mirrors
    ''' the index into its own list (FrmParameterPopup.CboPress1_SelectedIndexChanged,
    ''' FrmSettings.CboPress1_SelectedIndexChanged). The families without an own settings view
    ''' fill no settings list, so each popup list (with its choice) is copied into the settings
    ''' list of the same name where that one differs (with its colour), and each popup caption into
    ''' the settings label of the same name, with the settings view's handlers idle meanwhile.
    ''' </summary>
    Public Sub mirrorPopupLists(ByVal popup As FrmParameterPopup)
        If popup Is Nothing OrElse prFrmSettings Is Nothing OrElse prFrmSettings.IsDisposed Then Exit Sub
        Dim wasInitialized As Boolean = prFrmSettings.IsInitialized
        Try
            prFrmSettings.IsInitialized = False
            Dim pending As New Stack(Of Control)
            pending.Push(popup)
            Do While pending.Count > 0
                Dim ctl As Control = pending.Pop()
                For Each child As Control In ctl.Controls
                    pending.Push(child)
                Next
                If TypeOf ctl Is ComboBox AndAlso ctl.Name <> String.Empty Then
                    Dim found() As Control = prFrmSettings.Controls.Find(ctl.Name, True)
                    If found.Length > 0 AndAlso TypeOf found(0) Is ComboBox Then
                        Dim source As ComboBox = DirectCast(ctl, ComboBox)
                        Dim target As ComboBox = DirectCast(found(0), ComboBox)
                        If target.Items.Count <> source.Items.Count Then
                            target.DisplayMember = source.DisplayMember
                            target.Items.Clear()
                            For Each item As Object In source.Items
                                target.Items.Add(item)
                            Next
                        End If
                        If target.SelectedIndex <> source.SelectedIndex Then target.SelectedIndex = source.SelectedIndex
                        target.ForeColor = source.ForeColor
                    End If
                ElseIf TypeOf ctl Is Label Then
                    For Each target As Control In prFrmSettings.Controls.Find(ctl.Name, True)
                        target.Text = ctl.Text
                    Next
                End If
            Loop
        Catch ex As Exception
            log.Error("error in Method mirrorPopupLists", ex)
        Finally
            prFrmSettings.IsInitialized = wasInitialized
        End Try
    End Sub

    ''' <summary>
    ''' Takes back the pending change of one parameter (Value = Saved).
    ''' </summary>
    Public Overridable Sub ResetParametersClicked(ByVal index As Integer)
        DevicePara(index).Value = DevicePara(index).Saved
        DevicePara(index).Changed = ParaChangedState.NotChanged
        RaiseParameterChanged(DevicePara(index))
    End Sub

    ''' <summary>
    ''' Paints the settings graphic of the settings view: the family draws it into the canvas
    ''' image, which is then shown.
    ''' </summary>
    Public Overridable Sub ShowGraphicDeviceSettings(ByVal e As PaintEventArgs)
        Try
            Dim handle As Object = Me
            handle.UpdateSettingsGraphicDisplay()
            If prFrmSettings IsNot Nothing AndAlso prFrmSettings.PicDrawCanvas.Image IsNot Nothing Then
                e.Graphics.DrawImage(prFrmSettings.PicDrawCanvas.Image, 0, 0)
            End If
        Catch ex As Exception
            log.Error("error in Method ShowGraphicDeviceSettings", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter value at a list position: Min + index * VStep.
    ''' </summary>
    Public Function getSelectedParameterValue(ByVal selIndex As Integer, ByVal paraIndex As Integer) As Integer
        Return DevicePara(paraIndex).Min + selIndex * DevicePara(paraIndex).VStep
    End Function

    ''' <summary>
    ''' List position of the current value: (Value - Min) / VStep.
    ''' </summary>
    Public Function getParameterStepIndex(ByVal paraIndex As Integer) As Integer
        Dim vstep As Integer = DevicePara(paraIndex).VStep
        If vstep = 0 Then vstep = 1
        Return (CInt(DevicePara(paraIndex).Value) - DevicePara(paraIndex).Min) \ vstep
    End Function

    ''' <summary>
    ''' True when the shown value (text, in display units) lies within Min..Max of the parameter.
    ''' </summary>
    Public Function isValueInRange(ByVal text As String, ByVal paraIndex As Integer) As Boolean
        If Not IsNumeric(text) Then Return False
        Dim value As Double = CDbl(text) * DevicePara(paraIndex).Convert
        Return value >= DevicePara(paraIndex).Min And value <= DevicePara(paraIndex).Max
    End Function

    ''' <summary>
    ''' True when the shown value (text, in display units) does not exceed Max of the parameter.
    ''' </summary>
    Public Function isValueBelowMax(ByVal text As String, ByVal paraIndex As Integer) As Boolean
        If Not IsNumeric(text) Then Return False
        Return CDbl(text) * DevicePara(paraIndex).Convert <= DevicePara(paraIndex).Max
    End Function

    ''' <summary>
    ''' Languages of the device, from the bit mask ExistingLanguage (bit i = language i of
    ''' PRFrmMain.LngLng): the names of the languages the device has.
    ''' </summary>
    Public Shared Function getExistingLanguagesList() As IList
        Dim list As New ArrayList
        Try
            Dim mask As Long = CLng(DevicePara(ParaNames.ExistingLanguage).Value)
            For i As Integer = 0 To Math.Min(UBound(PRFrmMain.LngLng), 31)
                If (mask And (CLng(1) << i)) <> 0 Then
                    list.Add(PRFrmMain.LngLng(i))
                End If
            Next
        Catch ex As Exception
            log.Error("error in Method getExistingLanguagesList", ex)
        End Try
        Return list
    End Function

    ''' <summary>
    ''' True for the devices with the modes CPAP and APAP (the AutoCPAP family and the Auto
    ''' models of the other families).
    ''' </summary>
    Public Shared Function isCpapAndApapUsed() As Boolean
        If prDeviceHandle Is Nothing Then Return False
        Return TypeOf prDeviceHandle Is AutoCPAP OrElse prDeviceHandle.GetType().Name.ToUpper().Contains("AUTO")
    End Function

    ''' <summary>
    ''' True for the devices with only the modes CPAP and Flex (the Flex models).
    ''' </summary>
    Public Shared Function isOnlyCpapAndFlexUsed() As Boolean
        If prDeviceHandle Is Nothing Then Return False
        Return prDeviceHandle.GetType().Name.ToUpper().Contains("FLEX")
    End Function

#End Region

End Class
