' Shows a popup form that copies a subset of the device parameter rows from the settings view held
' in prFrmSettings. Each row is a panel, a label and a value control, stored in
' m_parameterCtrlList under a ParameterCtrlNames key. When the user changes a value control, its
' handler forwards the change to the matching handler on prFrmSettings and then copies that
' control's resulting index back. Changes coming from the device arrive through
' OnParameterChanged, which sets the values with the listeners detached so they are not sent back.
' alignControls stacks the visible rows in enum order, and setParameterVisible chooses which rows
' are visible here and in the settings view. Every move or resize is stored in FrmParaSize and
' FrmParaLocation and reused on the first load, and closing the form only hides it.
Imports System.ComponentModel
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports de.quateno.Util

Partial Public Class FrmParameterPopup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The logger is named after the declaring type found by reflection, so entries from this form
    ''' carry its class name.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#Region "Attributes"

    ''' <summary>
    ''' OnParameterChanged and OnParameterSaved return at once while this is False, which the
    ''' constructor leaves it as; another caller must set it True before parameter events reach the
    ''' controls.
    ''' </summary>
    Friend IsInitialized As Boolean
    Friend IsDesignViewRunning As Boolean

    Private Shared COMBO_MIN_WIDTH As Integer = 50
    ''' <summary>
    ''' Height that alignControls gives every visible row panel, and the one row that
    ''' getMinimalHeight leaves room for.
    ''' </summary>
    Private Shared PARAMETER_PANEL_HEIGHT As Integer = 32

    Private Const X As Integer = 8

    Private Const Y As Integer = 16
    Private Const Y_DISTANCE As Integer = 8

    Private Const ROW_HEIGHT As Integer = 48

    Private Const LABEL_WIDTH As Double = 0.4

    Private Const CONTROL_WIDTH As Double = 1 - LABEL_WIDTH

    ''' <summary>
    ''' Recomputed on each alignControls call as the widest visible label plus 1; it sets every
    ''' label's width and where the value column starts.
    ''' </summary>
    Private m_maxLabelWidth As Integer
    ''' <summary>
    ''' Horizontal margin in pixels, used for the row indent, the gap between label and value, the
    ''' right margin of the value control and the minimum form width.
    ''' </summary>
    Private m_xDiff As Integer = 2
    ''' <summary>
    ''' Keys are boxed ParameterCtrlNames values; lookups must pass the enum type, because a boxed
    ''' Integer of the same number does not equal a boxed enum key and would return Nothing.
    ''' </summary>
    Private m_parameterCtrlList As Hashtable = New Hashtable
    ''' <summary>
    ''' Makes the sizing and positioning in the Load handler run only on this instance's first load;
    ''' the form is hidden rather than disposed on close, so later loads keep its current bounds.
    ''' </summary>
    Private m_loadedBefore As Boolean = False

    ''' <summary>
    ''' The numeric values double as the display order: alignControls walks Enum.GetValues, which
    ''' returns them sorted by value, so rows stack from Mode (0) at the top to EFlex (17) at the
    ''' bottom.
    ''' </summary>
    Public Enum ParameterCtrlNames
        Mode = 0
        PressureInsp = 1
        PressureExp = 2
        ISlope = 3
        ESlope = 4
        ITrigger = 5
        ITriggerBtn = 6
        ETrigger = 7
        TargetVolume = 8
        AdditionalPressure = 9
        MinInspiTime = 10
        MaxInspiTime = 11
        Frequency = 12
        Inspiration = 13
        DelayTime = 14
        SafetyFrequency = 15
        IFlex = 16
        EFlex = 17
    End Enum
#End Region

    ''' <summary>
    ''' Groups one row's panel, label and value control; OnParameterChanged matches the value
    ''' control's Tag against a parameter name to find the row.
    ''' </summary>
    Class ParameterControl
        Private m_PanelControl As Panel
        Private m_LabelControl As Label
        Private m_ValueControl As Control
        Private m_Visible As Boolean

        Public Sub New(ByVal aPanel As Panel, ByVal aLabelControl As Label, ByVal aValueControl As Control)
            m_PanelControl = aPanel
            m_LabelControl = aLabelControl
            m_ValueControl = aValueControl
        End Sub

        ''' <summary>
        ''' alignControls reads this stored flag, not PanelControl.Visible, because a WinForms
        ''' control reports Visible as False while its parent form is hidden, and the rows are laid
        ''' out before the form is shown.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                m_PanelControl.Visible = value
                ' Each set also resets the panel background to COLOR_PANEL, converted from an OLE
                ' color value.
                m_PanelControl.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
            End Set
        End Property

        Public ReadOnly Property PanelControl() As Panel
            Get
                Return m_PanelControl
            End Get
        End Property

        Public ReadOnly Property LabelControl() As Label
            Get
                Return m_LabelControl
            End Get
        End Property

        Public ReadOnly Property ValueControl() As Control
            Get
                Return m_ValueControl
            End Get
        End Property
    End Class

#Region " Construction and Destruction "

    Public Sub New()
        MyBase.New()

        Icon = gui.ViewUtils.GetEmbeddedIcon()

        'unregister load and move event while initialize Form Component
        ' to avoid exception while devDerx initialize the popup content
        'Hint1: If user moved the popup-form, the location property can't be changed programmatically in dockPanel.Load any more
        'Hint2: After x-times load/show the Form, the popup-form override the Form.StartPosition in unknown way
        RemoveHandler LocationChanged, AddressOf FrmParameter_LocationChanged
        RemoveHandler SizeChanged, AddressOf FrmParameter_SizeChanged
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' register handler for form move and resized
        AddHandler LocationChanged, AddressOf FrmParameter_LocationChanged
        ' Because the handlers are joined again only after InitializeComponent, the size and
        ' location set by the designer are not written into FrmParaSize and FrmParaLocation.
        AddHandler SizeChanged, AddressOf FrmParameter_SizeChanged

        ' Joins the value-control handlers once. Later code detaches and rejoins them around every
        ' programmatic value change.
        registerCtrlListener()
        ' Every row starts hidden, so nothing appears until setParameterVisible marks rows visible
        ' and alignControls places them.
        addParameterCtrls()

        IsInitialized = False
    End Sub

#End Region

#Region " forms events "

    ''' <summary>
    ''' Writes the font settings through PRFrmMain on every load, then, on the first load only, lays
    ''' out the rows and chooses the size and location.
    ''' </summary>
    Private Sub FrmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PRFrmMain.WriteFontSettings()
            If Not m_loadedBefore Then

                alignControls()

                ' A size saved by FrmParameter_SizeChanged, from this or an earlier instance,
                ' wins; MinimumSize is set only in the other branch, so a restored size has no
                ' minimum applied.
                If Not FrmParaSize.IsEmpty Then
                    Me.Size = FrmParaSize
                Else
                    ' Minimum width is both buttons, four margins and the frame border: with 75 px
                    ' buttons, m_xDiff 2 and a 4 px border this gives 75 + 75 + 8 + 4 = 162 px.
                    ' The height comes from getMinimalHeight.
                    Me.MinimumSize = New Size( _
                                                                    _
                            BtnReset.Size.Width + _
                            BtnSend.Size.Width + _
                            (4 * m_xDiff) + _
                            SystemInformation.FrameBorderSize.Width _
                                                                    _
                            , getMinimalHeight())
                    ' Without a stored size the form opens at exactly its minimum.
                    Me.Size = New Size(MinimumSize.Width, MinimumSize.Height)
                End If

                ' A location saved by FrmParameter_LocationChanged is reused; otherwise the form
                ' is centred on its parent.
                If Not FrmParaLocation.IsEmpty Then
                    Me.Location = FrmParaLocation
                Else
                    Me.StartPosition = FormStartPosition.CenterParent
                End If

                ' This is set only after every step above succeeded; if one throws, the Catch logs
                ' it and the next Load repeats the whole setup.
                m_loadedBefore = True

            End If
        Catch ex As Exception
            log.ErrorFormat("FrmSettings_Load, " + ex.ToString, "FrmSettins.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Brings one value control in line with a changed parameter. A Mode change rebuilds the popup
    ''' through prDeviceHandle; any other name is matched against the rows' Tag values.
    ''' </summary>
    Public Sub OnParameterChanged(ByVal changedParameter As Device.Parameter)
        If Not IsInitialized Then
            Return
        End If

        Try
            ' Without a device handle no control is touched.
            If Not prDeviceHandle Is Nothing Then
                ' Mode is compared ignoring case under the current culture. A mode change can
                ' change which rows and lists apply, so DesignView and mirrorPopupLists rebuild
                ' the popup instead of setting one control.
                If changedParameter.Name.Equals( _
                devicedef.RCIParameterDefinition.Mode.Name, _
                StringComparison.CurrentCultureIgnoreCase _
                ) Then

                    ' refresh the the view
                    prDeviceHandle.DesignView(prFrmParameterPopup)
                    prDeviceHandle.mirrorPopupLists(prFrmParameterPopup)

                    'search the value control
                Else

                    ' A linear search over all rows; Exit For ends it at the first match, so at
                    ' most one control is updated even if two Tags held the same name.
                    For Each aParameterCtrl As ParameterControl In m_parameterCtrlList.Values
                        Dim aControlCtrl As Control = aParameterCtrl.ValueControl

                        If Not aControlCtrl.Tag Is Nothing Then
                            Dim aParaName As String = CStr(aControlCtrl.Tag)

                            ' same parameter > assign the new value
                            If aParaName = changedParameter.Name Then

                                ' The exact type test matches only a plain ComboBox or CheckBox,
                                ' not a subclass. A row with any other value control gets only the
                                ' color update below.
                                If aControlCtrl.GetType() Is GetType(ComboBox) Then
                                    Dim aComboBoxCtrl As ComboBox = CType(aControlCtrl, ComboBox)

                                    'check if the p1 or p2 changed by user 
                                    Dim aSafetyFrequencyPara As String = String.Empty
                                    ' An index of -1 in ParaNames marks a parameter as absent. It
                                    ' guards the DevicePara lookup, so absent parameters never
                                    ' take part in the name test below.
                                    If ParaNames.SafetyFrequency <> -1 Then
                                        aSafetyFrequencyPara = prDeviceHandle.DevicePara(ParaNames.SafetyFrequency).Name
                                    End If

                                    Dim aTargetPara As String = String.Empty
                                    If ParaNames.TargetVolume <> -1 Then
                                        aTargetPara = prDeviceHandle.DevicePara(ParaNames.TargetVolume).Name
                                    End If

                                    Dim aMinInspiPara As String = String.Empty
                                    If ParaNames.MinimumInspirationTime <> -1 Then
                                        aMinInspiPara = prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Name
                                    End If

                                    Dim aMaxInspiPara As String = String.Empty
                                    If ParaNames.MaximumInspirationTime <> -1 Then
                                        aMaxInspiPara = prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Name
                                    End If

                                    ' These four parameters get their index computed from Min and
                                    ' VStep and set every time, even when the combo already shows
                                    ' it. All other combos are set through a list lookup, and only
                                    ' when the value differs.
                                    If changedParameter.Name = aSafetyFrequencyPara _
                                    Or changedParameter.Name = aTargetPara _
                                    Or changedParameter.Name = aMinInspiPara _
                                    Or changedParameter.Name = aMaxInspiPara Then

                                        'in case of changed Parameter by device (manual or onReceive)
                                        ' unregister parameter value changed event and set value
                                        unregisterCtrlListener()
                                        ' The computation assumes one list entry per step starting
                                        ' at Min: Value 12, Min 4 and VStep 2 give (12 - 4) / 2 =
                                        ' 4, the fifth entry. The division is floating-point and
                                        ' the result is converted to the Integer index.
                                        aComboBoxCtrl.SelectedIndex = (changedParameter.Value - changedParameter.Min) / changedParameter.VStep


                                        'show or hide additional pressure in relation of target volume
                                        If changedParameter.Name = aTargetPara _
                                            And aComboBoxCtrl.SelectedIndex = 0 Then
                                            Dim additionalPressureRow As ParameterControl = CType(m_parameterCtrlList.Item(ParameterCtrlNames.AdditionalPressure), ParameterControl)
                                            If CboTargetVolume.SelectedIndex = 0 Then
                                                additionalPressureRow.PanelControl.Enabled = False
                                            Else
                                                additionalPressureRow.PanelControl.Enabled = True
                                            End If
                                        End If

                                        ' register parameter value changed event
                                        registerCtrlListener()
                                    Else
                                        ' in case of changed parameter by user simulation see device (design view)
                                        ' or the FrmParameter already refresh the value 
                                        If aComboBoxCtrl.SelectedValue <> changedParameter.Value Then

                                            'in case of changed Parameter by device (manual or onReceive)
                                            ' unregister parameter value changed event and set value
                                            unregisterCtrlListener()
                                            ' The index comes from
                                            ' gui.ViewUtils.getParameterValueIndex over the
                                            ' combo's DataSource list, not from Min and VStep, so
                                            ' it also fits lists that are not evenly stepped.
                                            aComboBoxCtrl.SelectedIndex = gui.ViewUtils.getParameterValueIndex( _
                                                CType(aComboBoxCtrl.DataSource, IList), _
                                                changedParameter _
                                            )

                                            ' register parameter value changed event
                                            registerCtrlListener()
                                        End If
                                    End If

                                ElseIf aControlCtrl.GetType() Is GetType(CheckBox) Then
                                    ' A value of 1 checks the box and any other value clears it.
                                    ' The caption is taken from the device language table at
                                    ' entries 18 and 19.
                                    Dim aCheckBoxCtrl As CheckBox = CType(aControlCtrl, CheckBox)
                                    'in case of changed parameter by device (manual or onReceive)
                                    ' unregister parameter value changed event and set value
                                    unregisterCtrlListener()
                                    If changedParameter.Value = 1 Then
                                        aCheckBoxCtrl.Text = PRFrmMain.DeviceLng(18)
                                        aCheckBoxCtrl.Checked = True
                                    Else
                                        aCheckBoxCtrl.Text = PRFrmMain.DeviceLng(19)
                                        aCheckBoxCtrl.Checked = False
                                    End If
                                    ' register parameter value changed event
                                    registerCtrlListener()
                                End If

                                ' in case of parameter value changed by user interface or device (manual or onReceive)
                                ' if value and saved value are different set text color to red
                                If changedParameter.Value <> changedParameter.Saved Then
                                    ' Runs for every matched row after the listeners are back. The
                                    ' control stays red until the value equals the saved value
                                    ' again or OnParameterSaved turns every row black.
                                    aControlCtrl.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                                Else ' black if parameter value and saved value are equal
                                    aControlCtrl.ForeColor = Color.Black
                                End If

                                Exit For
                            End If

                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("error while parameter changed event received " + ex.Message, "FrmParameter")
        End Try
    End Sub

    ''' <summary>
    ''' After a save, every row's value control, hidden or visible, goes back to black without
    ''' checking the values.
    ''' </summary>
    Public Sub OnParameterSaved()
        If Not IsInitialized Then
            Return
        End If

        Try

            For Each aParameterCtrl As ParameterControl In m_parameterCtrlList.Values
                aParameterCtrl.ValueControl.ForeColor = Color.Black
            Next

        Catch ex As Exception
            log.ErrorFormat("error while parameter saved event received " + ex.Message, "FrmParameter")
        End Try
    End Sub

#End Region

#Region " helper "

    ''' <summary>
    ''' Pairs each designer panel, label and value control with its key; the panel, label and value
    ''' names do not follow the key names, so they are kept as given. Hashtable.Add throws on a
    ''' duplicate key, and the Catch then logs it and skips the remaining rows. One row is added for
    ''' each of the 18 enum values, which alignControls relies on when it looks up every key.
    ''' </summary>
    Private Sub addParameterCtrls()
        Try
            Dim aParameterCtrl As ParameterControl = New ParameterControl(PnlMode, LblMode, CboMode)
            ' Hiding through the row's property also sets the panel background.
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.Mode, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress1, LblPress1, CboPress1)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.PressureInsp, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress2, LblPress2, CboPress2)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.PressureExp, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress3, LblPress3, CboPress3)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.ISlope, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress4, LblPress4, CboPress4)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.ESlope, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress5, LblPress5, CboPress5)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.ITrigger, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress7, LblPress7, BtnPress5)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.ITriggerBtn, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlPress6, LblPress6, CboPress6)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.ETrigger, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlRsp1, LblRsp1, CboRsp1)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.Frequency, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlRsp2, LblRsp2, CboRsp2)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.Inspiration, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlRsp3, LblRsp3, CboRsp3)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.DelayTime, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlSafetyFrequency, LblSafetyFrequency, CboSafetyFrequency)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.SafetyFrequency, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlTargetVolume, LblTargetVolume, CboTargetVolume)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.TargetVolume, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlAddPressure, LblAddPressure, CboAddPressure)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.AdditionalPressure, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlMinInspiTime, LblMinInspiTime, CboMinInspiTime)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.MinInspiTime, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlMaxInspiTime, LblMaxInspiTime, CboMaxInspiTime)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.MaxInspiTime, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlIFlex, LblIFlex, CboIFLEX)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.IFlex, aParameterCtrl)
            aParameterCtrl = New ParameterControl(PnlEFlex, LblEFlex, CboEFLEX)
            aParameterCtrl.Visible = False
            Me.m_parameterCtrlList.Add(ParameterCtrlNames.EFlex, aParameterCtrl)

        Catch ex As Exception
            log.ErrorFormat("error in method addParameterCtrls " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

#Region " button events "

    ''' <summary>
    ''' Send and Reset run the settings view's handlers, passing this form's button as sender.
    ''' </summary>
    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        prFrmSettings.BtnSend_Click(sender, e)
    End Sub

    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        prFrmSettings.BtnReset_Click(sender, e)
    End Sub

