Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.Utilitys

Namespace DocumentTests

    ''' <summary>
    ''' The program as Root.Run sets it up (text manager, temporary files, settings, documents,
    ''' dialogs, main window with its drawing wrapper and the master data loaded by the window's
    ''' Load), without the splash screen and the message loop. One instance serves the whole test
    ''' run, because the master data and the window are made once.
    ''' </summary>
    Friend Class ProgramHost
        Inherits Root

        Private Shared _instance As ProgramHost = Nothing
        Private Shared ReadOnly _lock As New Object

        Public Shared ReadOnly Property Instance As ProgramHost
            Get
                SyncLock _lock
                    If _instance Is Nothing Then _instance = New ProgramHost()
                    Return _instance
                End SyncLock
            End Get
        End Property

        Private Sub New()
            MyBase.New(New String() {})
            Me._textManager = New TextManager(LanguageKeys.Japanese_Lorvolin)
            Me._helpProvider = New HelpProvider()
            Me._temporaryFiles = New TemporaryFiles()
            Me._appConfig = New AppConfig(Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests", Guid.NewGuid().ToString("N")))
            Me._documents = New Documents(Me)
            Me._dialogs = New Dialogs(Me)
            Me._mainWindow = New MainWindow(Me, "")
            ' Showing the window runs its Load (master data) and, once shown, its first
            ' activation (image manager).
            Me._mainWindow.Show()
            Application.DoEvents()
            If Me._imageManager Is Nothing Then CallMainWindow("OnActivated", EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' File ▸ New: the main window's OpenDocument and RefreshSystemTabAndSdoPages, which add the
        ''' first system and its drawing page and activate it.
        ''' </summary>
        Public Function NewDocument() As Document
            CallMainWindow("OpenDocument", String.Empty, True, True)
            CallMainWindow("RefreshSystemTabAndSdoPages", True)
            Return Me.ActiveDocument
        End Function

        ''' <summary>
        ''' File ▸ Open through the main window's OpenDocument.
        ''' </summary>
        Public Function OpenDocument(ByVal filePath As String) As Document
            CallMainWindow("OpenDocument", filePath, False, True)
            CallMainWindow("RefreshSystemTabAndSdoPages", False)
            Return Me.ActiveDocument
        End Function

        Private Function CallMainWindow(ByVal name As String, ByVal ParamArray args() As Object) As Object
            Dim m As MethodInfo = GetType(MainWindow).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            Try
                Return m.Invoke(Me._mainWindow, args)
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        End Function

    End Class

End Namespace
