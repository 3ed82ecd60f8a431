' Keeps a growable list of function points in an array buffer. Only the first _count entries are
' live; the rest are leftovers from earlier use. Allocate and AddAllocate grow the buffer before
' any write and never shrink it. Queries scan the live entries by type, by type and position, or
' for the nearest point of a type, and LoadXml and AppendXml map entries to Item child elements.
' Because this is a structure, plain assignment copies only the array reference, so both copies
' write into the same buffer.
Option Explicit On
Option Strict On

Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys.XmlTools

''' <summary>機能点郡を定義します。</summary>
<Serializable()> _
Public Structure SdoFunctionPoints
  ''' <summary>登録されている機能点にアクセスできます。</summary>
  Public Item() As SdoFunctionPoint
  ''' <summary>登録されている機能点数</summary>
  Private _count As Integer

  ''' <summary>
  ''' 空の点集合インスタンスを生成する
  ''' </summary>
  ''' <param name="allocateSize">割り当てて追加する機能点数</param>
  Public Sub New(ByVal allocateSize As Integer)
    Clear(allocateSize)
  End Sub

  ''' <summary>
  ''' 点集合のコピーインスタンスを生成します。
  ''' </summary>
  Public Sub New(ByRef source As SdoFunctionPoints)
    ' Import allocates a fresh buffer here because Item starts as Nothing, so the copy does not
    ' share storage with source.
    Import(source)
  End Sub

  ''' <summary>
  ''' 新しい機能点郡インスタンスを生成します。
  ''' </summary>
  ''' <param name="parent">対象XMLエレメント</param>
  ''' <param name="provider">取り込み時の変換方法を指定するプロバイダ</param>
  Public Sub New(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
    LoadXml(parent, provider)
  End Sub

  ''' <summary>
  ''' 規定の要素数を保持するようにバッファをメモリに読み込みます
  ''' </summary>
  ''' <param name="allocateSize">バッファから読み取る機能点数</param>
  ''' <remarks>割り当てられたバッファは縮小されません。</remarks>
  Private Sub Allocate(ByVal allocateSize As Integer)
    If (Item Is Nothing) Then
      ' With allocateSize 0 this makes an empty array (upper bound -1), so later code can read
      ' Item.Length without a null check.
      ReDim Item(allocateSize - 1)
    ElseIf (allocateSize > Item.Length) Then
      Array.Resize(Item, allocateSize)
    End If
  End Sub

  ''' <summary>
  ''' 新規追加分だけバッファを読み込みます
  ''' </summary>
  Private Sub AddAllocate()
    If (Item Is Nothing) Then
      Allocate(1)
    ElseIf ((_count + 1) > Item.Length) Then
      ' The new size is double the needed size. With 3 live items in a 3-slot buffer it grows to
      ' 8; an empty 0-slot array grows to 2.
      Allocate((_count + 1) * 2)
    End If
  End Sub

  ''' <summary>
  ''' 保持している機能点点集合をクリアします
  ''' </summary><remarks>バッファは消去しません。</remarks>
  Public Overloads Sub Clear()
    Clear(0)
  End Sub

  ''' <summary>
  ''' 保持している機能点郡をクリアして要素数を規定値に設定します
  ''' </summary>
  ''' <param name="allocateSize">バッファに読み込む機能点数</param>
  ''' <remarks>新しい要素数がすでに要素で占められている場合、残りの要素は設定されているままになります</remarks>
  Public Overloads Sub Clear(ByVal allocateSize As Integer)
    Allocate(allocateSize)
    ' Entries beyond the new count stay in the buffer, and Count is the only thing that marks them
    ' as gone.
    _count = 0
  End Sub

  ''' <summary>
  ''' 保持している機能点数を取得します
  ''' </summary>
  Public ReadOnly Property Count() As Integer
    Get
      Return (_count)
    End Get
  End Property

  ''' <summary>
  ''' 指定されたタイプの機能点があれば真
  ''' </summary>
  Public Function Contains(ByVal type As SdoFunctionPointTypes) As Boolean
    Dim result As Boolean = False

    For i As Integer = 0 To (_count - 1)
      If (Item(i).Type = type) Then
        result = True
        Exit For
      End If
    Next

    Return (result)
  End Function

  ''' <summary>
  ''' 指定されたタイプと座標を含む機能点があれば真
  ''' </summary>
  Public Function Contains(ByVal type As SdoFunctionPointTypes, ByVal point As SdoPoint) As Boolean
    Dim result As Boolean = False

    For p As Integer = 0 To _count - 1
      ' Both the type and a position accepted by SdoPoint.Identical must match within the same
      ' entry.
      If (Me.Item(p).Type = type) AndAlso _
        (Me.Item(p).Location.Identical(point)) Then
        result = True
        Exit For
      End If
    Next

    Return (result)
  End Function

  ''' <summary>
  ''' 位置座標を基点とする機能点があればtrue
  ''' 基点があれば基点をresultに設定します
  ''' </summary>
  ''' <remarks>履歴：SO0010</remarks>
  Public Function FirstLocationPoint(ByRef result As SdoPoint) As Boolean
    Dim ret As Boolean = False

    For f As Integer = 0 To Me._count - 1
      ' Only the first LocationPoint entry is reported, and result is left unchanged when there is
      ' none.
      If (Me.Item(f).Type = SdoFunctionPointTypes.LocationPoint) Then
        ret = True
        result = Me.Item(f).Location
        Exit For
      End If
    Next

    Return ret
  End Function

  ''' <summary>
  ''' 指定された点集合を含めて登録しなおし
  ''' </summary>
  Public Sub Import(ByRef source As SdoFunctionPoints)
    If (source.Item Is Nothing) Then
      Allocate(0)
    Else
      Allocate(source.Item.Length)
      ' The whole source buffer is copied, stale tail entries included, but only source.Count of
      ' them become live.
      Array.Copy(source.Item, Item, source.Item.Length)
    End If
    _count = source.Count
  End Sub

  ''' <summary>
  ''' 機能点を追加します
  ''' </summary>
  Public Overloads Sub Add(ByVal type As SdoFunctionPointTypes, ByVal x As Double, ByVal y As Double, _
   Optional ByVal height As Double = 0, Optional ByVal pageLink As Boolean = False, Optional ByVal tag As String = "")
    AddAllocate()
    ' Slot Count is reset, then its fields are written directly into the buffer.
    Item(Count) = New SdoFunctionPoint()
    With Item(Count)
      .Type = type
      .Location.X = x
      .Location.Y = y
      .Height = height
      .PageLink = pageLink
      ' Note is not assigned, so the new entry keeps the default Nothing note. The String tag is
      ' stored in the Object field.
      .Tag = tag
    End With
    _count += 1
  End Sub

  ''' <summary>
  ''' 機能点を追加します
  ''' </summary>
  Public Overloads Sub Add(ByRef point As SdoFunctionPoint)
    ' The structure is copied into the buffer, so later changes to the caller's point do not reach
    ' the list.
    AddAllocate()
    Item(Count) = point
    _count += 1
  End Sub

  ''' <summary>
  ''' 機能点郡を追加します
  ''' </summary>
  ''' <param name="points">追加する機能点郡</param>
  Public Overloads Sub Add(ByRef points As SdoFunctionPoints)
    If (points.Count > 0) Then
      ' The buffer grows to at least the combined count, so the block copy below fits after the
      ' last live entry.
      Allocate(_count + points.Count)
      Array.Copy(points.Item, 0, Item, _count, points.Count)
      _count += points.Count
    End If
  End Sub

  ''' <summary>
  ''' 指定された機能点を1つ削除します
  ''' </summary>
  ''' <param name="index">削除対象の機能点のインデックス</param>
  Public Sub Remove(ByVal index As Integer)
    If (_count > 0) Then
      ' Entries after index move down one slot. With 5 items and index 1, items 2 to 4 go to slots
      ' 1 to 3 and the count becomes 4.
      Array.Copy(Item, (index + 1), Item, index, ((_count - index) - 1))
      _count -= 1
    End If
  End Sub

  ''' <summary>
  ''' 座標点をの端数を整数に丸めます
  ''' </summary>
  ''' <remarks>履歴：ST0001</remarks>
  Public Sub RoundPoint()
    For p As Integer = 0 To Me.Count - 1
      Me.Item(p).Location.RoundPoint()
    Next
  End Sub

  ''' <summary>
  ''' 指定された座標点と一番近い機能点のインデックスを返します
  ''' </summary>
  ''' <param name="point">座標点</param>
  ''' <param name="type">機能点のタイプ</param>
  ''' <returns>見つかったインデックス、見つからない場合は-1</returns>
  Public Function GetNearDistance(ByRef point As SdoPoint, ByVal type As SdoFunctionPointTypes) As Integer
    Dim result As Double = 0
    Dim index As Integer = -1

    For p As Integer = 0 To Me.Count - 1
      If (Me.Item(p).Type = type) Then
        ' The first entry of the requested type sets the starting distance, and a later one
        ' replaces it only when strictly nearer, so on a tie the lowest index wins. If no entry
        ' has the type, the result stays -1.
        If (index < 0) Then
          result = SdoTools.GetPointDistance(Me.Item(p).Location, point)
          index = p
        Else
          Dim nextResult As Double = SdoTools.GetPointDistance(Me.Item(p).Location, point)
          If (nextResult < result) Then
            result = nextResult
            index = p
          End If
        End If
      End If
    Next

    Return index
  End Function

  ''' <summary>Xmlから設定します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  ''' <param name="provider">取り込み時の変換方法を指定するプロバイダ</param>
  Public Sub LoadXml(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
    ' Clear(0) keeps the buffer but resets the count, so loading replaces the contents rather than
    ' appending to them.
    Clear(0)

    Dim e As XmlElement
    For Each child As XmlNode In parent.ChildNodes
      ' Nodes that are not elements, and elements not named Item, are skipped.
      e = TryCast(child, XmlElement)
      If (e IsNot Nothing AndAlso e.Name = "Item") Then
        Me.Add(New SdoFunctionPoint(e, provider))
      End If
    Next
  End Sub

  ''' <summary>Xmlを追加します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  Public Sub AppendXml(ByVal parent As XmlElement)
    For i As Integer = 0 To _count - 1
      ' Each live entry gets its own Item element, the same name LoadXml looks for, so output
      ' written here reads back.
      Item(i).AppendXml(AppendElement(parent, "Item"))
    Next
  End Sub
End Structure
