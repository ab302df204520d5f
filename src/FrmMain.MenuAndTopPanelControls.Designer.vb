Partial Class FrmMain
    Inherits System.Windows.Forms.Form

#Region " WinForm Designer "

    Friend WithEvents MnuReadParameters As System.Windows.Forms.MenuItem
    Friend WithEvents MnuReadPatientData As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDeleteAndFactory As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDeleteMemory As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRestoreFactory As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDeletePatientData As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents PnlTop As System.Windows.Forms.Panel
    Friend WithEvents LblDeviceName As System.Windows.Forms.Label
    Friend WithEvents LblActualView As System.Windows.Forms.Label
    Friend WithEvents LblOnline As System.Windows.Forms.Label
    Friend WithEvents PicHUL As System.Windows.Forms.PictureBox
    Friend WithEvents PnlRedMenuLeft As System.Windows.Forms.Panel
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuASearch As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSDsearch As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDATAbox As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSDFormat As System.Windows.Forms.MenuItem

#End Region
End Class
