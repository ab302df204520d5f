' Sets the form up as a borderless MDI child that fills the main form, and frees its component
' container when disposed.
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Member"
    Private IntroInfo(2) As String
    Private m_hasToCalculateRatio As Boolean = True
#End Region

    Public Sub New()
        InitializeComponent()
        MdiParent = CType(Deklarationen.PRFrmMain, System.Windows.Forms.Form)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        IsInitialized = False
        IsDesignViewRunning = False
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when disposing is true; base disposal runs in every case.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
