''' <summary>
''' Service login, opened from the menu Service > Login. The user picks the service level that the
''' views, menus and printouts read from Deklarationen.ServiceMode (0 = normal use, 1 = service,
''' 2 = internal; 2 also switches the therapy time filter to INTERN, as the ini file does), and
''' whether the level is kept in the ini file for the next start (Deklarationen.ServiceAuto).
''' The level is a plain choice: the program holds no password or key for it.
''' </summary>
Public Class FrmService
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New()
        InitializeComponent()
        ' fügt der Titelleiste ein Icon hinzu
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon()

        InitControls()
    End Sub

    ''' <summary>
    ''' Captions come from the language resources where the menu has them, with English as
    ''' fallback. The combo starts at the current level.
    ''' </summary>
    Private Sub InitControls()
        Try
            Me.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 24, "Service") & " - " & common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 25, "Login")
            LblLevel.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 24, "Service")
            BtnOK.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
            BtnCancel.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")

            ' The item index is the service level.
            CboLevel.Items.Clear()
            CboLevel.Items.Add("User")
            CboLevel.Items.Add("Service")
            CboLevel.Items.Add("Intern")
            If ServiceMode >= 0 And ServiceMode < CboLevel.Items.Count Then
                CboLevel.SelectedIndex = ServiceMode
            Else
                CboLevel.SelectedIndex = 0
            End If

            ' With the box checked the level is stored in the ini file and restored at the next start.
            ChkAuto.Text = "Keep login at next start"
            ChkAuto.Checked = ServiceAuto
        Catch ex As Exception
            log.ErrorFormat("error in Method InitControls " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the chosen level and writes the ini file, so that with ServiceAuto the next start
    ''' opens at the same level (FrmMain.WriteIniFile stores ServiceMode only then).
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Try
            ServiceMode = CboLevel.SelectedIndex
            ServiceAuto = ChkAuto.Checked
            If ServiceMode = ServiceType.SVC_HIGH Then
                devicelog.DeviceLogs.TherapyTimeFilter = devicelog.EnumTherapyTimeFilter.INTERN
            Else
                devicelog.DeviceLogs.TherapyTimeFilter = devicelog.EnumTherapyTimeFilter.NORMAL
            End If
            log.InfoFormat("service login, level {0}", ServiceMode)
            PRFrmMain.WriteIniFile()
        Catch ex As Exception
            log.ErrorFormat("error in Method BtnOK_Click " & ex.ToString, ex.StackTrace)
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
