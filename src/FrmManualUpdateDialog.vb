''' <summary>
''' Port choice for a manual firmware update (FrmUpdate): the port dialog of the manual device
''' search, offering the ports the updater searches. The form is created once and shown again for
''' each manual update; the port list is read anew each time it is shown. After OK the chosen port
''' is read through SelectedPortInfo.
''' </summary>
Public Class FrmManualUpdateDialog
    Inherits FrmComPorts
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The port chosen with OK; Nothing while no port is selected.
    ''' </summary>
    Public ReadOnly Property SelectedPortInfo() As devicecom.CommDevice
        Get
            If CboComPorts.SelectedIndex >= 0 And CboComPorts.SelectedIndex < ComPortList.Count Then
                Return CType(ComPortList(CboComPorts.SelectedIndex), devicecom.CommDevice)
            End If
            Return Nothing
        End Get
    End Property

    Private Sub FrmManualUpdateDialog_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            InitControls()
            fillPortList(True)
        End If
    End Sub

    Private Sub InitControls()
        Try
            Me.Text = common.ResourceTools.getResourceString(PRFrmMain.BootLng, 0, "Update")
            LblComPort.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 16, "COM Port")
            BtnOK.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
            BtnCancel.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
        Catch ex As Exception
            log.ErrorFormat("error in Method InitControls " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

End Class
