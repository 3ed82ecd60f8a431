Namespace DialogObjects
''' <summary>
''' 情報ダイアログ：製品名とバージョンを表示する。
''' </summary>
Friend Class AboutDialog
    Inherits DialogBase

    Friend WithEvents productLabel As System.Windows.Forms.Label
    Friend WithEvents versionLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' It is both AcceptButton and CancelButton, so Enter and Esc both close the dialog with OK.
    ''' </summary>
    Friend WithEvents OK_Button As System.Windows.Forms.Button

    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        InitializeComponent()
        InitializeForm()

        ' Set after InitializeComponent creates the labels; the text comes from the running
        ' assembly's product name and version.
        Me.Text = Application.ProductName
        Me.productLabel.Text = Application.ProductName
        Me.versionLabel.Text = "Version " & Application.ProductVersion
    End Sub

    Private Sub InitializeComponent()
        Me.productLabel = New System.Windows.Forms.Label()
        Me.versionLabel = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'productLabel
        '
        Me.productLabel.AutoSize = True
        Me.productLabel.Location = New System.Drawing.Point(16, 16)
        Me.productLabel.Name = "productLabel"
        '
        'versionLabel
        '
        Me.versionLabel.AutoSize = True
        Me.versionLabel.Location = New System.Drawing.Point(16, 40)
        Me.versionLabel.Name = "versionLabel"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(189, 72)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'AboutDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(280, 108)
        Me.Controls.Add(Me.productLabel)
        Me.Controls.Add(Me.versionLabel)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
End Namespace
