' The entry point sets Windows Forms rendering defaults, then builds the application root from the
' arguments and runs it.
Imports Belsara
Namespace Global.Talvato
Module Program

  <STAThread()>
  Public Sub Main(ByVal args() As String)
    System.Windows.Forms.Application.EnableVisualStyles()
    System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
    Dim app As New Belsara.Root(args)
    app.Run()
  End Sub

End Module
End Namespace
