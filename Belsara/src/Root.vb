' Acts as the application root: the constructor derives major and minor version strings from the
' product version, builds a per-user data folder path under series, program and version folders,
' and keeps the first command-line argument and the default printer name. Run then creates the
' shared services in a fixed order and shows the main window in the message loop. When that loop
' ends, Run disposes the services and clears their fields. Other objects reach the services
' through its properties, and they can raise ActiveSystemChanged through OnActiveSystemChanged.
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports Belsara.DocumentObjects
Imports Belsara.DialogObjects
Imports Belsara.Utilitys


Class Root

  'Define las constantes usadas por la aplicación
  Protected Class Constants

    ''' <summary>
    ''' These two names become the first two folders under the local application data path built in
    ''' Initialize.
    ''' </summary>
    Public Shared ReadOnly programSeriesNameFolder As String = "Lorvolin"
    Public Shared ReadOnly ProgramName As String = "PPGDS"

    Public Shared ReadOnly InstallFolderRegistryName As String = "InstallFolder"

    Public Shared ReadOnly ProductName As String = "PPGDS"
    ''' <summary>
    ''' Assigned in Run as the help provider's HelpNamespace.
    ''' </summary>
    Public Shared ReadOnly HelpFileName As String = "Ppg30jp.chm"

    ''' <summary>
    ''' A private constructor keeps the holder from being instantiated, so its members are read
    ''' through the class name.
    ''' </summary>
    Private Sub New()
    End Sub


  End Class

  Public Delegate Sub ActiveSystemChangedEventHandler(ByVal activeSystem As TubingSystem)
  ''' <summary>
  ''' Raised only through OnActiveSystemChanged.
  ''' </summary>
  Public Event ActiveSystemChanged As ActiveSystemChangedEventHandler

#Region " Variables y Constantes usadas por Root "

  Protected _majorVersion As String = ""
  Protected _minorVersion As String = ""

  Protected _localApplicationDataFolderPath As String = ""

  Protected _commandLineFilePath As String = ""
  Protected _activePrinterName As String = ""

  ''' <summary>
  ''' WithEvents makes _splashScreen_CloseSplash follow whatever splash instance this field holds,
  ''' including one assigned through the SplashScreen property.
  ''' </summary>
  Protected WithEvents _splashScreen As SplashScreen = Nothing
  Protected _helpProvider As HelpProvider = Nothing
  Protected _temporaryFiles As TemporaryFiles = Nothing
  Protected _appConfig As AppConfig = Nothing
  Protected _documents As Documents = Nothing
  Protected _dialogs As Dialogs = Nothing
  ''' <summary>
  ''' These services are created in Run and set back to Nothing after the message loop, so their
  ''' properties return Nothing before Run and after shutdown.
  ''' </summary>
  Protected _mainWindow As MainWindow = Nothing
  Protected _textManager As TextManager = Nothing
  Protected _imageManager As ImageManager = Nothing

#End Region

#Region " Constructor "

  Public Sub New(ByVal args() As String)
    MyBase.New()

    ' Initialize runs here, so the version, data path, command-line path and printer name are
    ' ready before Run needs them.
    Me.Initialize(args)


  End Sub

#End Region

