''' <summary>
''' About box, opened from the menu entry About: shows the program name and its version.
''' </summary>
Public Class FrmInfo
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New()
        InitializeComponent()
        ' fügt der Titelleiste ein Icon hinzu
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon()

        InitControls()
    End Sub

    Private Sub InitControls()
        Try
            Me.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 14, "About")
            BtnOK.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")

            LblProgName.Text = ProgName
            ' The same version text the main window shows; the plain product version where that
            ' text cannot be formed (it needs four version parts).
            Dim versionText As String = PRFrmMain.GetProductVersion()
            If versionText.Length = 0 Then
                versionText = Application.ProductVersion
            End If
            LblVersion.Text = "Version " & versionText

            If Me.Icon IsNot Nothing Then
                PicLogo.Image = Me.Icon.ToBitmap()
            End If
        Catch ex As Exception
            log.ErrorFormat("error in Method InitControls " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub

End Class