#End Region

#Region " combo box events "

    ''' <summary>
    ''' Joins the value controls of the parameter rows to their handlers. Each handler is removed
    ''' first, so a control never gets its handler twice (also those joined by a Handles clause),
    ''' and the call may be repeated after unregisterCtrlListener.
    ''' </summary>
    Public Sub registerCtrlListener()
        unregisterCtrlListener()

        AddHandler CboMode.SelectedIndexChanged, AddressOf CboMode_SelectedIndexChanged
        AddHandler CboPress1.SelectedIndexChanged, AddressOf CboPress1_SelectedIndexChanged
        AddHandler CboPress2.SelectedIndexChanged, AddressOf CboPress2_SelectedIndexChanged
        AddHandler CboPress3.SelectedIndexChanged, AddressOf CboPress3_SelectedIndexChanged
        AddHandler CboPress4.SelectedIndexChanged, AddressOf CboPress4_SelectedIndexChanged
        AddHandler CboPress5.SelectedIndexChanged, AddressOf CboPress5_SelectedIndexChanged
        AddHandler BtnPress5.CheckedChanged, AddressOf BtnPress5_CheckedChanged
        AddHandler CboPress6.SelectedIndexChanged, AddressOf CboPress6_SelectedIndexChanged
        AddHandler CboRsp1.SelectedIndexChanged, AddressOf CboRsp1_SelectedIndexChanged
        AddHandler CboRsp2.SelectedIndexChanged, AddressOf CboRsp2_SelectedIndexChanged
        AddHandler CboRsp3.SelectedIndexChanged, AddressOf CboRsp3_SelectedIndexChanged
        AddHandler CboSafetyFrequency.SelectedIndexChanged, AddressOf CboSafetyFrequency_SelectedIndexChanged
        AddHandler CboTargetVolume.SelectedIndexChanged, AddressOf CboTargetVolume_SelectedIndexChanged
        AddHandler CboAddPressure.SelectedIndexChanged, AddressOf CboAddPressure_SelectedIndexChanged
        AddHandler CboMinInspiTime.SelectedIndexChanged, AddressOf CboMinInspiTime_SelectedIndexChanged
        AddHandler CboMaxInspiTime.SelectedIndexChanged, AddressOf CboMaxInspiTime_SelectedIndexChanged
        AddHandler CboIFLEX.SelectedIndexChanged, AddressOf CboIFlex_SelectedIndexChanged
        AddHandler CboEFLEX.SelectedIndexChanged, AddressOf CboEFlex_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Detaches the handlers of the value controls, so values can be set from code (design view,
    ''' parameter changed by the device) without being sent back to the settings view.
    ''' </summary>
    Public Sub unregisterCtrlListener()
        RemoveHandler CboMode.SelectedIndexChanged, AddressOf CboMode_SelectedIndexChanged
        RemoveHandler CboPress1.SelectedIndexChanged, AddressOf CboPress1_SelectedIndexChanged
        RemoveHandler CboPress2.SelectedIndexChanged, AddressOf CboPress2_SelectedIndexChanged
        RemoveHandler CboPress3.SelectedIndexChanged, AddressOf CboPress3_SelectedIndexChanged
        RemoveHandler CboPress4.SelectedIndexChanged, AddressOf CboPress4_SelectedIndexChanged
        RemoveHandler CboPress5.SelectedIndexChanged, AddressOf CboPress5_SelectedIndexChanged
        RemoveHandler BtnPress5.CheckedChanged, AddressOf BtnPress5_CheckedChanged
        RemoveHandler CboPress6.SelectedIndexChanged, AddressOf CboPress6_SelectedIndexChanged
        RemoveHandler CboRsp1.SelectedIndexChanged, AddressOf CboRsp1_SelectedIndexChanged
        RemoveHandler CboRsp2.SelectedIndexChanged, AddressOf CboRsp2_SelectedIndexChanged
        RemoveHandler CboRsp3.SelectedIndexChanged, AddressOf CboRsp3_SelectedIndexChanged
        RemoveHandler CboSafetyFrequency.SelectedIndexChanged, AddressOf CboSafetyFrequency_SelectedIndexChanged
        RemoveHandler CboTargetVolume.SelectedIndexChanged, AddressOf CboTargetVolume_SelectedIndexChanged
        RemoveHandler CboAddPressure.SelectedIndexChanged, AddressOf CboAddPressure_SelectedIndexChanged
        RemoveHandler CboMinInspiTime.SelectedIndexChanged, AddressOf CboMinInspiTime_SelectedIndexChanged
        RemoveHandler CboMaxInspiTime.SelectedIndexChanged, AddressOf CboMaxInspiTime_SelectedIndexChanged
        RemoveHandler CboIFLEX.SelectedIndexChanged, AddressOf CboIFlex_SelectedIndexChanged
        RemoveHandler CboEFLEX.SelectedIndexChanged, AddressOf CboEFlex_SelectedIndexChanged
    End Sub

    Public Sub CboMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same forwarding as the pressure combos: the main screen handles the mode and its index
        ' is copied back.
        prFrmSettings.CboMode_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboMode.SelectedIndex <> CboMode.SelectedIndex Then
            CboMode.SelectedIndex = prFrmSettings.CboMode.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' The handlers from CboMode to CboRsp3 are joined only by registerCtrlListener; those from
    ''' CboSafetyFrequency on also carry a Handles clause.
    ''' </summary>
    Public Sub CboPress1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboPress1_SelectedIndexChanged(sender, e)
        ' The settings view's handler gets this combo as sender and may keep, change or refuse the
        ' new index, and its resulting index is copied here. That copy fires this handler once
        ' more, which forwards again but then finds both indexes equal, so the exchange ends after
        ' one extra round.
        If prFrmSettings.CboPress1.SelectedIndex <> CboPress1.SelectedIndex Then
            CboPress1.SelectedIndex = prFrmSettings.CboPress1.SelectedIndex
        End If
    End Sub

    Public Sub CboPress2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboPress2_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboPress2.SelectedIndex <> _
        CboPress2.SelectedIndex Then

            CboPress2.SelectedIndex = prFrmSettings.CboPress2.SelectedIndex
        End If
    End Sub

    Public Sub CboPress3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboPress3_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboPress3.SelectedIndex <> _
        CboPress3.SelectedIndex Then

            CboPress3.SelectedIndex = prFrmSettings.CboPress3.SelectedIndex
        End If
    End Sub

    Public Sub CboPress4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboPress4_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboPress4.SelectedIndex <> _
        CboPress4.SelectedIndex Then

            CboPress4.SelectedIndex = prFrmSettings.CboPress4.SelectedIndex
        End If
    End Sub

    Public Sub CboPress5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboPress5_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboPress5.SelectedIndex <> _
        CboPress5.SelectedIndex Then

            CboPress5.SelectedIndex = prFrmSettings.CboPress5.SelectedIndex
        End If
    End Sub

    Public Sub CboPress6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboPress6_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboPress6.SelectedIndex <> _
            CboPress6.SelectedIndex Then

            CboPress6.SelectedIndex = prFrmSettings.CboPress6.SelectedIndex
        End If
    End Sub

    Public Sub CboRsp1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboRsp1_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboRsp1.SelectedIndex <> _
        CboRsp1.SelectedIndex Then

            CboRsp1.SelectedIndex = prFrmSettings.CboRsp1.SelectedIndex
        End If
    End Sub

    Public Sub CboRsp2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboRsp2_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboRsp2.SelectedIndex <> _
        CboRsp2.SelectedIndex Then

            CboRsp2.SelectedIndex = prFrmSettings.CboRsp2.SelectedIndex
        End If
    End Sub

    Public Sub CboRsp3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        prFrmSettings.CboRsp3_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboRsp3.SelectedIndex <> _
            CboRsp3.SelectedIndex Then

            CboRsp3.SelectedIndex = prFrmSettings.CboRsp3.SelectedIndex
        End If
    End Sub

    Private Sub CboSafetyFrequency_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboSafetyFrequency.SelectedIndexChanged
        prFrmSettings.CboSafetyFrequency_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboSafetyFrequency.SelectedIndex <> CboSafetyFrequency.SelectedIndex Then
            CboSafetyFrequency.SelectedIndex = prFrmSettings.CboSafetyFrequency.SelectedIndex
        End If
    End Sub

    Private Sub CboTargetVolume_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboTargetVolume.SelectedIndexChanged
        ' The settings view's control is CboTVolume, so this pair differs in name between the two
        ' forms, like the min and max inspiration time pairs below.
        prFrmSettings.CboTVolume_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboTVolume.SelectedIndex <> CboTargetVolume.SelectedIndex Then
            CboTargetVolume.SelectedIndex = prFrmSettings.CboTVolume.SelectedIndex
        End If
        Dim additionalPressureRow As ParameterControl = CType(m_parameterCtrlList.Item( _
                        ParameterCtrlNames.AdditionalPressure), _
                        ParameterControl)

        ' Runs after the copy-back, so it uses the index the settings view settled on. Selecting
        ' the first target-volume entry disables the additional-pressure panel with its label and
        ' combo, and any other entry enables it again.
        If CboTargetVolume.SelectedIndex = 0 Then
            additionalPressureRow.PanelControl.Enabled = False
        Else
            additionalPressureRow.PanelControl.Enabled = True
        End If
    End Sub

    Private Sub CboAddPressure_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboAddPressure.SelectedIndexChanged
        prFrmSettings.CboAddPressure_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboAddPressure.SelectedIndex <> CboAddPressure.SelectedIndex Then
            CboAddPressure.SelectedIndex = prFrmSettings.CboAddPressure.SelectedIndex
        End If
    End Sub

    Private Sub CboMinInspiTime_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboMinInspiTime.SelectedIndexChanged
        ' The settings view's members are CboMinInspTime and CboMaxInspTime, unlike the popup's
        ' CboMinInspiTime and CboMaxInspiTime.
        prFrmSettings.CboMinInspTime_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboMinInspTime.SelectedIndex <> CboMinInspiTime.SelectedIndex Then
            CboMinInspiTime.SelectedIndex = prFrmSettings.CboMinInspTime.SelectedIndex
        End If
    End Sub

    Private Sub CboMaxInspiTime_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboMaxInspiTime.SelectedIndexChanged
        prFrmSettings.CboMaxInspTime_SelectedIndexChanged(sender, e)
        If prFrmSettings.CboMaxInspTime.SelectedIndex <> CboMaxInspiTime.SelectedIndex Then
            CboMaxInspiTime.SelectedIndex = prFrmSettings.CboMaxInspTime.SelectedIndex
        End If
    End Sub

    Private Sub CboIFlex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboIFLEX.SelectedIndexChanged
        ' For the device IDs listed, the popup's IFlex combo stands for the settings view's IFlex
        ' resistance combo; for every other device it mirrors CboIFLEX there.
        Dim DeviceID As String = DeviceModel.getInstance.CurrentDevice.ID
        If DeviceID = AcceptedDevices.POINT2AUTOCPAP.ID _
        OrElse DeviceID = AcceptedDevices.POINT2CPAP.ID _
        OrElse DeviceID = AcceptedDevices.CARAAUTOCPAP.ID _
        OrElse DeviceID = AcceptedDevices.CARACPAP.ID _
        OrElse DeviceID = AcceptedDevices.PRUEFENPOINT2.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALAUTOCPAP.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALCPAP.ID _
        OrElse DeviceID = AcceptedDevices.POINT2ST20.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALST20.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALS20.ID _
        OrElse DeviceID = AcceptedDevices.POINT2S20.ID _
        OrElse DeviceID = AcceptedDevices.POINT2ST25.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALST25.ID Then
            prFrmSettings.CboIFlexResistance_SelectedIndexChanged(sender, e)
            If prFrmSettings.CboIFlexResistance.SelectedIndex <> CboIFLEX.SelectedIndex Then
                CboIFLEX.SelectedIndex = prFrmSettings.CboIFlexResistance.SelectedIndex
            End If
        Else
            prFrmSettings.CboIFLEX_SelectedIndexChanged(sender, e)
            If prFrmSettings.CboIFLEX.SelectedIndex <> CboIFLEX.SelectedIndex Then
                CboIFLEX.SelectedIndex = prFrmSettings.CboIFLEX.SelectedIndex
            End If
        End If
    End Sub

    Private Sub CboEFlex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboEFLEX.SelectedIndexChanged
        ' Tests the same thirteen device IDs as CboIFlex_SelectedIndexChanged, in a different
        ' order, so a device added to one list must be added to the other.
        Dim DeviceID As String = DeviceModel.getInstance.CurrentDevice.ID
        If DeviceID = AcceptedDevices.POINT2AUTOCPAP.ID _
        OrElse DeviceID = AcceptedDevices.POINT2CPAP.ID _
        OrElse DeviceID = AcceptedDevices.CARAAUTOCPAP.ID _
        OrElse DeviceID = AcceptedDevices.CARACPAP.ID _
        OrElse DeviceID = AcceptedDevices.PRUEFENPOINT2.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALAUTOCPAP.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALCPAP.ID _
        OrElse DeviceID = AcceptedDevices.POINT2ST20.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALST20.ID _
        OrElse DeviceID = AcceptedDevices.POINT2S20.ID _
        OrElse DeviceID = AcceptedDevices.POINT2ST25.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALST25.ID _
        OrElse DeviceID = AcceptedDevices.ATMOVITALS20.ID Then
            prFrmSettings.CboEFlexResistance_SelectedIndexChanged(sender, e)
            If prFrmSettings.CboEFlexResistance.SelectedIndex <> CboEFLEX.SelectedIndex Then
                CboEFLEX.SelectedIndex = prFrmSettings.CboEFlexResistance.SelectedIndex
            End If
        Else
            prFrmSettings.CboEFLEX_SelectedIndexChanged(sender, e)
            If prFrmSettings.CboEFLEX.SelectedIndex <> CboEFLEX.SelectedIndex Then
                CboEFLEX.SelectedIndex = prFrmSettings.CboEFLEX.SelectedIndex
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The key must be registered in addParameterCtrls. A changed row only moves on screen at the
    ''' next alignControls call. The settings view's row of the same name is shown or hidden with it.
    ''' </summary>
    Public Sub setParameterVisible(ByVal parameterCtrlKey As ParameterCtrlNames, Optional ByVal visible As Boolean = True)
        Dim aParameterCtrl As ParameterControl = CType(Me.m_parameterCtrlList.Item(parameterCtrlKey), ParameterControl)
        aParameterCtrl.Visible = visible
        ' Controls.Find searches the whole settings view by name and returns every match, so each
        ' control there sharing this panel's Name is shown or hidden.
        For Each row As Control In prFrmSettings.Controls.Find(aParameterCtrl.PanelControl.Name, True)
            row.Visible = visible
        Next
    End Sub

    ''' <summary>
    ''' Room for one row, the button panel and the title bar: with a 40 px button panel and a 23 px
    ''' caption this is 32 + 40 + 23 = 95 px.
    ''' </summary>
    Private Function getMinimalHeight() As Integer
        Return PARAMETER_PANEL_HEIGHT + Me.PnlButtons.Height + SystemInformation.CaptionHeight
    End Function

    ''' <summary>
    ''' Works in two passes over the rows in enum order: the first places and sizes the visible
    ''' panels and finds the widest label, and the second gives every visible label that width and
    ''' places the value controls after it. Hidden rows keep their old bounds.
    ''' </summary>
    Public Sub alignControls()
        Try
            Me.SuspendLayout()

            PnlParameters.Location = New Point(0, 0)
            Dim yDiff As Integer = 2

            ' Dimensionen berechnen
            Dim yPos As Integer = yDiff
            Dim scrollbarWidth As Integer = 0

            ' scrollbar width
            If FormsTools.IsVerticalScrollBarVisible(PnlParameters) Then
                scrollbarWidth = SystemInformation.VerticalScrollBarWidth
            End If

            ' höcxhste label suchen und schon mal die größe setzen
            ' allen label das höschte common schriftgröße geben

            Dim labelWidth As Integer

            m_maxLabelWidth = 0
            For Each aParameterCtrlName As ParameterCtrlNames In [Enum].GetValues(GetType(ParameterCtrlNames))
                Dim aParameterCtrl As ParameterControl = CType(Me.m_parameterCtrlList.Item(aParameterCtrlName), ParameterControl)

                If aParameterCtrl.Visible Then
                    ' Visible rows are packed with no gaps for hidden ones: with yDiff 2, three
                    ' visible rows land at y = 2, 36 and 70, since each step adds 32 + 2.
                    aParameterCtrl.PanelControl.Location = New Point(Me.m_xDiff, yPos)
                    aParameterCtrl.PanelControl.Size = New Size( _
                        PnlParameters.Width - (scrollbarWidth + (2 * Me.m_xDiff)), _
                        PARAMETER_PANEL_HEIGHT _
                    )
                    labelWidth = gui.ViewUtils.getLabelSize(aParameterCtrl.LabelControl).Width
                    If Me.m_maxLabelWidth < labelWidth Then
                        Me.m_maxLabelWidth = labelWidth
                    End If
                    yPos = yPos + aParameterCtrl.PanelControl.Size.Height + yDiff
                End If
            Next
            ' One extra pixel of label width.
            Me.m_maxLabelWidth = Me.m_maxLabelWidth + 1

            For Each aParameterCtrlName As ParameterCtrlNames In [Enum].GetValues(GetType(ParameterCtrlNames))
                Dim aParameterCtrl As ParameterControl = CType(Me.m_parameterCtrlList.Item( _
                    aParameterCtrlName _
                ), ParameterControl)

                If aParameterCtrl.Visible Then
                    ' The label is centred vertically in the 32 px panel: a 13 px label gives (32
                    ' - 13) / 2 = 9.5, which the conversion to Integer rounds to even, giving 10.
                    aParameterCtrl.LabelControl.Location = New Point( _
                        Me.m_xDiff, _
                        (aParameterCtrl.PanelControl.Size.Height - aParameterCtrl.LabelControl.Size.Height) / 2 _
                    )
                    aParameterCtrl.LabelControl.Size = New Size(Me.m_maxLabelWidth, aParameterCtrl.LabelControl.Size.Height)

                    ' The value column starts at m_xDiff + m_maxLabelWidth + m_xDiff. With a 121
                    ' px widest label and a 300 px panel it starts at x = 125 and is 300 - (121 +
                    ' 6) = 173 px wide, ending at 298 and leaving an m_xDiff margin on the right.
                    aParameterCtrl.ValueControl.Location = New Point(aParameterCtrl.LabelControl.Location.X + Me.m_maxLabelWidth + Me.m_xDiff, (aParameterCtrl.PanelControl.Size.Height - aParameterCtrl.ValueControl.Size.Height) / 2)
                    aParameterCtrl.ValueControl.Size = _
                        New Size( _
                            (aParameterCtrl.PanelControl.Size.Width - (Me.m_maxLabelWidth + (3 * Me.m_xDiff))), _
                            aParameterCtrl.ValueControl.Size.Height _
                        )
                End If
            Next

            Me.ResumeLayout()
        Catch ex As Exception
            log.ErrorFormat("error while align controls " + ex.Message, "FrmParameter")
        End Try
    End Sub

    ''' <summary>
    ''' Closing is cancelled and the form hidden, so the instance keeps its rows, listeners and
    ''' m_loadedBefore; the next show therefore skips the first-load setup.
    ''' </summary>
    Private Sub FrmParameter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Forwards to the settings view's BtnPress5_Click. Unlike the combos, nothing is copied back
    ''' from the settings view afterwards.
    ''' </summary>
    Private Sub BtnPress5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        prFrmSettings.BtnPress5_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Every move updates FrmParaLocation and every resize FrmParaSize, which the first load of a
    ''' later instance reads back.
    ''' </summary>
    Public Sub FrmParameter_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LocationChanged
        FrmParaLocation = Me.Location
    End Sub

    Public Sub FrmParameter_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        FrmParaSize = Me.Size
    End Sub

    Private Sub ParaClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Close is turned into Hide by FrmParameter_Closing.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Switches the device's turbine only when the current device is online and its data source is
    ''' the CPAP group. In the other case the user is offered a device search, and with no current
    ''' device nothing happens.
    ''' </summary>
    Private Sub BtnBlower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBlower.Click
        Try
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                With DeviceModel.getInstance.CurrentDevice
                    If (.OnlineState = OnlineState.ONLINE) And (.DataSource Is DeviceGroup.CPAP) Then
                        'Deaktivieren für xcpap
                        If Not .IsCIProtocoll Then
                            ' The AutoState check applies only to devices without the CI protocol
                            ' whose software version is below the one compared here and whose ID
                            ' is not the one listed. When AutoState is 1, a message is shown and
                            ' the turbine is left as it is.
                            If Not (.SoftwareVersion >= Convert.ToSingle(1.77) Or .ID.Equals(AcceptedDevices.POINT.ID)) Then
                                ' Is Power off turbine
                                If prDeviceHandle.DevicePara(ParaNames.AutoState).Value = 1 Then
                                    MsgBox(PRFrmMain.IniLng(41), MsgBoxStyle.Exclamation, ProgName)
                                    Me.BtnBlower.Enabled = True
                                    Exit Sub
                                End If
                            End If
                        End If

                        ' The button stays disabled while the command runs, and the Finally block
                        ' enables it again even if TurbineONOFF throws.
                        Me.BtnBlower.Enabled = False

                        DeviceModel.getInstance.PortCommunication.engageCurPort()

                        Try
                            ' Sends the opposite of the last known blower state: 0 when
                            ' prDeviceHandle reports it on, 1 otherwise.
                            Dim TurbONOFF As Byte = 1
                            If prDeviceHandle.PrBlowerState = True Then
                                TurbONOFF = 0
                            End If

                            prDeviceHandle.TurbineONOFF(TurbONOFF)
                        Finally
                            ' The port engaged above is released only when RealTimeTransfer is
                            ' off; during a real-time transfer it stays engaged.
                            If Not RealTimeTransfer Then
                                DeviceModel.getInstance.PortCommunication.disengageCurPort()
                            End If

                            Application.DoEvents()
                            Me.BtnBlower.Enabled = True
                        End Try

                    Else
                        ' Yes runs PRFrmMain's search menu handler and re-enables the button; No
                        ' changes nothing.
                        If (MsgBox(PRFrmMain.IniLng(7) + ControlChars.CrLf + PRFrmMain.IniLng(25), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.Yes) Then
                            PRFrmMain.MnuASearch_Click(sender, e)
                            Me.BtnBlower.Enabled = True
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            log.ErrorFormat("BtnBlower_Click, " + ex.ToString(), "FrmParameter.vb")
        End Try
    End Sub


#End Region

End Class
