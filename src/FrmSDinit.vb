' Runs a dialog where the user picks a device group and a device name from fixed lists, may type a
' serial number, and the chosen device is exposed through SelectedBreathDevice. The constructor
' sets texts and layout, then FillInitDialogWithData builds one name list per group in
' _DevGroupTable and binds the group combo. Choosing a group stores it in _CurDevType and rebinds
' the name combo via refreshDataNames. Choosing a name looks up the device and enables OK unless
' the "-" placeholder is selected. Both combo handlers are detached while their DataSource is set,
' so binding never runs them half-configured.
Imports ObdeRa.devicedef
Imports ObdeRa.gui
Imports System.Resources
Imports System.Reflection

Imports TRENDset.guiControls

Imports ObdeRa.common

Public Class FrmSDinit
    ''' <summary>
    ''' One logger, named after the declaring type, shared by all instances of the dialog.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    'Klassenweit gültige Variablen
    Private _DevGroupTable As Hashtable
    ''' <summary>
    ''' Starts as CPAP, matching the first entry bound to CboDeviceGroup, so the first
    ''' refreshDataNames call shows the CPAP names before any group change has fired.
    ''' </summary>
    Private _CurDevType As DeviceType = DeviceType.CPAP
    ''' <summary>
    ''' Set only by CboDeviceName_SelectedIndexChanged. BtnOK_Click writes the serial number onto
    ''' this object.
    ''' </summary>
    Private _SelectedBreathDevice As BreathDevice


    Public Sub New()
        InitializeComponent()
        ' fügt der Titelleiste ein Icon hinzu
        Me.Icon = ViewUtils.GetEmbeddedIcon()

        ' Must run after InitializeComponent, because every control it touches is created there.
        InitControls()
    End Sub

    Private Sub InitControls()
        Try

            ' Every caption is fetched by number from a language table, with the English text
            ' passed as the third argument.
            BtnOK.Text = ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
            BtnCancel.Text = ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "cancel")

            LblSDinitHeadLine.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 95, "Initializing SD-Card")
            LblDevType.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 96, "Device type")
            LblDevName.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 97, "Device name")
            LblSerial.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 98, "Serial number (optional)")

            'Background painting of HeadlinePanel
            paintHeadLinePanelBackground()

            ' The tag is set to open only so the toggle call below flips it to closed. The dialog
            ' therefore starts with the serial panel collapsed (panel 30, form 366) and the down
            ' arrow shown. That call also runs checkSerialNumber on the empty box, which hides the
            ' thumb icon.
            PnlSerialNumber.Tag = ClosingFlag.open
            PicArrow_Click(Nothing, Nothing) 'So tun als wäre Panel Serialnumber Offen (Closingflag.open)
            ' Same text that checkSerialNumber shows when the serial box is empty.
            TextBoxInfo.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 105, " Changes will only be valid for a device which matches name.")

            'Initialize ComboBoxes with data from device-definition list
            FillInitDialogWithData()

        Catch ex As Exception
            log.ErrorFormat("Error in method InitControls" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    'SD Initialisation Dialog
    Private Sub paintHeadLinePanelBackground()
        'Create a new Bitmap to use as the BackgroundImage for MyPanel
        Dim bm As New Bitmap(PnlSdinitHeadLine.Width, PnlSdinitHeadLine.Height)
        'Create a new Graphic from the Bitmap
        Dim grfx As Graphics
        ' The bitmap takes the panel size at this moment, so the gradient is drawn once and is not
        ' redrawn if the panel is resized later.
        grfx = Graphics.FromImage(bm)
        ' Draw MyLinearGradientBrush
        Dim MyLinearGradientBrush As New Drawing2D.LinearGradientBrush(New PointF(0, 0), _
                New PointF(grfx.VisibleClipBounds.Width, grfx.VisibleClipBounds.Height), _
                PnlBackground.BackColor, Color.White)

        ' The gradient runs diagonally from the top-left corner to the bottom-right, from
        ' PnlBackground's colour to white.
        Try
            ' Only the brush and the Graphics are disposed in Finally. The bitmap stays alive
            ' because the panel keeps it as its BackgroundImage.
            grfx.FillRectangle(MyLinearGradientBrush, grfx.VisibleClipBounds)
            'Set the BackgroundImage
            PnlSdinitHeadLine.BackgroundImage = bm
        Catch ex As Exception
            ' Unlike the other methods, this error goes to a message box rather than to the log.
            MsgBox("Error while painting HeadLinePanelBackground" + ex.ToString())
        Finally
            ' Dispose the Objects when finished
            MyLinearGradientBrush.Dispose()
            grfx.Dispose()

        End Try

    End Sub

    'Eigenschaft -- Property
    'stellt Gerätedaten mit ausgewähltem Gerätenamen zur Verfügung
    Public ReadOnly Property SelectedBreathDevice() As BreathDevice
        Get
            Return _SelectedBreathDevice
        End Get
    End Property

    ''' <summary>
    ''' Each list begins with a "-" entry whose value is Nothing, so index 0 in the name combo
    ''' always means that no device name has been chosen.
    ''' </summary>
    Private Sub FillInitDialogWithData()
        'Vereinfacht durch die Methode: getAcceptedDevice in der Klasse AcceptedDevices

        'Work class
        Dim deviceTypCPAP As New ArrayList
        Dim deviceTypSEMIAUTO As New ArrayList
        Dim deviceTypBILEVEL As New ArrayList
        Try
            'prepare data for devices types   
            deviceTypCPAP.Add(New Value_NameEntry(Nothing, "-")) 'Pseudodevice id "-" for Selectitem "Choose a name"
            ' CPAP ends up with 6 real devices plus the placeholder, AUTO with 7, and BILEVEL with
            ' 21. Each entry pairs the device ID (the bound value) with its display name.
            deviceTypCPAP.Add(New Value_NameEntry(AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.POINT2CPAP.DeviceName))
            deviceTypCPAP.Add(New Value_NameEntry(AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.ATMOVITALCPAP.DeviceName))
            deviceTypCPAP.Add(New Value_NameEntry(AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETIFLEX.DeviceName))
            deviceTypCPAP.Add(New Value_NameEntry(AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.TREND2FLEX.DeviceName))
            deviceTypCPAP.Add(New Value_NameEntry(AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.VIVA4FLEX.DeviceName))
            deviceTypCPAP.Add(New Value_NameEntry(AcceptedDevices.ATMOIVORYFLEX.ID, AcceptedDevices.ATMOIVORYFLEX.DeviceName))

            deviceTypSEMIAUTO.Add(New Value_NameEntry(Nothing, "-")) 'Pseudodevice id "-" for Selectitem "Choose a name"
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2AUTOCPAP.DeviceName))
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALAUTOCPAP.DeviceName))
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VECTORETIAUTO.DeviceName))
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.TREND2AUTO.DeviceName))
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.VIVA4AUTO.DeviceName))
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ICARATETIAUTO.DeviceName))
            deviceTypSEMIAUTO.Add(New Value_NameEntry(AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYAUTO.DeviceName))

            deviceTypBILEVEL.Add(New Value_NameEntry(Nothing, "-")) 'Pseudodevice id "-" for Selectitem "Choose a name"
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.VECTORETIS20.ID, AcceptedDevices.VECTORETIS20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.VECTORETIST20.ID, AcceptedDevices.VECTORETIST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.VECTORETIST30.ID, AcceptedDevices.VECTORETIST30.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.TREND2S20.ID, AcceptedDevices.TREND2S20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.TREND2ST20.ID, AcceptedDevices.TREND2ST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.TREND2ST30.ID, AcceptedDevices.TREND2ST30.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.PRISMA4S20.ID, AcceptedDevices.PRISMA4S20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.MELODY4ST20.ID, AcceptedDevices.MELODY4ST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.MELODY4ST30.ID, AcceptedDevices.MELODY4ST30.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ICARATETIS20.ID, AcceptedDevices.ICARATETIS20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ICARATETIST20.ID, AcceptedDevices.ICARATETIST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ICARATETIST30.ID, AcceptedDevices.ICARATETIST30.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYS20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOIVORYST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ATMOIVORYST30.ID, AcceptedDevices.ATMOIVORYST30.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2S20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.POINT2ST20.ID, AcceptedDevices.POINT2ST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.POINT2ST25.ID, AcceptedDevices.POINT2ST25.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ATMOVITALS20.ID, AcceptedDevices.ATMOVITALS20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALST20.DeviceName))
            deviceTypBILEVEL.Add(New Value_NameEntry(AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALST25.DeviceName))

            ' The table is rebuilt on every call. Hashtable.Add throws on a duplicate key, so each
            ' DeviceType may be added only once. The keys are boxed DeviceType values, so the
            ' later lookup with _CurDevType finds them.
            _DevGroupTable = New Hashtable
            _DevGroupTable.Add(DeviceType.CPAP, deviceTypCPAP)
            _DevGroupTable.Add(DeviceType.AUTO, deviceTypSEMIAUTO)
            _DevGroupTable.Add(DeviceType.BILEVEL, deviceTypBILEVEL)

            'prepare data for ComboDeviceGroup

            Dim deviceGroups As New ArrayList
            ' The group values are DeviceType members, which lets the group handler cast
            ' SelectedValue straight back to DeviceType.
            deviceGroups.Add(New Value_NameEntry(DeviceType.CPAP, "CPAP"))
            deviceGroups.Add(New Value_NameEntry(DeviceType.AUTO, "AUTO"))
            deviceGroups.Add(New Value_NameEntry(DeviceType.BILEVEL, "BILEVEL"))

            'Bind data and fill ComboBoxes
            RemoveHandler CboDeviceGroup.SelectedIndexChanged, AddressOf CboDeviceGroup_SelectedIndexChanged
            ' Setting DataSource selects the first item and raises SelectedIndexChanged. That is
            ' why the handler was removed just above.
            With CboDeviceGroup()
                .DataSource = deviceGroups
                .DisplayMember = "DisplayValue"
                .ValueMember = "Value"
            End With
            ' The handler is reattached only after ValueMember is set. Before that, SelectedValue
            ' would be the whole entry object, and the cast to DeviceType in the handler would
            ' fail.
            AddHandler CboDeviceGroup.SelectedIndexChanged, AddressOf CboDeviceGroup_SelectedIndexChanged


            'Refresh Names comboBox
            refreshDataNames()

        Catch ex As Exception
            log.ErrorFormat("Error in method FillInitDialogWithData " + ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub CboDeviceGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDeviceGroup.SelectedIndexChanged

        ' SelectedValue is the entry's Value, which is a DeviceType because ValueMember is
        ' "Value".
        _CurDevType = CType(CboDeviceGroup.SelectedValue, DeviceType)


        ' Rebinding moves the name combo back to the "-" placeholder without running the name
        ' handler. _SelectedBreathDevice therefore keeps the previous device until a new name is
        ' picked.
        refreshDataNames()

        ' After a group change the placeholder is selected, so this disables OK.
        checkOK_BtnEnability()
    End Sub

    ''' <summary>
    ''' For the "-" placeholder the value passed to getAcceptedDevice is Nothing.
    ''' </summary>
    Private Sub CboDeviceName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDeviceName.SelectedIndexChanged
        'take Data from list of acceptedDevices
        _SelectedBreathDevice = AcceptedDevices.getAcceptedDevice(CType(CboDeviceName.SelectedValue, String))

        checkOK_BtnEnability()

    End Sub


    ''' <summary>
    ''' Index 0 is the placeholder in every name list. Any other index counts as a chosen device and
    ''' enables OK.
    ''' </summary>
    Private Sub checkOK_BtnEnability()
        'check Enabled property from BtnOK depending on SelectedItem from cboDeviceName
        If CboDeviceName.SelectedIndex <> 0 Then
            BtnOK.Enabled = True
        Else
            BtnOK.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Binds the name list for the current group. The handler is detached so that binding does not
    ''' overwrite _SelectedBreathDevice or run the button check.
    ''' </summary>
    Private Sub refreshDataNames()
        Try
            RemoveHandler CboDeviceName.SelectedIndexChanged, AddressOf CboDeviceName_SelectedIndexChanged
            With CboDeviceName()
                ' If the key is missing, the Hashtable indexer returns Nothing rather than
                ' throwing.
                .DataSource = _DevGroupTable(_CurDevType)
                .DisplayMember = "DisplayValue"
                .ValueMember = "Value"
            End With
            AddHandler CboDeviceName.SelectedIndexChanged, AddressOf CboDeviceName_SelectedIndexChanged
        Catch ex As Exception
            log.ErrorFormat("Error in method refreshDataNames " + ex.ToString, ex.StackTrace)
        End Try
    End Sub


    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Try

            'Ausfüllen der Strukturbestandteile für SerialNumber
            Dim serial As String = TxtSerial.Text
            ' An empty box is replaced by a fixed default, so the device always receives a
            ' SerialNumber object.
            If serial = String.Empty Then
                serial = "ZZA9900001"
            End If

            ' The text is not checked with isSerialNumberValid here. The thumb icon only signals
            ' validity and does not block OK.
            _SelectedBreathDevice.SerialNumber = New SerialNumber(serial)

        Catch ex As Exception
            log.ErrorFormat("Error in eventhandler BtnOK_Click " + ex.ToString, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Toggles the serial panel between open and closed, using the state kept in the panel's Tag.
    ''' The serial display is refreshed first.
    ''' </summary>
    Private Sub PicArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicArrow.Click
        Me.checkSerialNumber()
        Dim curState As ClosingFlag = CType(PnlSerialNumber.Tag, ClosingFlag)
        Select Case curState
            Case ClosingFlag.closed
                PicArrow.BackgroundImage = My.Resources.hoch
                ' Opening adds 87 px to the panel (30 to 117) and 86 px to the form (366 to 452).
                ' Closing reverses both changes.
                PnlSerialNumber.Height = 117
                Me.Height = 452
                PnlSerialNumber.Tag = ClosingFlag.open
            Case ClosingFlag.open
                PicArrow.BackgroundImage = My.Resources.runter
                PnlSerialNumber.Height = 30
                Me.Height = 366
                PnlSerialNumber.Tag = ClosingFlag.closed

        End Select
        PnlSerialNumber.Refresh()
    End Sub

    Private Sub TxtSerial_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSerial.KeyPress
        ' Lets through only characters from "!" to "~", the printable ASCII range without space.
        ' For example, "A" passes while a space, a tab or "ä" are swallowed; Backspace is the one
        ' control key kept so the user can still delete.
        If (e.KeyChar <= " ") Or (e.KeyChar > "~") Then
            If e.KeyChar <> ControlChars.Back Then
                ' Marking the key as handled stops the TextBox from inserting the character.
                e.Handled = True
            End If        'als OK eingegeben dann weitergeben
        End If          'nur sinnvolle Zeichen weitergeben
    End Sub

    ''' <summary>
    ''' Runs the check on every edit, so the icon, tooltip and info text follow the typed serial
    ''' number.
    ''' </summary>
    Private Sub TxtSerial_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSerial.TextChanged
        Me.checkSerialNumber()
    End Sub

    ''' <summary>
    ''' An empty box hides the thumb and shows the name-only hint. Any other text shows the
    ''' name-and-serial hint, plus a thumb up or down depending on isSerialNumberValid.
    ''' </summary>
    Private Sub checkSerialNumber()
        Try

            Dim toolTipText As String
            Dim number As String = Me.TxtSerial.Text
            Select Case number
                Case String.Empty
                    TextBoxInfo.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 105, " Changes will only be valid for a device which matches name.")
                    ' The image and tooltip are still set to "valid" even though the thumb is
                    ' hidden here, so it shows that state when it next appears.
                    Me.PicThumb.BackgroundImage = My.Resources.daumen_hoch_16_16
                    toolTipText = ResourceTools.getResourceString(PRFrmMain.IniLng, 106, "Valid serial number")
                    PicThumb.Visible = False
                Case Else
                    PicThumb.Visible = True
                    TextBoxInfo.Text = ResourceTools.getResourceString(PRFrmMain.IniLng, 101, "Changes will only be valid for a device which matches name and serial number.")
                    If Not RCIParameterDefinition.isSerialNumberValid(number) Then
                        Me.PicThumb.BackgroundImage = My.Resources.daumen_runter_16_16
                        toolTipText = ResourceTools.getResourceString(PRFrmMain.IniLng, 100, "Invalid serial number!")
                    Else
                        Me.PicThumb.BackgroundImage = My.Resources.daumen_hoch_16_16
                        toolTipText = ResourceTools.getResourceString(PRFrmMain.IniLng, 106, "Valid serial number")
                    End If
            End Select
            ' Every branch above assigns toolTipText, so the tooltip always gets a value here.
            ToolTip.SetToolTip(Me.PicThumb, toolTipText)
        Catch ex As Exception
            log.ErrorFormat("Error while checking typed Serialnumber " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Stored in PnlSerialNumber.Tag to remember whether the serial panel is expanded.
    ''' </summary>
    Public Enum ClosingFlag
        closed
        open
    End Enum


    ''' <summary>
    ''' Used both as the _DevGroupTable keys and as the values bound to CboDeviceGroup, so the two
    ''' must stay in step.
    ''' </summary>
    Private Enum DeviceType
        CPAP
        AUTO
        BILEVEL
    End Enum


End Class
