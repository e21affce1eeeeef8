Partial Class TOCWindow
  Inherits System.Windows.Forms.UserControl

  Public WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class
