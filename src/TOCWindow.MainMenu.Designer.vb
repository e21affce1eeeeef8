Partial Class TOCWindow
    Inherits System.Windows.Forms.UserControl

    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuNewPageLayout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPageLayout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPageLayoutSpace As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuNewBookLayout As System.Windows.Forms.ToolStripMenuItem
End Class
