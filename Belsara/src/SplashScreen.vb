Option Strict On
Option Explicit On

''' <summary>
''' The start-up splash. Root shows it before the slow set-up; once the message loop runs and the
''' given time has passed, it raises CloseSplash and Root closes it.
''' </summary>
Friend Class SplashScreen
    Inherits System.Windows.Forms.Form

    Public Event CloseSplash()

    Private WithEvents _closeTimer As System.Windows.Forms.Timer = Nothing
    Private _root As Root = Nothing

    Public Sub New(ByVal root As Root, ByVal milliseconds As Integer)
        MyBase.New()
        _root = root

        Dim image As Image = Properties.Resources.think_gaia_japanese_lorvolin
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.BackColor = Color.White
        Me.BackgroundImage = image
        Me.BackgroundImageLayout = ImageLayout.Center
        Me.ClientSize = New Size(Math.Max(image.Width, 400), Math.Max(image.Height, 240))
        Me.Text = Application.ProductName

        Dim versionLabel As New Label()
        versionLabel.AutoSize = False
        versionLabel.Dock = DockStyle.Bottom
        versionLabel.Height = 24
        versionLabel.BackColor = Color.Transparent
        versionLabel.TextAlign = ContentAlignment.MiddleRight
        versionLabel.Text = Application.ProductName & "  Ver." & root.MajorAndMinorVersion
        Me.Controls.Add(versionLabel)

        _closeTimer = New System.Windows.Forms.Timer()
        _closeTimer.Interval = Math.Max(milliseconds, 1)
        _closeTimer.Start()
    End Sub

    Private Sub _closeTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _closeTimer.Tick
        ' Ticks only once the message loop runs, that is after the main window has started.
        _closeTimer.Stop()
        RaiseEvent CloseSplash()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _closeTimer IsNot Nothing Then
            _closeTimer.Dispose()
            _closeTimer = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
