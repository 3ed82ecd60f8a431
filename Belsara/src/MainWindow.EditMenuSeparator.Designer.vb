Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    Private WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
End Class