#Region " Inicialización "

  'Inicializa las opciones que buscan en el registro
  Protected Sub Initialize(ByVal args() As String)
    Dim n1, n2 As Integer
    n1 = Application.ProductVersion.IndexOf(".")
    n2 = Application.ProductVersion.IndexOf(".", n1 + 1)
    Me._majorVersion = Application.ProductVersion.Substring(0, n1)
    Me._minorVersion = Application.ProductVersion.Substring(n1 + 1, n2 - n1 - 1)

    'Cambio el valor de la values para los datos del programa
    Me._localApplicationDataFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    'Incluyo la carpeta de la serie del programa
    Me._localApplicationDataFolderPath = System.IO.Path.Combine(Me._localApplicationDataFolderPath, Root.Constants.programSeriesNameFolder)
    'Incluyo la carpeta del nombre del programa
    Me._localApplicationDataFolderPath = System.IO.Path.Combine(Me._localApplicationDataFolderPath, Root.Constants.ProgramName)
    'Incluyo la carpeta de la versión
    Me._localApplicationDataFolderPath = System.IO.Path.Combine(Me._localApplicationDataFolderPath, Me.MajorAndMinorVersion)

    ' Only the first argument is kept. With no arguments the path stays an empty string.
    If args.Length > 0 Then
      Me._commandLineFilePath = args(0)
    End If

    'Table 3.18 - TX0105 // 2  Modificacion en la impresión
    'Si hay alguna impresora instalada se configura la impresión predeterminada.
    If PrinterSettings.InstalledPrinters.Count > 0 Then
      'Obtiene el objeto para leer o modificar opciones de impresión
      Dim pd As New System.Drawing.Printing.PrintDocument
      ' A new PrintDocument starts with the default printer's settings, so this records the
      ' default printer. With no printers installed, the name stays empty.
      _activePrinterName = pd.PrinterSettings.PrinterName
    End If

  End Sub

#End Region

#Region " Properties "


  Public ReadOnly Property MajorVersion() As String
    Get
      Return Me._majorVersion
    End Get
  End Property

  Public ReadOnly Property MinorVersion() As String
    Get
      Return Me._minorVersion
    End Get
  End Property

  Public ReadOnly Property MajorAndMinorVersion() As String
    Get
      ' For example "1.2". Initialize reads this only after both fields are set, and uses it as
      ' the last folder of the data path.
      Return _majorVersion & "." & _minorVersion
    End Get
  End Property

  Public ReadOnly Property LocalApplicationDataFolderPath() As String
    Get
      Return Me._localApplicationDataFolderPath
    End Get
  End Property

  Public ReadOnly Property CommandLineFilePath() As String
    Get
      Return Me._commandLineFilePath
    End Get
  End Property

  Public Property ActivePrinterName() As String
    Get
      Return _activePrinterName
    End Get
    Set(ByVal value As String)
      _activePrinterName = value
    End Set
  End Property

#End Region


