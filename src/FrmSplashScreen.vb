''' <summary>
''' Splash form that, on load, shows only the TRENDset logo panel and fills its version label with
''' the application's version.
''' </summary>
Public NotInheritable Class FrmSplashScreen

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PnlHULLogo.Visible = False
        PnlTRENDsetLogo.Visible = False

        'Choose the Logo that should be shown.
        PnlTRENDsetLogo.Visible = True
        ' The label's design-time text is the format string; its placeholders {0} to {3} receive
        ' Major, Minor, Build and Revision in that order.
        LblVersionTRENDset.Text = String.Format(LblVersionTRENDset.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
    End Sub

    
End Class
