' A collection that creates and tracks TemporaryFile items, with each new item keyed by the base
' class's newKey. The AddFile and AddFolder overloads choose the kind of entry, the parent folder
' and the name prefix, and an empty prefix means a system-chosen name. Because the file or folder
' is created while the item is constructed, Add returns an item that already exists on disk, or
' has an empty FullPath.
Option Explicit On

Imports Belsara.BaseCollections

Namespace Utilitys
  Friend Class TemporaryFiles
    Inherits CountKeyCollectionBase(Of TemporaryFiles, TemporaryFile)

    Public Sub New()
      MyBase.New()
    End Sub

#Region "ファイル/フォルダの追加"
    Public Function AddFile() As TemporaryFile
      Return Add(TemporaryType.File, Nothing, "")
    End Function

    Public Function AddFile(ByVal namePrefix As String) As TemporaryFile
      Return Add(TemporaryType.File, Nothing, namePrefix)
    End Function

    Public Function AddFile(ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As TemporaryFile
      Return Add(TemporaryType.File, parentFolder, namePrefix)
    End Function

    Public Function AddFolder() As TemporaryFile
      Return Add(TemporaryType.Folder, Nothing, "")
    End Function

    Public Function AddFolder(ByVal namePrefix As String) As TemporaryFile
      Return Add(TemporaryType.Folder, Nothing, namePrefix)
    End Function

    ''' <summary>
    ''' The item is added even when creation failed, so callers must check FullPath for an empty
    ''' string.
    ''' </summary>
    Public Overloads Function Add(ByVal Type As TemporaryType, ByVal parentFolder As TemporaryFile, ByVal namePrefix As String) As TemporaryFile
      Dim t As TemporaryFile = CreateItem(newKey, Type, parentFolder, namePrefix)
      Add(t)
      Return t
    End Function
#End Region

    ''' <summary>
    ''' Base-class creation hook that receives only a key, so it makes a plain temporary file in the
    ''' system temp folder.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Return CreateItem(key, TemporaryType.File, Nothing, "")
    End Function

    Protected Overloads Function CreateItem(ByVal key As Integer, ByVal Type As TemporaryType, parentFolder As TemporaryFile, namePrefix As String) As TemporaryFile
      Return New TemporaryFile(Me, key, Type, parentFolder, namePrefix)
    End Function

  End Class
End Namespace
