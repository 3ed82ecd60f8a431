' Keeps the set of open documents and the recent-file list. Open creates a Document with the next
' key, lets it load the file and adds it only when loading succeeds. Add names untitled documents,
' moves the next key past the added one and raises ItemAdded. The recent-file list is read from
' AppConfig at construction and written back after every change, capped at
' fileAccessHistryMaxCount entries.
Imports System.IO
Imports System.ComponentModel

Namespace DocumentObjects

    '''<summary>Documentコレクション</summary>
    <Serializable()> Friend Class Documents
        Inherits Belsara.BaseCollections.CountKeyCollectionBase(Of Documents, Document)


#Region "Initializeルーチン"
        Public Sub New(ByVal root As Root)
            MyBase.New()
            _root = root
            _fileAccessHistrys = New List(Of String)

            ' Runs after the list exists and needs root.AppConfig to be available.
            LoadFileAccessHistrys()
        End Sub
#End Region

#Region " Public Methods "


#Region "生成関数"

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            ' Needs the root's MainWindow, whose SdoWrapper is handed to each new document.
            Return New Document(Me, key, _root.MainWindow.SdoWrapper)
        End Function
#End Region

        '''<summary>Document開く</summary>
        Public Function Open(ByVal filePath As String) As Document
            Dim openDocument As Document = Nothing

            'ファイル名空ならダイアログ表示
            If filePath.Length = 0 Then
                ' An empty path opens a file dialog in the configured current folder.
                Dim openFileDialog As New OpenFileDialog
                openFileDialog.InitialDirectory = _root.AppConfig.CurrentFolderPath
                openFileDialog.Filter = _
                    "すべてのファイル (*.*)|*.*|" & _
                    Application.ProductName & " ファイル " & _
                    "(*" & Document.DefaultFileExtension & ";" & _
                    "*" & Document.OldFileExtension & " )|" & _
                    "*" & Document.DefaultFileExtension & ";" & _
                    "*" & Document.OldFileExtension
                ' FilterIndex is 1-based, so 2 selects the program's own file filter, the second
                ' entry in Filter.
                openFileDialog.FilterIndex = 2

                ' On cancel filePath stays empty, so nothing is created and Nothing is returned.
                If openFileDialog.ShowDialog() = DialogResult.OK Then
                    filePath = openFileDialog.FileName
                End If
                openFileDialog.Dispose()
                openFileDialog = Nothing
            End If
            '該当ファイルあればアイテム生成
            If filePath.Length <> 0 Then
                ' The document is built with newKey but joins the collection only through Add
                ' below, which also moves newKey forward.
                openDocument = CType(CreateItem(newKey), Document)
                'オープン変換
                If Not openDocument.Open(filePath) Then
                    ' A document whose Open fails is dropped without being added, and the caller
                    ' gets Nothing.
                    openDocument = Nothing
                Else
                    '正常読み込めたものはdocuments追加
                    Add(openDocument)
                End If
            End If

            Return openDocument
        End Function

        Public Function Close() As Boolean
            Dim closeSuccess As Boolean = True
            '全アイテムClose
            For itemIndex As Integer = Count - 1 To 0 Step -1
                ' Walks from the last document to the first and stops at the first one whose Close
                ' returns False; the documents before it in the list are not asked.
                If Not ItemAt(itemIndex).Close() Then
                    closeSuccess = False
                    Exit For
                End If
            Next
            If closeSuccess Then
                ' Clear runs only when every document reported a successful close.
                Clear()
            End If
            Return closeSuccess
        End Function
#End Region

