Partial Class TOCWindow
    Inherits System.Windows.Forms.UserControl

#Region "Windows Form Designer generated code"
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
#End Region
End Class
