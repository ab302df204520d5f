''' <summary>
''' Port choice for a manual firmware update (FrmUpdate). The form is created once and shown
''' again for each manual update; the port list is read anew each time it is shown. After OK
''' the chosen port is read through SelectedPortInfo.
''' </summary>
Public Class FrmManualUpdateDialog
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The ports offered, in the order of the combo's items (CommDeviceInfo entries).
    ''' </summary>
    Private m_portList As IList = New ArrayList

    Public Sub New()
        InitializeComponent()
        ' fügt der Titelleiste ein Icon hinzu
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon()
    End Sub

    ''' <summary>
    ''' The port chosen with OK; Nothing while no port is selected.
    ''' </summary>
    Public ReadOnly Property SelectedPortInfo() As devicecom.CommDevice
        Get
            If CboPorts.SelectedIndex >= 0 And CboPorts.SelectedIndex < m_portList.Count Then
                Return CType(m_portList(CboPorts.SelectedIndex), devicecom.CommDevice)
            End If
            Return Nothing
        End Get
    End Property

    Private Sub FrmManualUpdateDialog_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            InitControls()
            fillPortList()
        End If
    End Sub

    Private Sub InitControls()
        Try
            Me.Text = common.ResourceTools.getResourceString(PRFrmMain.BootLng, 0, "Update")
            LblPort.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 16, "COM Port")
            BtnOK.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
            BtnCancel.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
        Catch ex As Exception
            log.ErrorFormat("error in Method InitControls " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Offers the ports the updater searches (devicecom.CommFactory.getComInterfaceList(True)). OK stays
    ''' disabled while no port exists.
    ''' </summary>
    Private Sub fillPortList()
        Try
            m_portList = devicecom.CommFactory.getComInterfaceList(True)
            If m_portList Is Nothing Then
                m_portList = New ArrayList
            End If
            CboPorts.Items.Clear()
            For Each aPort As devicecom.CommDeviceInfo In m_portList
                If aPort.Description Is Nothing OrElse aPort.Description.Length = 0 Then
                    CboPorts.Items.Add(aPort.Serial)
                Else
                    CboPorts.Items.Add(aPort.Serial & " (" & aPort.Description & ")")
                End If
            Next
            If CboPorts.Items.Count > 0 Then
                CboPorts.SelectedIndex = 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while listing the ports " & ex.ToString, ex.StackTrace)
        End Try
        BtnOK.Enabled = CboPorts.SelectedIndex >= 0
    End Sub

    Private Sub CboPorts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboPorts.SelectedIndexChanged
        BtnOK.Enabled = CboPorts.SelectedIndex >= 0
    End Sub

End Class