#Region " Start-up management "

  ''' <summary>
  ''' TextManager comes first, before the splash screen that receives this object. Refresh paints
  ''' the splash at once, because no message loop is running yet. Documents and Dialogs are built
  ''' after the services they may reach through this object.
  ''' </summary>
  Friend Sub Run()

    'Inicializa el administrador de recursos de la aplicación
    Me._textManager = New TextManager(LanguageKeys.Japanese_Lorvolin)
    '
    Me._splashScreen = New SplashScreen(Me, 500)
    Me._splashScreen.Show()
    Me._splashScreen.Refresh()

    Me._helpProvider = New HelpProvider()
    Me._helpProvider.HelpNamespace = Root.Constants.HelpFileName
    Me._temporaryFiles = New TemporaryFiles()
    Me._appConfig = New AppConfig(Me._localApplicationDataFolderPath)
    Me._documents = New Documents(Me)
    Me._dialogs = New Dialogs(Me)

    Me._mainWindow = New MainWindow(Me, Me._commandLineFilePath)

    ' The CloseSplash handler may already have closed the splash and set it to Nothing.
    If Not Me._splashScreen Is Nothing Then
      Me._splashScreen.Owner = Me._mainWindow
    End If

    ' This call blocks until the main window closes, and everything after it is shutdown.
    System.Windows.Forms.Application.Run(Me._mainWindow)

    ' Services are disposed in turn and each field is cleared, so later property reads return
    ' Nothing rather than a disposed object.
    Me._helpProvider.Dispose()
    Me._helpProvider = Nothing

    ' Dispose of mainWindow
    Me._mainWindow.Dispose()
    Me._mainWindow = Nothing

    Me._documents.Dispose()
    Me._documents = Nothing

    Me._appConfig.Dispose()
    Me._appConfig = Nothing

    Me._temporaryFiles.Dispose()
    Me._temporaryFiles = Nothing

    Me._textManager.Dispose()
    Me._textManager = Nothing

    ' _imageManager is set only by InitializeImageManager, at the main window's first activation.
    If Me._imageManager IsNot Nothing Then
      Me._imageManager.Dispose()
      Me._imageManager = Nothing
    End If


  End Sub

  ''' <summary>
  ''' The program's trace log; each line goes to the trace listeners under its source.
  ''' </summary>
  Friend Class Log
    Public Sub LogInfo(ByVal message As String, ByVal source As String)
      ' The source is passed as the trace category of the line.
      Trace.WriteLine(message, source)
    End Sub
  End Class

  Private ReadOnly _log As New Log()

  ''' <summary>
  ''' Returns the single Log instance created with this object.
  ''' </summary>
  Friend ReadOnly Property L() As Log
    Get
      Return Me._log
    End Get
  End Property

  Public Property SplashScreen() As SplashScreen
    Get
      Return Me._splashScreen
    End Get
    Set(ByVal value As SplashScreen)
      Me._splashScreen = value
    End Set
  End Property


#Region " Help window references "

  ' Help functionality.
  Friend ReadOnly Property HelpProvider() As HelpProvider
    Get
      Return Me._helpProvider
    End Get
  End Property

  ''' <summary>
  ''' The keyword is the numeric enum value as text; for example, a topic valued 120 gives "120".
  ''' The help provider exists only between its creation in Run and shutdown.
  ''' </summary>
  Friend Sub SetHelpTopic(ByVal ctl As Control, ByVal TopicId As HelpTopicIDs)
    Me._helpProvider.SetHelpNavigator(ctl, HelpNavigator.TopicId)
    Me._helpProvider.SetHelpKeyword(ctl, CInt(TopicId).ToString)
  End Sub

#End Region

#Region " Temporary files "

  Friend ReadOnly Property TemporaryFiles() As TemporaryFiles
    Get
      Return Me._temporaryFiles
    End Get
  End Property

#End Region

#End Region

#Region " App properties "


  'Configuración de la aplicación
  Public ReadOnly Property AppConfig() As AppConfig
    Get
      Return Me._appConfig
    End Get
  End Property

  Public ReadOnly Property TextManager() As TextManager
    Get
      Return Me._textManager
    End Get
  End Property

  Public ReadOnly Property ImageManager() As ImageManager
    Get
      Return Me._imageManager
    End Get
  End Property

  Public Sub InitializeImageManager()
    ' ImageManager returns Nothing until this runs.
    Me._imageManager = New ImageManager()
  End Sub

  ' Gestión documental en memoria de la aplicación
  Public ReadOnly Property Documents() As Documents
    Get
      Return Me._documents
    End Get
  End Property

  Public ReadOnly Property ActiveDocument() As Document
    Get
      ' This depends on Documents existing, which holds only while Run is active.
      Return Me.Documents.ActiveItem
    End Get
  End Property

  ' Gestión de recursos en memoria de la aplicación
  Public ReadOnly Property Dialogs() As Dialogs
    Get
      Return Me._dialogs
    End Get
  End Property

  ' Gestiona la ventana principal de la aplicación
  Public ReadOnly Property MainWindow() As MainWindow
    Get
      Return Me._mainWindow
    End Get
  End Property

#End Region

#Region " Handling Events "

  Private Sub _splashScreen_CloseSplash() Handles _splashScreen.CloseSplash
    ' Clearing the field is what Run's owner check relies on, and the Nothing test ignores a
    ' repeated event.
    If Not Me._splashScreen Is Nothing Then
      Me._splashScreen.Close()
      Me._splashScreen.Dispose()
      Me._splashScreen = Nothing
    End If
  End Sub

  Public Sub OnActiveSystemChanged(ByVal activeSystem As TubingSystem)
    ' If no handlers are attached, RaiseEvent does nothing.
    RaiseEvent ActiveSystemChanged(activeSystem)
  End Sub

#End Region

End Class
