' Holds one drawing document: it owns the tubing systems, controllers, timers, gateways, adapters,
' print items and print settings, and moves them to and from an XML file. Open checks a temporary
' copy of the file step by step, then LoadDocument passes each element under Datas to the matching
' collection, rebuilds the links between tubing systems and runs the clean-up and numbering
' passes. Save and SaveAs build the same element tree through SaveDocument, which writes to a
' temporary file before copying it over the target. Saved compares a fresh snapshot with the file
' on disk, and Close uses it to decide whether to save first. The link methods group tubing
' systems through their LinkSystem references.
Imports Belsara.Utilitys
Imports Talvato.CalculationObjects
Imports System.Xml
Imports Belsara.BaseCollections
Imports Belsara.DrawingObjects
Imports System.IO
Imports Talvato.Calculation


Namespace DocumentObjects
''' <summary>
''' Serializable document item kept in a Documents collection under an integer key. The owning
''' collection supplies Root, tracks the active item and keeps the file access history.
''' </summary>
<Serializable()> _
Friend Class Document
    Inherits CountKeyObjectItemBase(Of Documents, Document)

    ''' <summary>
    ''' Captured from the owner collection at construction and used by the file, cursor and message
    ''' code. The Root property instead reads the owner collection on each call.
    ''' </summary>
    Protected _root As Root = Nothing

    Protected title As String = ""
    Protected versionNum As String = ""

    ''' <summary>
    ''' _text is the display name and _filePath the saved location; the FilePath and Text setters
    ''' keep the two tied together.
    ''' </summary>
    Protected _text As String = ""
    Protected _filePath As String = ""
    ''' <summary>
    ''' Taken from the original file's attribute on Open and cleared after a real save. While it is
    ''' True, Save warns and writes nothing.
    ''' </summary>
    Protected _fileReadOnly As Boolean = False
    Protected _calced As Boolean = False


    'データ集合
    Protected _properties As DocumentProperties = Nothing
    ''' <summary>
    ''' _tubingSystems is declared WithEvents so the ActiveTubingSystemChanged handler below can
    ''' attach to it; _activeSystem is written only by that handler.
    ''' </summary>
    Protected WithEvents _tubingSystems As TubingSystems = Nothing  'β対応
    Protected WithEvents _activeSystem As TubingSystem = Nothing    'β対応
    Private _intelligentControllers As IntelligentControllers = Nothing
    Private _multiControllers As MultiControllers = Nothing
    Private _systemControllers As SystemControllers = Nothing
    Private _scheduleTimers As ScheduleTimers = Nothing
    Private _gateWays As GateWays = Nothing
    Private _comAdapters As ComunicationAdapters = Nothing
    ''' <summary>
    ''' Drawing wrapper passed in by the creator; LoadDocument clears its Pages before reading a
    ''' file.
    ''' </summary>
    Protected _sdoWrapper As SPGDSSdoWrapper = Nothing

    Protected _printItems As SystemDiaglamPrintItems = Nothing
    Protected _printSetting As PrintSetting = Nothing


    ''' <summary>
    ''' True when the last Open read a file with OldFileExtension; reset at the start of every Open.
    ''' </summary>
    Protected _isVersion1File As Boolean = False

    ''' <summary>
    ''' Outcome of Open's checks, listed in the order they are made; each value other than Success
    ''' selects the message shown to the user.
    ''' </summary>
    Protected Enum OpenErrorType
        Success
        NonFileError
        TemporaryCopyError
        LoadError
        FileTypeError
        DataSetUnmutchError
    End Enum

    ''' <summary>
    ''' Extension for new saves. A path ending in OldFileExtension is sent to SaveAs, which offers
    ''' this extension instead.
    ''' </summary>
    Public Shared ReadOnly DefaultFileExtension As String = ".ppg30jp"
    Public Shared ReadOnly OldFileExtension As String = ".ppg20jp"
   
    ''' <summary>
    ''' Root element name and root attributes, written by SaveDocument and checked on Open. Changing
    ''' RootName, ID or DataSet makes files written with the old values fail to open; Version is
    ''' written but never compared.
    ''' </summary>
    Protected Class FileTypes
        Public Shared ReadOnly RootName As String = "Document"
        Public Shared ReadOnly IDName As String = "DataID"
        Public Shared ReadOnly ID As String = "Talvato.PACGHPDrawingSoftware"
        Public Shared ReadOnly VersionName As String = "DataVersion"
        Public Shared ReadOnly Version As String = "1.00.0000"
        Public Shared ReadOnly DataSetName As String = "DataSet"
        Public Shared ReadOnly DataSet As String = "Japanese_Lorvolin"
        Private Sub New()
            '外部からナニする場合にはコンストラクタで
        End Sub
    End Class

    ''' <summary>
    ''' Element names shared by LoadDocument and SaveDocument. A name that no longer matches files
    ''' already written makes that section be skipped silently on load, because the Select Case has
    ''' no Case Else.
    ''' </summary>
    Public Class XmlNodeName
        Public Shared ReadOnly Datas As String = "Datas"
        Public Shared ReadOnly ControlConfigs As String = "ControlConfigs"
        Public Shared ReadOnly プロパティ As String = "Property"
        Public Shared ReadOnly 系統 As String = "System"
        Public Shared ReadOnly 系統図印刷項目 As String = "SystemDiagramPrintItem"
        Public Shared ReadOnly 印刷 As String = "PrintSetting"


        Public Shared ReadOnly インテリジェントコントローラ As String = "IntelligentController"
        Public Shared ReadOnly システムコントローラ As String = "SystemController"
        Public Shared ReadOnly マルチコントローラ As String = "MultiController"
        Public Shared ReadOnly スケジュールタイマ As String = "ScheduleTimer"
        Public Shared ReadOnly ゲートウェイ As String = "GateWay"
        Public Shared ReadOnly 通信アダプタ As String = "ComunicationAdapter"
        Private Sub New()
            '外部からナニする場合にはコンストラクタで
        End Sub
    End Class

    ''' <summary>
    ''' Values read from the root element of a loaded file by GetFileDataInfo.
    ''' </summary>
    Protected Structure FileTypeInfo
        Public RootName As String
        Public DataID As String
        Public DataVersion As String
        Public DataSet As String
    End Structure

    ''' <summary>
    ''' Creates every data collection empty, with this document as owner, so each collection exists
    ''' before Open or LoadDocument fills it.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As Documents, ByVal key As Integer, ByVal sdoWrapper As SPGDSSdoWrapper)
        MyBase.New(ownerCollection, key)
        _root = ownerCollection.Root
        Me._sdoWrapper = sdoWrapper
        _properties = New DocumentProperties(Me)
        _tubingSystems = New TubingSystems(Me)
        _intelligentControllers = New IntelligentControllers(Me)
        _systemControllers = New SystemControllers(Me)
        _multiControllers = New MultiControllers(Me)
        _scheduleTimers = New ScheduleTimers(Me)
        _gateWays = New GateWays(Me)
        _comAdapters = New ComunicationAdapters(Me)

        _printItems = New SystemDiaglamPrintItems(Me)
        _printSetting = New PrintSetting(Me)

    End Sub

    ''' <summary>
    ''' Guards against a second dispose; Close calls this after removing the document from its
    ''' owner.
    ''' </summary>
    Public Overrides Sub Dispose()
        If Me._disposed = False Then
            MyBase.Dispose()
        End If
    End Sub

    Public Overridable ReadOnly Property Root() As Root
        Get
            Return Me.OwnerCollection.Root
        End Get
    End Property

    Public ReadOnly Property SdoWrapper() As SPGDSSdoWrapper
        Get
            Return Me._sdoWrapper
        End Get
    End Property

    ''' <summary>
    ''' Makes this the owner's active document, skipping the assignment when it already is.
    ''' </summary>
    Public Overridable Sub Active()
        If Me.OwnerCollection.ActiveItem Is Me = False Then
            Me.OwnerCollection.ActiveItem = Me
        End If
    End Sub

    ''' <summary>
    ''' Copies the name and path straight into the backing fields, so the side effects of the
    ''' FilePath and Text setters do not run.
    ''' </summary>
    Public Overloads Overrides Sub Import(ByVal item As Document)
        MyBase.Import(item)
        title = item.title
        versionNum = item.versionNum
        _text = item.Text
        _filePath = item.FilePath
    End Sub


    Public Property FilePath() As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            ' Changing the path renames the document to the file name, for example a path ending
            ' in plans\site.ppg30jp gives Text site.ppg30jp.
            If _filePath <> value Then
                _filePath = value
                _text = System.IO.Path.GetFileName(_filePath)
            End If
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' Renaming detaches the document from its file, so the next Save has no path and goes
            ' through SaveAs.
            If _text <> value Then
                _text = value
                _filePath = ""
            End If
        End Set
    End Property

    Public ReadOnly Property FileReadOnly() As Boolean
        Get
            Return _fileReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Can only lower the inherited saved flag, never raise it. When the flag is True, the current
    ''' data are written to a temporary file and compared as text with the file at _filePath.
    ''' </summary>
    Public Overloads ReadOnly Property Saved() As Boolean
        Get
            Dim selfTemporaryFile As TemporaryFile = Nothing   '自身のバックアップ

            If _saved = True Then
                ' If no temporary file can be made, the flag is returned unchanged. The snapshot
                ' is saved with cancelAddHistry True, so FilePath, the saved flag and the history
                ' stay untouched.
                selfTemporaryFile = _root.TemporaryFiles.AddFile
                If Not selfTemporaryFile Is Nothing Then

                    '自身のデータをバックアップ
                    SaveDocument(selfTemporaryFile.FullPath, True)
                    ' A missing snapshot or a missing file on disk counts as unsaved. Identical
                    ' text keeps the flag True, and any difference, even in whitespace, clears it.
                    If System.IO.File.Exists(selfTemporaryFile.FullPath) And System.IO.File.Exists(_filePath) Then

                        Dim strdoc As String
                        Dim strfilepath As String

                        Dim selfsr As System.IO.StreamReader = System.IO.File.OpenText(selfTemporaryFile.FullPath)

                        Dim pathsr As System.IO.StreamReader = System.IO.File.OpenText(_filePath)

                        strdoc = selfsr.ReadToEnd
                        strfilepath = pathsr.ReadToEnd
                        If String.Equals(strdoc, strfilepath) = False Then
                            _saved = False
                        End If

                        selfsr.Close()
                        pathsr.Close()

                    Else
                        _saved = False
                    End If

                    ' The snapshot is removed whether or not the comparison ran.
                    _root.TemporaryFiles.Remove(selfTemporaryFile)

                End If

            End If

            Return _saved
        End Get
    End Property

    Public ReadOnly Property IsVersion1File() As Boolean
        Get
            Return _isVersion1File
        End Get
    End Property

    ''' <summary>
    ''' Opens filePath into this document and returns True on success. Each check runs only if the
    ''' one before it passed, and the first failure sets openError and the message shown.
    ''' </summary>
    Friend Function Open(ByVal filePath As String) As Boolean

        Me.BeginWaitCursor()

        Dim openError As OpenErrorType = OpenErrorType.Success

        Dim loadedDocument As XmlDocument
        Dim fileDataInfo As FileTypeInfo

        Dim tempFile As TemporaryFile = Nothing

        _isVersion1File = False

        If System.IO.File.Exists(filePath) Then
            ' Read-only state is taken from the original file, because the copy loaded below has
            ' its attributes reset to Normal.
            _fileReadOnly = XmlTools.IsFileReadOnly(filePath)
            ' Parsing works on a temporary copy made by CopyTemporaryFile; the copy is removed at
            ' the end whatever the outcome.
            tempFile = CopyTemporaryFile(filePath)
            If Not tempFile Is Nothing Then
                loadedDocument = XmlTools.LoadXml(tempFile.FullPath)
                If Not loadedDocument Is Nothing Then
                    ' A file without DataID or DataVersion fails here as FileTypeError. A file
                    ' without DataSet gets "unknown", which then fails the next test as
                    ' DataSetUnmutchError.
                    If GetFileDataInfo(loadedDocument, fileDataInfo) = True Then
                        If fileDataInfo.DataSet = FileTypes.DataSet Then
                            ' CanLoad checks only the root name and DataID; DataVersion is passed
                            ' on to LoadDocument without being compared.
                            If CanLoad(fileDataInfo) Then
                                Dim ext As String = ""
                                Try
                                    '拡張子が1系だったらフラグを立てる
                                    If filePath.Length > 0 Then
                                        ext = System.IO.Path.GetExtension(filePath)
                                        ' Both sides are lowered before comparing, so a path
                                        ' ending in .PPG20JP also sets the flag.
                                        If LCase(ext) = LCase(OldFileExtension) Then
                                            Me._isVersion1File = True
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try

                                Try
                                    ' Any exception during loading is reported as FileTypeError.
                                    ' Collections filled before the exception are not reset here.
                                    LoadDocument(fileDataInfo.DataVersion, loadedDocument)
                                Catch
                                    openError = OpenErrorType.FileTypeError
                                End Try
                            Else
                                openError = OpenErrorType.FileTypeError
                            End If
                        Else
                            openError = OpenErrorType.DataSetUnmutchError
                        End If
                    Else
                        openError = OpenErrorType.FileTypeError
                    End If
                Else
                    openError = OpenErrorType.LoadError
                End If
            Else
                openError = OpenErrorType.TemporaryCopyError
            End If
        Else
            openError = OpenErrorType.NonFileError
        End If

        ' The cursor is restored before any message box appears.
        Me.EndWaitCursor()

        If openError = OpenErrorType.Success Then
            ' Setting FilePath also sets Text to the file name.
            Me.FilePath = filePath
            Me.OwnerCollection.AddFileAccessHistry(filePath)
        Else
            Dim errorMessage As String = ""
            Dim first As String = ""
            Dim errorReason As String = _root.TextManager.GetText(4021)
            Dim errorFilePath As String = _root.TextManager.GetFormattedText(4022, filePath)

            ' LoadError has no Case here, so errorMessage stays empty and the length test below
            ' shows no box for it. DataSetUnmutchError uses the same text as FileTypeError, with
            ' the file's DataSet value in place of the product name.
            Select Case (openError)
                Case OpenErrorType.NonFileError
                    first = _root.TextManager.GetText(4020)
                    errorMessage = first & Environment.NewLine & Environment.NewLine & errorReason & errorFilePath
                Case OpenErrorType.TemporaryCopyError
                    first = _root.TextManager.GetText(4023)
                    errorMessage = first & Environment.NewLine & errorReason & errorFilePath
                Case OpenErrorType.FileTypeError
                    first = _root.TextManager.GetFormattedText(4024, Application.ProductName)
                    errorMessage = first & Environment.NewLine & Environment.NewLine & errorReason & errorFilePath
                Case OpenErrorType.DataSetUnmutchError
                    first = _root.TextManager.GetFormattedText(4024, fileDataInfo.DataSet)
                    errorMessage = first & Environment.NewLine & Environment.NewLine & errorReason & errorFilePath
            End Select
            If errorMessage.Length > 0 Then
                System.Windows.Forms.MessageBox.Show(Root.MainWindow, errorMessage, _
                                                     Application.ProductName, _
                                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                                     System.Windows.Forms.MessageBoxIcon.Warning)
            End If
        End If

        ' Removes the temporary copy on every path, success or failure.
        If Not tempFile Is Nothing Then tempFile.OwnerCollection.Remove(tempFile) : tempFile = Nothing

        Return openError = OpenErrorType.Success

    End Function

    ''' <summary>
    ''' Copies the source into a new temporary file, overwriting it and resetting its attributes to
    ''' Normal so a read-only source does not give a read-only copy. On any failure the temporary
    ''' entry is removed and Nothing is returned, which Open reports as TemporaryCopyError.
    ''' </summary>
    Protected Function CopyTemporaryFile(ByVal sourceFilePath As String) As TemporaryFile
        Dim result As TemporaryFile = Nothing

        Try
            result = _root.TemporaryFiles.AddFile()
            System.IO.File.Copy(sourceFilePath, result.FullPath, True)
            System.IO.File.SetAttributes(result.FullPath, System.IO.FileAttributes.Normal)
        Catch
            If Not result Is Nothing Then
                result.OwnerCollection.Remove(result)
                result = Nothing
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Fills fileDataInfo from the root element and returns False if DataID or DataVersion is
    ''' missing. A missing attribute gives Nothing, reading its Value throws, and the outer Catch
    ''' resets the structure and returns False.
    ''' </summary>
    Protected Function GetFileDataInfo(ByVal xmlDocument As XmlDocument, ByRef fileDataInfo As FileTypeInfo) As Boolean
        Dim result As Boolean = True
        Try
            fileDataInfo.RootName = xmlDocument.DocumentElement.Name
            fileDataInfo.DataID = xmlDocument.DocumentElement.Attributes(FileTypes.IDName).Value
            fileDataInfo.DataVersion = xmlDocument.DocumentElement.Attributes(FileTypes.VersionName).Value
            ' DataSet is optional: a file without it gets the marker "unknown" instead of failing
            ' here.
            Try
                fileDataInfo.DataSet = xmlDocument.DocumentElement.Attributes(FileTypes.DataSetName).Value
            Catch ex As Exception
                fileDataInfo.DataSet = "unknown"
            End Try
        Catch
            fileDataInfo = Nothing
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' True only when both the root name and DataID equal the FileTypes values.
    ''' </summary>
    Protected Function CanLoad(ByVal fileDataInfo As FileTypeInfo) As Boolean
        Dim result As Boolean = False
        If fileDataInfo.RootName = FileTypes.RootName _
                AndAlso fileDataInfo.DataID = FileTypes.ID Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Callers pair this with EndWaitCursor around long file work.
    ''' </summary>
    Protected Sub BeginWaitCursor()
        _root.MainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Protected Sub EndWaitCursor()
        _root.MainWindow.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves to the current path and returns True on success. An empty path or an old-extension
    ''' path goes to SaveAs so the user picks a name. A read-only file gets a warning and False, and
    ''' nothing is written.
    ''' </summary>
    Public Function Save() As Boolean
        Dim result As Boolean = False
        If _filePath.Length = 0 Then
            result = SaveAs()
        Else
            If _fileReadOnly = False Then
                If _filePath.EndsWith(OldFileExtension, StringComparison.OrdinalIgnoreCase) Then
                    result = SaveAs()
                Else
                    Me.BeginWaitCursor()
                    result = SaveDocument(_filePath, False)
                    Me.EndWaitCursor()
                End If
            Else
                Dim message As String = _root.TextManager.GetFormattedText(4026, _filePath)
                Dim reason As String = _root.TextManager.GetText(4027)
                Dim total As String = message & Environment.NewLine & reason
                System.Windows.Forms.MessageBox.Show(total, Application.ProductName, _
                        System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Asks the user for a target with a save dialog and writes there. Returns False when the
    ''' dialog is cancelled or the write fails.
    ''' </summary>
    Public Function SaveAs() As Boolean
        Dim result As Boolean = False
        Dim defaultFilePath As String = Me.GetSaveAsDefaultFilePath

        Dim saveAsDialog As SaveFileDialog = New SaveFileDialog
        ' The FileOk handler rejects read-only targets and keeps the dialog open.
        AddHandler saveAsDialog.FileOk, New System.ComponentModel.CancelEventHandler(AddressOf Me.SaveFileDialog_FileOk)
        saveAsDialog.InitialDirectory = ""
        saveAsDialog.FileName = defaultFilePath

        ' An old-extension default is offered with the current extension, so site.ppg20jp becomes
        ' site.ppg30jp.
        If saveAsDialog.FileName.EndsWith(OldFileExtension, StringComparison.OrdinalIgnoreCase) Then
            saveAsDialog.FileName = System.IO.Path.ChangeExtension(saveAsDialog.FileName, DefaultFileExtension)
        End If

        saveAsDialog.DefaultExt = DefaultFileExtension
        ' With a product name X, the filter reads "XFile (*.ppg30jp)|*.ppg30jp".
        saveAsDialog.Filter = Application.ProductName & _
                              "File (*" & DefaultFileExtension & _
                              ")|*" & DefaultFileExtension

        If saveAsDialog.ShowDialog() = DialogResult.OK Then
            defaultFilePath = saveAsDialog.FileName
        Else
            defaultFilePath = ""
        End If
        saveAsDialog.Dispose()
        saveAsDialog = Nothing

        If defaultFilePath.Length <> 0 Then
            Me.BeginWaitCursor()
            result = SaveDocument(defaultFilePath, False)
            Me.EndWaitCursor()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Proposes a path for SaveAs. That is the current path if there is one. Otherwise it is the
    ''' trimmed subject name made file-name safe, or Text when that comes out empty, placed in the
    ''' configured current folder with DefaultFileExtension. For example a subject of "  Tower A "
    ''' is trimmed to "Tower A" before the check.
    ''' </summary>
    Public Function GetSaveAsDefaultFilePath() As String
        Dim result As String = ""
        If _filePath.Length = 0 Then
            Dim defaultFileName As String = TextTools.GetValidateFileName(_properties.SubjectName.Trim)
            If defaultFileName.Length = 0 Then
                defaultFileName = _text
            End If
            result = System.IO.Path.Combine(_root.AppConfig.CurrentFolderPath, defaultFileName & DefaultFileExtension)
        Else
            result = _filePath
        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs when the user confirms the save dialog. Setting Cancel keeps the dialog open, so
    ''' another name can be chosen after the warning.
    ''' </summary>
    Private Sub SaveFileDialog_FileOk(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs)
        Dim dialog As SaveFileDialog = CType(sender, SaveFileDialog)
        Dim selectedPath As String = dialog.FileName
        If XmlTools.IsFileReadOnly(selectedPath) Then
            e.Cancel = True
            Dim message As String = _root.TextManager.GetFormattedText(4026, selectedPath)
            System.Windows.Forms.MessageBox.Show(message, Application.ProductName, _
                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Sends each child of Datas by element name to its collection, then rebuilds the
    ''' cross-references and runs the passes that follow loading. ControlConfigs and unknown
    ''' elements are skipped.
    ''' </summary>
    Protected Function LoadDocument(ByVal version As String, ByVal xmlDocument As XmlDocument) As Boolean

        Dim lostObjectNames As New List(Of String)

        ' Pages are cleared first so shapes from an earlier load do not stay beside the new ones.
        Me._sdoWrapper.Pages.Clear()

        ' Nodes that are not elements (comments, text) match no name below and are skipped.
        Dim rootEleement As XmlNode
        Dim childElement As XmlNode
        For Each rootEleement In xmlDocument.DocumentElement.ChildNodes
            If rootEleement.Name = XmlNodeName.Datas Then
                For Each childElement In rootEleement.ChildNodes
                    Select Case childElement.Name
                        Case XmlNodeName.プロパティ
                            _properties.LoadXml(childElement)
                        Case XmlNodeName.系統
                            ' Link references load as keys, so after the systems are read each
                            ' LinkSystem is pointed at its TubingSystem object. A key with no
                            ' matching system is left unresolved.
                            _tubingSystems.LoadXml(childElement)

                            ' A file with an empty system element still gets one system with a
                            ' generated unique name.
                            If _tubingSystems.Count = 0 Then    'β対応
                                Dim newTubingSystem As TubingSystem = _tubingSystems.Add(_tubingSystems.GetUniqueText("系統"))
                            End If

                            Dim needRefreshTubesWiringDecorateFlag As Boolean
                            For Each ts As TubingSystem In _tubingSystems
                                needRefreshTubesWiringDecorateFlag = False
                                For Each ls As LinkSystem In ts.LinkSystems
                                    If _tubingSystems.Contains(ls.TubingSystemKey) Then
                                        ls.TubingSystem = _tubingSystems.Item(ls.TubingSystemKey)
                                        needRefreshTubesWiringDecorateFlag = True
                                    End If
                                Next
                                ' Wiring decoration is refreshed only for systems that gained at
                                ' least one resolved link; connections and model numbers are
                                ' refreshed for every system.
                                If needRefreshTubesWiringDecorateFlag = True Then
                                    ts.RefreshControlWiringDecoration()

                                End If

                                ts.RefreshConnections()

                                ts.RefreshModelNumbers()

                            Next

                        Case XmlNodeName.インテリジェントコントローラ
                            _intelligentControllers.LoadXml(childElement)

                        Case XmlNodeName.システムコントローラ
                            _systemControllers.LoadXml(childElement)

                        Case XmlNodeName.マルチコントローラ
                            _multiControllers.LoadXml(childElement)

                        Case XmlNodeName.スケジュールタイマ
                            _scheduleTimers.LoadXml(childElement)

                        Case XmlNodeName.ゲートウェイ
                            _gateWays.LoadXml(childElement)

                        Case XmlNodeName.通信アダプタ
                            _comAdapters.LoadXml(childElement)

                        Case XmlNodeName.系統図印刷項目
                            ' Print items resolve their system keys against _tubingSystems, so the
                            ' system element must come before the print-item element in the file;
                            ' SaveDocument writes them in that order.
                            _printItems.LoadXml(childElement)

                            For Each pi As SystemDiaglamPrintItem In _printItems
                                For Each d As PrintItemDetail In pi.Details
                                    If _tubingSystems.Contains(d.TubingSystemKey) = True Then
                                        d.TubingSystem = _tubingSystems.Item(d.TubingSystemKey)
                                    End If
                                Next
                            Next


                        Case XmlNodeName.印刷
                            _printSetting.LoadXml(childElement)

                    End Select

                Next
            ElseIf rootEleement.Name = XmlNodeName.ControlConfigs Then

            End If
        Next


        ' A file with no system element leaves the collection empty, and then no system is
        ' activated.
        If _tubingSystems.Count > 0 Then
            _tubingSystems.ItemAt(0).Activate()
        End If

        For Each ts As TubingSystem In _tubingSystems
            ' DataCheck and the link numbering run after every section has been read, so they see
            ' the final set of systems and links.
            DataCheck(ts)
        Next

        '連結された系統を検索する
        Me.RefreshLinkSystemNumbers()

        If lostObjectNames.Count <> 0 Then
            Dim first As String = _root.TextManager.GetText(4028)
            Dim message As String = first & Environment.NewLine & Environment.NewLine
            For Each lostObjectName As String In lostObjectNames
                message &= "'" & lostObjectName & "'" & Environment.NewLine
            Next

            System.Windows.Forms.MessageBox.Show(message, Application.ProductName, _
                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If

        Return lostObjectNames.Count = 0
    End Function

    ''' <summary>
    ''' Removes from ts every tube whose polyline has two neighbouring vertices at the same point,
    ''' with the last and first vertices counted as neighbours. For example (0,0),(10,0),(10,0)
    ''' matches at the second pair, and (0,0),(5,0),(0,0) matches on the wrap from last to first. A
    ''' one-vertex shape matches itself; a shape with no vertices is kept.
    ''' </summary>
    Private Sub DataCheck(ts As TubingSystem)

        Dim findflg As Boolean
        ' After each removal the scan starts over, because the Tubes collection cannot be
        ' enumerated further once it has changed. The loop ends when a full pass removes nothing.
        Do
            findflg = False

            For Each currentTube As Tube In ts.Tubes
                'Shapeの始点と終点が同じ座標にある場合削除する

                Dim shape As SdoRightAnglePolylineShape = currentTube.Shape
                Dim zbvertex(1) As SdoPoint
                For i As Integer = 0 To shape.Vertexes.Count - 1
                    zbvertex(0) = shape.Vertexes.Item(i)
                    If i = shape.Vertexes.Count - 1 Then

                        zbvertex(1) = shape.Vertexes.Item(0)
                    Else
                        zbvertex(1) = shape.Vertexes.Item(i + 1)
                    End If


                    If zbvertex(0).X = zbvertex(1).X And
                       zbvertex(0).Y = zbvertex(1).Y Then

                        ts.SdoPage.Shapes.Remove(currentTube.Shape, True)
                        ts.Tubes.Remove(currentTube)
                        findflg = True
                        Exit For

                    End If

                Next
                If findflg Then
                    Exit For

                End If
            Next


        Loop While findflg

    End Sub


    ''' <summary>
    ''' Serialises every collection into a fresh XML tree, writes it to filePath and returns True on
    ''' success. With cancelAddHistry True, as Saved uses it, the file is written but the path, the
    ''' saved and read-only flags and the history stay as they were.
    ''' </summary>
    Protected Function SaveDocument(ByVal filePath As String, Optional ByVal cancelAddHistry As Boolean = False) As Boolean
        Dim result As Boolean = True
        Dim lastException As Exception = Nothing
        Dim valueAttrib As XmlAttribute
        Dim rootElement As XmlElement
        Dim versionAttrib As XmlAttribute

        Dim saveDocumentXml As XmlDocument = XmlTools.CreateXmlDocument
        ' The root element carries the three identifying attributes that Open checks.
        rootElement = saveDocumentXml.CreateElement(FileTypes.RootName)
        saveDocumentXml.AppendChild(rootElement)
        valueAttrib = saveDocumentXml.CreateAttribute(FileTypes.IDName)
        valueAttrib.Value = FileTypes.ID
        rootElement.Attributes.Append(valueAttrib)
        versionAttrib = saveDocumentXml.CreateAttribute(FileTypes.VersionName)
        versionAttrib.Value = FileTypes.Version
        rootElement.Attributes.Append(versionAttrib)
        Dim dataSetAttrib As XmlAttribute = saveDocumentXml.CreateAttribute(FileTypes.DataSetName)
        dataSetAttrib.Value = FileTypes.DataSet
        rootElement.Attributes.Append(dataSetAttrib)


        ' Each collection writes into its own element, and these are appended under Datas in the
        ' order LoadDocument relies on.
        Dim dataElement As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.Datas)

        Dim t_properties As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.プロパティ)
        _properties.AppendXml(t_properties)
        XmlTools.AppendElementIsChild(dataElement, t_properties)

        Dim t_tubingSystrems As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.系統)
        _tubingSystems.AppendXml(t_tubingSystrems)
        XmlTools.AppendElementIsChild(dataElement, t_tubingSystrems)

        Dim t_intelligentControllers As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.インテリジェントコントローラ)
        _intelligentControllers.AppendXml(t_intelligentControllers)
        XmlTools.AppendElementIsChild(dataElement, t_intelligentControllers)

        Dim t_systemControllers As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.システムコントローラ)
        _systemControllers.AppendXml(t_systemControllers)
        XmlTools.AppendElementIsChild(dataElement, t_systemControllers)

        Dim t_multiControllers As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.マルチコントローラ)
        _multiControllers.AppendXml(t_multiControllers)
        XmlTools.AppendElementIsChild(dataElement, t_multiControllers)

        Dim t_scheduleTimers As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.スケジュールタイマ)
        _scheduleTimers.AppendXml(t_scheduleTimers)
        XmlTools.AppendElementIsChild(dataElement, t_scheduleTimers)

        Dim t_gateWays As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.ゲートウェイ)
        _gateWays.AppendXml(t_gateWays)
        XmlTools.AppendElementIsChild(dataElement, t_gateWays)

        Dim t_comAdapters As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.通信アダプタ)
        _comAdapters.AppendXml(t_comAdapters)
        XmlTools.AppendElementIsChild(dataElement, t_comAdapters)

        Dim t_printItems As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.系統図印刷項目)
        _printItems.AppendXml(t_printItems)
        XmlTools.AppendElementIsChild(dataElement, t_printItems)

        Dim t_printSetting As XmlElement = saveDocumentXml.CreateElement(XmlNodeName.印刷)
        _printSetting.AppendXml(t_printSetting)
        XmlTools.AppendElementIsChild(dataElement, t_printSetting)

        XmlTools.AppendElementIsChild(rootElement, dataElement)

        If _root.AppConfig.ControlConfigSave Then

        End If

        lastException = Nothing
        ' The XML is saved to a temporary file first and then copied over the target, so a failure
        ' while serialising leaves the existing file untouched.
        Dim tempFile As TemporaryFile = _root.TemporaryFiles.AddFile
        If Not tempFile Is Nothing Then
            Try
                saveDocumentXml.Save(tempFile.FullPath)
                If System.IO.File.Exists(filePath) = True Then
                    ' A read-only or hidden target is switched to Normal, overwritten and then
                    ' given its original attributes back, so a read-only file stays read-only
                    ' after it is overwritten.
                    Dim attr As FileAttributes
                    attr = System.IO.File.GetAttributes(filePath)
                    '書き込みのためにノーマル属性にする。
                    System.IO.File.SetAttributes(filePath, FileAttributes.Normal)
                    System.IO.File.Copy(tempFile.FullPath, filePath, True)
                    '元の属性に戻す。
                    System.IO.File.SetAttributes(filePath, attr)
                Else
                    System.IO.File.Copy(tempFile.FullPath, filePath, True)
                End If

            Catch e As Exception
                lastException = e
            End Try
            ' Only a real save, not a snapshot, updates the path, marks the document saved, clears
            ' the read-only flag and records the history.
            If lastException Is Nothing AndAlso cancelAddHistry = False Then
                Me.FilePath = filePath
                _saved = True
                _fileReadOnly = False
                'パスヒストリーを追加
                Me.OwnerCollection.AddFileAccessHistry(filePath)
            End If
            If Not tempFile Is Nothing Then tempFile.OwnerCollection.Remove(tempFile) : tempFile = Nothing
        Else
            ' Without a temporary file nothing is written, and the error is reported like a write
            ' failure.
            lastException = New Exception(_root.TextManager.GetText(4029))
        End If
        If Not (lastException Is Nothing) Then
            ' The cursor is reset here because the callers' EndWaitCursor runs only after this
            ' message box closes.
            Me.EndWaitCursor()
            Dim errorMessage As String = _root.TextManager.GetFormattedText(4030, filePath)
            Dim exceptionMessage As String = errorMessage & Environment.NewLine & Environment.NewLine _
                    & lastException.Message
            System.Windows.Forms.MessageBox.Show(exceptionMessage, Application.ProductName, _
                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)

        End If
        Return lastException Is Nothing
    End Function


    ''' <summary>
    ''' Closes with saving enabled and no owner form.
    ''' </summary>
    Public Function Close() As Boolean
        Return Me.Close(True, Nothing)
    End Function

    ''' <summary>
    ''' Saves first when saveChanges is True and Saved reports changes. If that save fails or is
    ''' cancelled, the document stays open and False is returned. Otherwise the document is removed
    ''' from its owner by key and disposed.
    ''' </summary>
    Public Function Close(ByVal saveChanges As Boolean, ByVal ownerForm As System.Windows.Forms.Form) As Boolean
        Dim result As Boolean = True
        If saveChanges AndAlso Not Me.Saved Then
            result = Me.Save()
        End If
        If result Then
            If Not Me.OwnerCollection Is Nothing Then
                Me.OwnerCollection.Remove(Me.Key)
            End If
            Me.Dispose()
        End If
        Return result
    End Function

    Public ReadOnly Property Properties() As DocumentProperties
        Get
            Return _properties
        End Get
    End Property

    Public ReadOnly Property TubingSystems() As TubingSystems
        Get
            Return _tubingSystems
        End Get
    End Property

    Public ReadOnly Property ActiveSystem() As TubingSystem
        Get
            Return _tubingSystems.ActiveSystem
        End Get
    End Property

    Public ReadOnly Property IntelligentControllers() As IntelligentControllers
        Get
            Return _intelligentControllers
        End Get
    End Property

    Public ReadOnly Property MultiControllers() As MultiControllers
        Get
            Return _multiControllers
        End Get
    End Property

    Public ReadOnly Property SystemControllers() As SystemControllers
        Get
            Return _systemControllers
        End Get
    End Property

    Public ReadOnly Property ScheduleTimers() As ScheduleTimers
        Get
            Return _scheduleTimers
        End Get
    End Property

    Public ReadOnly Property GateWays() As GateWays
        Get
            Return _gateWays
        End Get
    End Property

    Public ReadOnly Property ComunicationAdapters() As ComunicationAdapters
        Get
            Return _comAdapters
        End Get
    End Property

    Public ReadOnly Property SystemDiagramPrintItems() As SystemDiaglamPrintItems
        Get
            Return _printItems
        End Get
    End Property

    Public ReadOnly Property PrintSetting() As PrintSetting
        Get
            Return _printSetting
        End Get
    End Property

    Private Sub buildingFloors_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Keeps _activeSystem in step with the collection's active system and passes the change on to
    ''' the root.
    ''' </summary>
    Private Sub _tubingSystems_ActiveTubingSystemChanged(ByVal activeSystem As TubingSystem) Handles _tubingSystems.ActiveTubingSystemChanged
        _activeSystem = activeSystem
        _ownerCollection.Root.OnActiveSystemChanged(_activeSystem)

    End Sub

    ''' <summary>
    ''' ドキュメント内のアドレスを再設定する
    ''' </summary>
    Public Sub RefreshSystemAddress()
        ' For each system the whole linked group is gathered and sorted by IndexOf, and outdoor
        ' units with UnitNumber 1 are numbered from 1 across the group. For example, linked
        ' systems at indices 0 and 2, each with one such unit, get addresses 1 and 2. An unlinked
        ' system's units get 0. The group is rebuilt for each of its members and gives the same
        ' numbering each time.
        For Each ts As TubingSystem In _tubingSystems
            Dim connectTubingSystemsEx As New SortedList(Of Integer, TubingSystem)
            connectTubingSystemsEx.Add(ts.IndexOf, ts)

            EnumLinkedTubingSystemsEx(connectTubingSystemsEx)

            If connectTubingSystemsEx.Count >= 2 Then

                Dim i As Integer = 1
                For Each linkedTs As TubingSystem In connectTubingSystemsEx.Values
                    For Each ou As OutdoorUnit In linkedTs.OutdoorUnits
                        If ou.UnitNumber = 1 Then
                            ou.SystemAddress = i
                            i += 1
                        End If

                    Next
                Next

            Else

                '系統数が１つの場合アドレスは0
                For Each ou As OutdoorUnit In ts.OutdoorUnits
                    If ou.UnitNumber = 1 Then
                        ou.SystemAddress = 0
                    End If
                Next

            End If

        Next
    End Sub


    ''' <summary>
    ''' ドキュメント内でのリンク系統番号の再設定
    ''' 配管をつないだ順に番号を割り振る
    ''' </summary>
    Public Sub RefreshLinkSystemNumbers()

        ' Clears every LinkSystemNumber, then gives each linked group of two or more systems the
        ' next number in collection order; single systems keep 0. For example, with A and B
        ' linked, C alone and D and E linked, A and B get 1, C keeps 0, and D and E get 2.
        Dim index As Integer = 1
        '全ての系統のリンク番号をクリア
        For Each currentTubingSystem As TubingSystem In _tubingSystems
            currentTubingSystem.LinkSystemNumber = 0
        Next

        '全ての系統のリンク番号をセット
        For Each currentTubingSystem As TubingSystem In _tubingSystems
            ' A system already numbered as part of an earlier group is skipped, so each group is
            ' numbered once.
            If currentTubingSystem.LinkSystemNumber = 0 Then
                'リンク情報出力用のリストにデフォルト設定
                Dim connectTubingSystemsEx As New SortedList(Of Integer, TubingSystem)
                connectTubingSystemsEx.Add(currentTubingSystem.IndexOf, currentTubingSystem)

                '配管でつながっている系統を検索
                EnumLinkedTubingSystemsEx(connectTubingSystemsEx)
                'リンク系統が見つかった場合リンク番号をセット
                If connectTubingSystemsEx.Count >= 2 Then
                    For Each linkedTubingSystem As TubingSystem In connectTubingSystemsEx.Values
                        linkedTubingSystem.LinkSystemNumber = index
                    Next
                    index += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Grows tsList, keyed by IndexOf, until it holds every system reachable through LinkSystem
    ''' references in either direction.
    ''' </summary>
    Private Sub EnumLinkedTubingSystemsEx(ByVal tsList As SortedList(Of Integer, TubingSystem))
        ' Stops once the list holds every system, which also ends the recursion.
        If _tubingSystems.Count = tsList.Count Then
            Exit Sub
        End If
        Dim IsAddValue As Boolean = False
        Dim AddFlg As Boolean = False
        ' Follows outgoing links one addition at a time and restarts the scan after each Add,
        ' because tsList.Values cannot be enumerated further once the list changes.
        Do
            AddFlg = False
            For Each currenttubingsystem As TubingSystem In tsList.Values
                For Each ls As LinkSystem In currenttubingsystem.LinkSystems
                    If ls.TubingSystem IsNot Nothing AndAlso _
                       tsList.ContainsValue(ls.TubingSystem) = False Then

                        tsList.Add(ls.TubingSystem.IndexOf, ls.TubingSystem)
                        AddFlg = True
                        IsAddValue = True
                        Exit For

                    End If

                Next
                If AddFlg Then
                    Exit For
                End If
            Next
        Loop Until AddFlg = False

        ' Adds systems outside the list that link into it. Enumerating _tubingSystems rather than
        ' tsList lets this loop add entries safely.
        For Each currenttubingsystem As TubingSystem In _tubingSystems
            If tsList.ContainsValue(currenttubingsystem) = False Then
                For Each ls As LinkSystem In currenttubingsystem.LinkSystems
                    If tsList.ContainsValue(ls.TubingSystem) = True Then
                        tsList.Add(currenttubingsystem.IndexOf, currenttubingsystem)
                        IsAddValue = True
                        Exit For
                    End If
                Next
            End If
        Next

        ' Any addition may expose further links, so the search repeats. It recurses only after an
        ' addition, and the list cannot grow past the system count, so it ends.
        If IsAddValue Then

            EnumLinkedTubingSystemsEx(tsList)

        End If
    End Sub

    ''' <summary>
    ''' One-level search: adds ts, the systems ts links to and the systems that link to ts, without
    ''' following links any further.
    ''' </summary>
    Private Sub EnumLinkedTubingSystems(ByVal ts As TubingSystem, ByVal tsList As List(Of TubingSystem))
        If tsList.Contains(ts) = False Then
            tsList.Add(ts)
        End If

        For Each currenttubingsystem As TubingSystem In _tubingSystems
            For Each ls As LinkSystem In currenttubingsystem.LinkSystems
                If currenttubingsystem Is ts Then

                    If tsList.Contains(ls.TubingSystem) = False Then
                        tsList.Add(ls.TubingSystem)
                    End If

                ElseIf ls.TubingSystem Is ts Then
                    If tsList.Contains(currenttubingsystem) = False Then
                        tsList.Add(currenttubingsystem)
                        Exit For
                    End If

                End If
            Next
        Next

    End Sub

End Class

End Namespace
