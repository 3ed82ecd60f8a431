' Adds a raster image to an existing DXF item list: it finds the OBJECTS section, adds a
' RASTERVARIABLES object once per caller-supplied dictionary, and adds an IMAGEDEF object whose
' file name comes from SaveImageFile. Insertion positions are passed ByRef, so each added object
' moves the position on for the next one. Also includes helpers that map dash styles to linetype
' names and clean text into layer names.
Imports Belsara.DrawingObjects.Utilitys.Xml

Partial Public Class DirectDXFforPage

  ''' <summary>
  ''' Shares its signature with the Progress event of DirectDXFStream.
  ''' </summary>
  Public Delegate Sub ProgressEventHandler(ByVal sender As Object, ByVal e As SdoProgressEventArgs)

#Region " フィールド宣言 "

  '内部変数

#End Region

#Region " クラス内部処理 "

#Region " 作成処理 "

  ''' <summary>
  ''' The caller keeps objectRasterVariablesDic across calls so RASTERVARIABLES is written only
  ''' once, while one IMAGEDEF is added on every call. Nothing happens if no SECTION item named
  ''' OBJECTS is found.
  ''' </summary>
  Protected Sub AddObjects(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape, ByVal saveImageName As String, ByVal imageDefNo As String, ByVal imageDefReactorNo As String, ByRef objectRasterVariablesDic As Generic.Dictionary(Of String, Boolean))

    With directDXFAddDatas
      ' Also leaves the OBJECTS section item selected.
      Dim objectsIndex As Integer = SetItemsSelectedIndex(.DirectDXF.Items, "SECTION", "OBJECTS")
      If objectsIndex >= 0 Then
        ' Moves objectsIndex to the ENDSEC item of that section; if no ENDSEC follows, it stays at
        ' the SECTION item.
        For i As Integer = objectsIndex + 1 To .DirectDXF.Items.Count - 1
          .DirectDXF.Items.SelectedIndex = i
          Select Case .DirectDXF.Items.Name
            Case "ENDSEC"
              objectsIndex = i
              Exit For
          End Select
        Next i

        ' The key marks that RASTERVARIABLES was written; the call below moves objectsIndex on, so
        ' the IMAGEDEF goes after it.
        If objectRasterVariablesDic.ContainsKey("RASTERVARIABLES") = False Then
          '[RASTERVARIABLES]書込処理
          AddObjectsRasterVariables(directDXFAddDatas, objectsIndex)
          objectRasterVariablesDic.Add("RASTERVARIABLES", True)
        End If

        '[IMAGEDEF]書込処理
        AddObjectsImageDef(directDXFAddDatas, objectsIndex, shape, saveImageName, imageDefNo)
      End If
    End With

  End Sub

  ''' <summary>
  ''' [RASTERVARIABLES]書込処理
  ''' </summary>
  ''' <param name="directDXFAddDatas"></param>
  ''' <param name="objectsIndex"></param>
  ''' <remarks></remarks>
  Protected Sub AddObjectsRasterVariables(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef objectsIndex As Integer)

    ' Adds the new item at objectsIndex and selects it, then fills it with DXF group codes: 5 for
    ' the handle, a 102 pair for the reactor group, and 100 for the subclass marker.
    With directDXFAddDatas
      .DirectDXF.Items.SelectedIndex = objectsIndex
      .DirectDXF.Items.Add("RASTERVARIABLES", objectsIndex)
      ' When handles are on, a new handle is taken from HandleNumber in hex, and the counter is
      ' advanced so the next object gets a different one.
      If .HandleEnable = True Then
        .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
        .HandleNumber += 1
      End If
      .DirectDXF.Items.ValueAdd(102, "{ACAD_REACTORS")
      .DirectDXF.Items.ValueAdd(102, "}")
      If .AutoCADR13J = True Then
        .DirectDXF.Items.ValueAdd(100, "AcDbRasterVariables")
      End If
      .DirectDXF.Items.ValueAdd(90, "0")
      .DirectDXF.Items.ValueAdd(70, "1")
      .DirectDXF.Items.ValueAdd(71, "1")
      .DirectDXF.Items.ValueAdd(72, "1")

      ' Moves the ByRef position past the item just added so the next insertion follows it.
      objectsIndex += 1
    End With

  End Sub

  ''' <summary>
  ''' [IMAGEDEF]書込処理
  ''' </summary>
  ''' <param name="directDXFAddDatas"></param>
  ''' <param name="objectsIndex"></param>
  ''' <param name="shape"></param>
  ''' <param name="saveImageName"></param>
  ''' <param name="imageDefNo"></param>
  ''' <remarks></remarks>
  Protected Sub AddObjectsImageDef(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef objectsIndex As Integer, ByRef shape As SdoShape, ByVal saveImageName As String, ByVal imageDefNo As String)

    ' Implicit conversion; shape must actually be an SdoImageShape or the assignment throws.
    Dim imageShape As SdoImageShape = shape

    With directDXFAddDatas
      .DirectDXF.Items.SelectedIndex = objectsIndex
      .DirectDXF.Items.Add("IMAGEDEF", objectsIndex)
      If .HandleEnable = True Then
        ' Unlike RASTERVARIABLES, the handle here is supplied by the caller, so HandleNumber is
        ' not advanced.
        .DirectDXF.Items.ValueAdd(5, imageDefNo)
      End If
      .DirectDXF.Items.ValueAdd(102, "{ACAD_REACTORS")
      .DirectDXF.Items.ValueAdd(102, "}")
      If .AutoCADR13J = True Then
        .DirectDXF.Items.ValueAdd(100, "AcDbRasterImageDef")
      End If
      .DirectDXF.Items.ValueAdd(90, "0")
      .DirectDXF.Items.ValueAdd(1, saveImageName)
      ' Image width and height in pixels go in codes 10 and 20, formatted with _cultureInfo.
      .DirectDXF.Items.ValueAdd(10, imageShape.Image.Size.Width.ToString(_cultureInfo))
      .DirectDXF.Items.ValueAdd(20, imageShape.Image.Size.Height.ToString(_cultureInfo))
      .DirectDXF.Items.ValueAdd(280, "1")
      .DirectDXF.Items.ValueAdd(281, "5")

      ' Same ByRef advance as in AddObjectsRasterVariables.
      objectsIndex += 1
    End With

  End Sub

#End Region

#Region " 共通処理 "

  ''' <summary>
  ''' イメージファイルを保存する
  ''' </summary>
  ''' <param name="imageShape"></param>
  ''' <remarks></remarks>
  Protected Function SaveImageFile(ByVal imageShape As SdoImageShape) As String

    Dim ret As String = ""

    Try
      ' The image folder sits beside _filePath and is named after its file title, e.g. "plan.dxf"
      ' gives a folder "plan.files".
      Dim baseName As String = System.IO.Path.GetFileName(Me._filePath)
      Dim ext As String = System.IO.Path.GetExtension(baseName)
      Dim fileTitle As String = baseName.Substring(0, baseName.Length - ext.Length)
      Dim fileTitleFiles As String = fileTitle & ".files"
      Dim saveImageDir As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me._filePath), fileTitleFiles)
      If System.IO.Directory.Exists(saveImageDir) = False Then
        System.IO.Directory.CreateDirectory(saveImageDir)
      End If
      ' One PNG per shape, named from its Key, e.g. key 3 gives "Image3.png"; saving the same key
      ' again overwrites it.
      Dim saveImageName As String = "Image" & CInt(imageShape.Key).ToString & ".png"
      Dim saveImagePath As String = System.IO.Path.Combine(saveImageDir, saveImageName)

      ' The image is copied into a new Bitmap before saving, and the copy is disposed afterward.
      Using image As New Bitmap(imageShape.Image)
        image.Save(saveImagePath, System.Drawing.Imaging.ImageFormat.Png)
      End Using
      ' The returned path is relative, such as "plan.files\Image3.png", so it stays valid while
      ' the folder stays beside the DXF.
      ret = System.IO.Path.Combine(fileTitleFiles, saveImageName)

    Catch ex As Exception
      ' Failures are shown to the user and not rethrown; the caller then gets an empty string.
      Dim message As String = "イメージファイルの保存に失敗しました。" & vbCrLf & vbCrLf & ex.Message
      MessageBox.Show(message)
    End Try

    Return ret
  End Function

  Protected Function SetItemsSelectedIndex(ByRef items As DirectDXFStreamItems, ByVal sectionName As String, ByVal typeName As String) As Integer

    ' Starting at -1 makes the first search begin at index 0; each later search starts just after
    ' the previous hit.
    Dim ret As Integer = -1
    Do
      ret = items.FindName(sectionName, ret + 1)
      If ret < 0 Then
        Exit Do
      End If
      items.SelectedIndex = ret
      ' The first matching section whose code-2 value equals typeName ends the search, with that
      ' item left selected.
      If items.GetValueData(2, 0) = typeName Then
        Exit Do
      End If
    Loop

    ' A negative result means no section matched; SelectedIndex is then left at the last candidate
    ' checked.
    Return ret
  End Function

  Protected Function ConvLineType(ByVal lineStyle As System.Drawing.Drawing2D.DashStyle) As String
    Dim ret As String = ""

    Select Case lineStyle
      Case System.Drawing.Drawing2D.DashStyle.Solid
        ret = "CONTINUOUS"
      Case System.Drawing.Drawing2D.DashStyle.Dash
        ret = "DASHED"
      Case System.Drawing.Drawing2D.DashStyle.Dot
        ret = "DOT"
      Case System.Drawing.Drawing2D.DashStyle.DashDot
        ret = "DASHDOT"
      Case System.Drawing.Drawing2D.DashStyle.DashDotDot
        ' DashDotDot maps to "DIVIDE"; Custom and any other style fall back to "CONTINUOUS".
        ret = "DIVIDE"
      Case Else
        ret = "CONTINUOUS"
    End Select

    Return ret
  End Function

  Protected Function ConvLayerName(ByVal name As String) As String
    ' Input is uppercased first, so lowercase letters pass the A-Z test below. For example, "Layer
    ' 1.a" becomes "LAYER_1_A".
    name = UCase(name)

    Dim ret As String = ""
    Dim Letter As String = ""

    For i As Integer = 1 To Len(name)
      Letter = Mid(name, i, 1)
      ' Asc uses the system ANSI code page, where a double-byte character can give a value outside
      ' 0 to 255, including a negative one, hence the Abs.
      If Math.Abs(Asc(Letter)) > 255 Then                  '半角以外の文字が使われている場合
        ' Such a character is kept only if it sorts at or after the full-width zero; otherwise it
        ' becomes an underscore.
        If String.Compare(Letter, "０") >= 0 Then           '全角以降の場合
          ret &= Letter
        Else
          ret &= "_"
        End If
      Else
        Select Case Letter
          ' Only $, -, _, digits and A-Z survive; spaces, dots and any other single-byte
          ' characters become underscores.
          Case "$", "-", "_", "0" To "9", "A" To "Z"
            ret &= Letter
          Case Else
            ret &= "_"
        End Select
      End If
    Next i

    Return ret
  End Function

#End Region

#End Region

End Class
