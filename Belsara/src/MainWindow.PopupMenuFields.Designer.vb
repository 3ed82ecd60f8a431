Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    Private WithEvents popupCutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents popupCopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents popupPasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents popupLengthHeightSeparator As System.Windows.Forms.ToolStripSeparator
    Private WithEvents popupDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents popupPropertySeparator As System.Windows.Forms.ToolStripSeparator
End Class
