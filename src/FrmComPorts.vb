''' <summary>
''' Manual device search: the user picks the port to probe. The caller reads the choice as
''' ComPortList(CboComPorts.SelectedIndex) after OK.
''' </summary>
Public Class FrmComPorts
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The ports offered, in the order of the combo's items (CommDeviceInfo entries).
    ''' </summary>
    Private m_comPortList As IList = New ArrayList

    Protected Sub New()
        InitializeComponent()
        ' fügt der Titelleiste ein Icon hinzu
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon()
    End Sub

    Public Sub New(ByVal okText As String, ByVal cancelText As String, ByVal portLabel As String, ByVal caption As String)
        Me.New()
        BtnOK.Text = okText
        BtnCancel.Text = cancelText
        LblComPort.Text = portLabel
        Me.Text = caption

        fillPortList(False)
    End Sub

    Public ReadOnly Property ComPortList() As IList
        Get
            Return m_comPortList
        End Get
    End Property

    ''' <summary>
    ''' Offers the ports the automatic search probes, or with forUpdate those the updater searches
    ''' (devicecom.CommFactory.getComInterfaceList). OK stays disabled while no port exists.
    ''' </summary>
    Protected Sub fillPortList(ByVal forUpdate As Boolean)
        Try
            m_comPortList = devicecom.CommFactory.getComInterfaceList(forUpdate)
            If m_comPortList Is Nothing Then
                m_comPortList = New ArrayList
            End If
            CboComPorts.Items.Clear()
            For Each aPort As devicecom.CommDeviceInfo In m_comPortList
                ' A port is shown by its name, with the description when there is one.
                If aPort.Description Is Nothing OrElse aPort.Description.Length = 0 Then
                    CboComPorts.Items.Add(aPort.Serial)
                Else
                    CboComPorts.Items.Add(aPort.Serial & " (" & aPort.Description & ")")
                End If
            Next
            If CboComPorts.Items.Count > 0 Then
                CboComPorts.SelectedIndex = 0
            End If
        Catch ex As Exception
            log.ErrorFormat("error while listing the ports " & ex.ToString, ex.StackTrace)
        End Try
        BtnOK.Enabled = CboComPorts.SelectedIndex >= 0
    End Sub

    Private Sub CboComPorts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboComPorts.SelectedIndexChanged
        BtnOK.Enabled = CboComPorts.SelectedIndex >= 0
    End Sub

End Class