#Region "Public Event Declarations"
        '''<summary>要素と新規追加</summary>
        Public Event ItemAdded As DocumentsEventHandler
        Public Event ActiveItemChanged As EventHandler
        Public Event FileAccessHistryChanged As EventHandler

#End Region

#Region "Accessor Functions"
        Public Overridable ReadOnly Property Root() As Root
            Get
                Return _root
            End Get
        End Property
#End Region

#Region "Condition Declarations"
        <NonSerialized()> Protected _root As Root = Nothing
        Protected _activeItem As Document = Nothing
#End Region

        '''<summary>アクティブ要素</summary>
        Public Overridable Property ActiveItem() As Document
            Get
                Return _activeItem
            End Get
            Set(ByVal Value As Document)
                ' Assigning the same instance does nothing. Assigning Nothing stores it but
                ' neither calls Active nor raises ActiveItemChanged.
                If Not _activeItem Is Value Then
                    _activeItem = Value
                    If Not _activeItem Is Nothing Then
                        _activeItem.Active()
                        RaiseEvent ActiveItemChanged(Me, New DocumentEventArgs(_activeItem))
                    End If
                End If
            End Set
        End Property

        '''<summary>要素と新規追加</summary>
        Protected Overrides Sub Add(ByVal item As Document)
            ' Only documents without a file path get a generated name: the resource text for 物件
            ' followed by a running number, so the first untitled document gets suffix 1 and the
            ' next gets 2.
            If item.FilePath.Length = 0 Then
                item.Text = _root.TextManager.GetText(TextResourceKeys.物件) & _nameNumber.ToString
                _nameNumber += 1
            End If

            MyBase.Add(item)
            ' Keeps newKey above every added key. Example: with newKey 3, an item with key 5 gives
            ' newKey 6, while key 1 leaves it at 3.
            If item.Key >= newKey Then
                newKey = item.Key + 1
            End If
            RaiseEvent ItemAdded(Me, New DocumentEventArgs(item))
        End Sub
        Protected _nameNumber As Integer = 1

#Region "最近使ったファイル関係"
        Protected ReadOnly fileAccessHistryMaxCount As Integer = 10
        Protected _fileAccessHistrys As List(Of String) = Nothing
        Public ReadOnly Property FileAccessHistrys() As String()
            Get
                ' ToArray hands out a copy, so callers cannot change the list through it.
                Return _fileAccessHistrys.ToArray
            End Get
        End Property
        '''<summary>履歴追加</summary>
        Public Sub AddFileAccessHistry(ByVal addfilePath As String)
            '既存履歴排除
            Dim index As Integer = _fileAccessHistrys.Count - 1
            ' Walks backwards so RemoveAt does not shift unvisited entries. Paths are compared
            ' after GetFullPath, so a relative and an absolute spelling of the same file count as
            ' one entry.
            While index >= 0
                If IO.Path.GetFullPath(_fileAccessHistrys(index)) = IO.Path.GetFullPath(addfilePath) Then
                    _fileAccessHistrys.RemoveAt(index)
                End If
                index -= 1
            End While
            '追加
            _fileAccessHistrys.Insert(0, addfilePath)
            '超過消去
            If _fileAccessHistrys.Count > fileAccessHistryMaxCount Then
                ' Loading keeps at most ten entries and each call inserts one, so dropping the
                ' single oldest entry is enough to hold the cap.
                _fileAccessHistrys.RemoveAt(_fileAccessHistrys.Count - 1)
            End If

            SaveFileAccessHistrys()

            Me.OnFileAccessHistryChanged(New EventArgs())
        End Sub
        '''<summary>履歴クリア</summary>
        Public Sub ClearFileAccessHistrys()
            _fileAccessHistrys.Clear()

            SaveFileAccessHistrys()

            Me.OnFileAccessHistryChanged(New EventArgs())
        End Sub
        '''<summary>履歴読み込み</summary>
        Protected Sub LoadFileAccessHistrys()
            _fileAccessHistrys.Clear()
            For index As Integer = 1 To fileAccessHistryMaxCount
                Dim filePath As String = _root.AppConfig.GetFileAccessHistry(index)
                ' Stops at the first empty slot, so entries stored after a gap are not read.
                If filePath.Length = 0 Then
                    Exit For
                Else
                    _fileAccessHistrys.Add(filePath)
                End If
            Next
        End Sub
        '''<summary>履歴保管</summary>
        Protected Sub SaveFileAccessHistrys()
            ' The stored slots are cleared first so that entries removed from the list do not
            ' remain in AppConfig. Slots are numbered from 1, matching LoadFileAccessHistrys.
            _root.AppConfig.ClearFileAccessHistrys()
            Dim saveIndex As Integer = 1
            For Each filePath As String In _fileAccessHistrys
                _root.AppConfig.SetFileAccessHistry(saveIndex, filePath)
                saveIndex += 1
                If saveIndex > fileAccessHistryMaxCount Then
                    Exit For
                End If
            Next
        End Sub
        Public Sub OnFileAccessHistryChanged(ByVal e As EventArgs)
            RaiseEvent FileAccessHistryChanged(Me, e)
        End Sub
#End Region
    End Class

End Namespace
