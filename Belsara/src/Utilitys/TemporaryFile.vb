' A temporary file or folder whose file-system entry is created in the constructor and deleted in
' Dispose, kept as a keyed item of a TemporaryFiles collection. When a name prefix is given,
' numbered names such as "pre1.tmp" and "pre2.tmp" are tried in turn until one can be created.
' Otherwise a random name is used, or, for a file with no parent and no prefix,
' Path.GetTempFileName. When every attempt fails, FullPath is empty and the item still exists.
Option Explicit On

Imports Belsara.Utilitys
Imports System.IO

Namespace Utilitys
  Friend Class TemporaryFile
    Inherits BaseCollections.CountKeyObjectItemBase(Of TemporaryFiles, TemporaryFile)

#Region "定数"
    ''' <summary>
    ''' Upper bound on naming attempts before creation gives up.
    ''' </summary>
    Protected Const createTryCount As Integer = 1024

#End Region

#Region "プロパティ"
    Protected _type As TemporaryType = TemporaryType.File
    Protected _fullPath As String = ""
#End Region

    Public Sub New(ByVal ownerCollection As TemporaryFiles, key As Integer, type As TemporaryType, parentFolder As TemporaryFile, namePrefix As String)
      MyBase.New(ownerCollection, key)

      _type = type

      ' A parent that is not a folder is ignored, and the system temp folder is used instead.
      If parentFolder IsNot Nothing Then
        If parentFolder.Type <> TemporaryType.Folder Then parentFolder = Nothing
      End If

      If type = TemporaryType.File Then
        _fullPath = CreateTempFile(parentFolder, namePrefix)
      Else
        _fullPath = CreateTempFolder(parentFolder, namePrefix)
      End If

    End Sub

    ''' <summary>
    ''' Deletion errors are swallowed, a folder is removed with its contents, and the cleared path
    ''' stops any second attempt to delete.
    ''' </summary>
    Public Overrides Sub Dispose()
      If _disposed = False Then

        If _fullPath.Length <> 0 Then
          Try
            If _type = TemporaryType.File Then
              System.IO.File.Delete(_fullPath)
            Else
              System.IO.Directory.Delete(_fullPath, True)
            End If

          Catch ex As Exception
          End Try

          _fullPath = ""

        End If

        MyBase.Dispose()
      End If
    End Sub

#Region "ファイル/フォルダ作成"
    Protected Overridable Function CreateTempFile(parentFolder As TemporaryFile, namePrefix As String) As String
      Dim ret As String = ""

      ' Without a parent or a prefix, the system call creates an empty file in the temp folder,
      ' and a failure yields an empty path.
      If (parentFolder Is Nothing) AndAlso (namePrefix.Length = 0) Then
        ' すべて指定が無の場合、元の機能をそのまま呼ぶ
        Try
          ret = Path.GetTempFileName()
        Catch ex As Exception
          ret = ""
        End Try
      Else
        ' 追加オプション付の場合、テクニックを使って生成する
        Dim folder As String = Nothing
        If parentFolder Is Nothing Then
          folder = Path.GetTempPath()
        Else
          folder = parentFolder.FullPath
        End If

        Dim fileName As String = Nothing
        Dim count As Integer = 1
        Dim fs As System.IO.FileStream = Nothing
        ' FileMode.CreateNew fails when the name already exists, so each pass tries the next
        ' number or a new random name, up to createTryCount passes; when all fail, the path is
        ' left empty.
        Do
          If namePrefix.Length = 0 Then
            fileName = Path.GetFileNameWithoutExtension(Path.GetRandomFileName) & ".tmp"
          Else
            fileName = namePrefix & count.ToString & ".tmp"
          End If
          ret = Path.Combine(folder, fileName)

          Try
            fs = File.Open(ret, FileMode.CreateNew)
          Catch ex As Exception
            fs = Nothing
            ret = ""
          End Try

          count += 1

        Loop While (fs Is Nothing) AndAlso (count <= createTryCount)

        ' Only the stream is closed; the newly created empty file stays on disk for the caller.
        If fs IsNot Nothing Then fs.Close()

      End If

      Return ret
    End Function

    Protected Overridable Function CreateTempFolder(parentFolder As TemporaryFile, namePrefix As String) As String

      Dim ret As String = ""

      Dim folder As String = Nothing
      If parentFolder Is Nothing Then
        folder = Path.GetTempPath()
      Else
        folder = parentFolder.FullPath
      End If

      Dim folderName As String = Nothing
      Dim count As Integer = 1
      Dim di As DirectoryInfo = Nothing

      Do
        If namePrefix.Length = 0 Then
          folderName = Path.GetFileNameWithoutExtension(Path.GetRandomFileName)
        Else
          folderName = namePrefix & count.ToString
        End If
        ret = Path.Combine(folder, folderName)

        Try
          ' An existing folder leaves di unset, so the loop moves on to the next name rather than
          ' reusing that folder.
          If Directory.Exists(ret) = False Then
            di = Directory.CreateDirectory(ret)
          End If

        Catch ex As Exception
          di = Nothing
          ret = ""
        End Try

        count += 1

      Loop While (di Is Nothing) AndAlso (count <= createTryCount)

      ' Clears the last tried path when no folder was created within the attempt limit.
      If di Is Nothing Then ret = ""

      Return ret

    End Function
#End Region

    Public ReadOnly Property Type As TemporaryType
      Get
        Return _type
      End Get
    End Property

    Public ReadOnly Property FullPath As String
      Get
        Return _fullPath
      End Get
    End Property

  End Class

End Namespace
