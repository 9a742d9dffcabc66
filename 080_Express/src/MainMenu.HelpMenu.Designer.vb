Partial Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Public WithEvents MNUWebHomePage As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MNUWebTechSupport As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MNUWebUpdateCheck As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MNUGoOnline As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MNUHELP As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
