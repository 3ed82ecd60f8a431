' Holds an ordered list of points in a growable array where only the first Count entries are live.
' On top of it are built bounds, nearest-point search, ordering, rotation, duplicate removal,
' cyclic comparison, conversion to line segments and XML round-tripping. Allocate and AddAllocate
' grow the buffer before every insertion and never shrink it, so removal only moves entries and
' lowers the count. Item is public and the default property indexes it directly, so callers must
' keep indexes below Count themselves.
Option Explicit On
Option Strict On

Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys.XmlTools

''' <summary>座標点郡を定義します。</summary>
<Serializable()> _
Public Class SdoPoints
  ''' <summary>登録されている座標点にアクセスできます。</summary>
  Public Item() As SdoPoint = {}
  ''' <summary>登録されている座標点数</summary>
  Private _count As Integer = 0

  ''' <summary>指定したインデックスの座標点（Item(index) と同じ）。</summary>
  Default Public Property Point(ByVal index As Integer) As SdoPoint
    Get
      Return Item(index)
    End Get
    Set(ByVal value As SdoPoint)
      Item(index) = value
    End Set
  End Property

  ''' <summary>新しい、空の座標点郡インスタンスを生成します。</summary>
  Public Sub New()
  End Sub

  ''' <summary>新しい、空の座標点郡インスタンスを生成します。</summary>
  ''' <param name="allocateSize">割り当てて追加する座標点数</param>
  Public Sub New(ByVal allocateSize As Integer)
    Clear(allocateSize)
  End Sub

  ''' <summary>座標点郡の複製インスタンスを生成します。</summary>
  ''' <param name="source">複製元</param>
  Public Sub New(ByVal source As SdoPoints)
    ' Item starts as this instance's own empty array and Import grows it to source's length, so
    ' the copy owns its buffer.
    Import(source)
  End Sub

  ''' <summary>新しい座標点郡インスタンスを初期設定します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  ''' <param name="provider">取り込み時の変換方法を指定するプロバイダ</param>
  Public Sub New(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
    LoadXml(parent, provider)
  End Sub

  ''' <summary>複製インスタンスを生成します。</summary>
  Public Function Clone() As SdoPoints
    ' The clone has its own buffer, so changes to either list do not affect the other.
    Return (New SdoPoints(Me))
  End Function

  ''' <summary>規定の要素数を保持するようにバッファをメモリに読み込みます。</summary>
  ''' <param name="allocateSize">バッファから読み取る座標点数</param>
  ''' <remarks>割り当てられたバッファは縮小されません。</remarks>
  Private Sub Allocate(ByVal allocateSize As Integer)
    If (Item Is Nothing) Then
      ' This branch runs only when Item has been set to Nothing from outside, since the field
      ' starts as an empty array; allocateSize 0 then gives an empty array again.
      ReDim Item(allocateSize - 1)
    ElseIf (allocateSize > Item.Length) Then
      Array.Resize(Item, allocateSize)
    End If
  End Sub

  ''' <summary>新規追加分だけバッファを読み込みます。</summary>
  Private Sub AddAllocate()
    If (Item Is Nothing) Then
      Allocate(1)
    ElseIf ((_count + 1) > Item.Length) Then
      ' The new size is double the needed size, so a full 4-slot buffer becomes 10 slots.
      Allocate((_count + 1) * 2)
    End If
  End Sub

  ''' <summary>保持している座標点郡をクリアします。</summary>
  ''' <remarks>バッファは消去しません。</remarks>
  Public Overloads Sub Clear()
    Clear(0)
  End Sub

  ''' <summary>保持している座標点郡をクリアして要素数を規定値に設定します。</summary>
  ''' <param name="allocateSize">バッファに読み込む座標点数</param>
  ''' <remarks>新しい要素数がすでに要素で占められている場合、残りの要素は設定されているままになります</remarks>
  Public Overloads Sub Clear(ByVal allocateSize As Integer)
    Allocate(allocateSize)
    ' Stale entries remain beyond the new count and are overwritten by later adds.
    _count = 0
  End Sub

  ''' <summary>保持している座標点数を取得します。</summary>
  Public ReadOnly Property Count() As Integer
    Get
      Return (_count)
    End Get
  End Property

  ''' <summary>
  ''' 指定された座標点郡を含めて登録しなおし
  ''' </summary>
  ''' <param name="source">複製したい座標点郡</param>
  Public Sub Import(ByVal source As SdoPoints)
    ' A Nothing source gives an empty list and keeps whatever buffer this instance already has.
    If ((source Is Nothing) OrElse (source.Item Is Nothing)) Then
      Allocate(0)
      _count = 0
    Else
      Allocate(source.Item.Length)
      Array.Copy(source.Item, Item, source.Item.Length)
      _count = source.Count
    End If
  End Sub

  ''' <summary>指定された座標点が含まれている場合に真を返します。</summary>
  ''' <param name="p">検索する座標点</param>
  ''' <param name="tolerance">座標点に微小な差を許容する場合に真</param>
  ''' <remarks>座標点に微小な差を許容する場合該当座標点があればパフォーマンスは低下します。</remarks>
  Public Function Contains(ByVal p As SdoPoint, ByVal tolerance As Boolean) As Boolean
    Dim result As Boolean = False

    ' The tolerant branch compares each live entry with Identical. The exact branch uses
    ' Array.IndexOf, which searches the whole buffer with Equals, so the index must also be below
    ' _count to rule out leftover entries.
    If (tolerance) Then
      For i As Integer = 0 To (_count - 1)
        If (Item(i).Identical(p)) Then
          result = True
          Exit For
        End If
      Next
    Else
      Dim index As Integer = Array.IndexOf(Item, p)
      If ((index >= 0) AndAlso (index < _count)) Then
        result = True
      End If
    End If

    Return (result)
  End Function

  ''' <summary>座標点を追加します。</summary>
  ''' <param name="x">追加座標のX値</param>
  ''' <param name="y">追加座標のY値</param>
  Public Overloads Sub Add(ByVal x As Double, ByVal y As Double)
    AddAllocate()
    ' The fields are set on the buffer slot in place, overwriting whatever that slot held before.
    With Item(_count)
      .X = x
      .Y = y
    End With
    _count += 1
  End Sub

  ''' <summary>座標点を追加します。</summary>
  ''' <param name="p">追加する座標点</param>
  Public Overloads Sub Add(ByRef p As SdoPoint)
    AddAllocate()
    Item(_count) = p
    _count += 1
  End Sub

  ''' <summary>座標点郡を追加します。</summary>
  ''' <param name="ps">追加する座標点郡</param>
  Public Overloads Sub Add(ByVal ps As SdoPoints)
    ' The loop end is read once at the start, so passing this same list appends one copy of its
    ' current contents.
    For i As Integer = 0 To (ps._count - 1)
      Add(ps.Item(i))
    Next
  End Sub

  ''' <summary>指定された座標点が含まれていない場合に座標点を追加します</summary>
  ''' <param name="p">追加する座標点</param>
  ''' <param name="tolerance">座標点に微小な差を許容する場合に真</param>
  ''' <remarks>座標点に微小な差を許容する場合該当座標点があればパフォーマンスは低下します。</remarks>
  Public Sub Merge(ByVal p As SdoPoint, ByVal tolerance As Boolean)
    If (Me.Contains(p, tolerance) = False) Then
      Me.Add(p)
    End If
  End Sub

  ''' <summary>指定された座標点が含まれていない場合に座標点を追加します</summary>
  ''' <param name="ps">追加する座標点</param>
  ''' <param name="tolerance">座標点に微小な差を許容する場合に真</param>
  ''' <remarks>座標点に微小な差を許容する場合該当座標点があればパフォーマンスは低下します。</remarks>
  Public Sub Merge(ByVal ps As SdoPoints, ByVal tolerance As Boolean)
    For i As Integer = 0 To (ps._count - 1)
      ' Each point is checked against the list as it grows, so duplicates inside ps are also added
      ' only once.
      Me.Merge(ps.Item(i), tolerance)
    Next
  End Sub

  ''' <summary>
  ''' 指定されたインデックスに座標点を挿入します
  ''' </summary>
  Public Overloads Sub Insert(ByVal index As Integer, ByRef p As SdoPoint)
    Me.Insert(index, p.X, p.Y)
  End Sub

  ''' <summary>
  ''' 指定されたインデックスに座標点を挿入します
  ''' </summary>
  Public Overloads Sub Insert(ByVal index As Integer, ByVal x As Double, ByVal y As Double)
    ' Room for one more entry is made before the shift, so the last live entry can move into the
    ' next slot.
    AddAllocate()
    If (_count > 0) Then
      ' Entries from index on move up one slot. With 3 items and index 1, items 1 and 2 go to
      ' slots 2 and 3; an index equal to Count copies nothing and appends.
      Array.Copy(Item, index, Item, (index + 1), (_count - index))
    End If
    With Item(index)
      .X = x
      .Y = y
    End With
    _count += 1
  End Sub

  ''' <summary>
  ''' 指定されたインデックスの座標点を1つ削除します
  ''' </summary>
  Public Sub Remove(ByVal index As Integer)
    If (_count > 0) Then
      ' Everything after index moves down one slot, and the vacated last slot keeps its old value
      ' but is no longer counted.
      Array.Copy(Item, (index + 1), Item, index, ((_count - index) - 1))
      _count -= 1
    End If
  End Sub

  ''' <summary>
  ''' 指定されたインデックスから座標点を削除します
  ''' </summary>
  ''' <param name="index">削除対象の座標点のインデックス</param>
  ''' <param name="removeCount">削除対象の座標点数</param>
  Public Sub Remove(ByVal index As Integer, ByVal removeCount As Integer)
    If ((_count > 0) AndAlso (removeCount > 0)) Then
      ' The copied length is _count - index - removeCount. With 6 items, index 1 and removeCount
      ' 2, items 3 to 5 move to slots 1 to 3 and the count becomes 4.
      Array.Copy(Item, (index + removeCount), Item, index, ((_count - index - 1) - (removeCount - 1)))
      _count -= removeCount
    End If
  End Sub

  ''' <summary>座標点をオフセットします。</summary>
  ''' <param name="dp">オフセットする移動量</param>
  Public Overloads Sub Offset(ByRef dp As SdoPoint)
    Offset(dp.X, dp.Y)
  End Sub

  ''' <summary>座標点をオフセットします。</summary>
  ''' <param name="dx">X値の移動量</param>
  ''' <param name="dy">Y値の移動量</param>
  Public Overloads Sub Offset(ByVal dx As Double, ByVal dy As Double)
    For i As Integer = 0 To (_count - 1)
      Item(i).Offset(dx, dy)
    Next
  End Sub

  ''' <summary>座標点をの端数を整数に丸めます</summary>
  ''' <remarks>履歴：ST0001</remarks>
  Public Sub RoundPoint()
    For p As Integer = 0 To Me.Count - 1
      Me.Item(p).RoundPoint()
    Next
  End Sub

  ''' <summary>この座標点郡を包含する領域を取得します。</summary>
  Public Function GetRectRegion() As SdoRectRegion
    Return (GetRectRegion(0D))
  End Function

  ''' <summary>この座標点郡を包含する線幅付き領域を取得します。</summary>
  ''' <param name="lineWidth">包含する線幅</param>
  ''' <remarks>必ず上左が始点下右が終点となります。</remarks>
  Public Function GetRectRegion(ByVal lineWidth As Double) As SdoRectRegion
    Dim result As New SdoRectRegion(0, 0, 0, 0)

    ' With no points the region stays (0,0,0,0), and only the line width widens it.
    If (_count > 0) Then
      With result
        .X1 = Item(0).X
        .Y1 = Item(0).Y
        .X2 = Item(0).X
        .Y2 = Item(0).Y
        For i As Integer = 1 To (_count - 1)
          If (Item(i).X < .X1) Then
            .X1 = Item(i).X
          End If
          If (Item(i).Y < .Y1) Then
            .Y1 = Item(i).Y
          End If
          If (Item(i).X > .X2) Then
            .X2 = Item(i).X
          End If
          If (Item(i).Y > .Y2) Then
            .Y2 = Item(i).Y
          End If
        Next
      End With
    End If

    If (lineWidth <> 0) Then
      ' Half the width is added on every side. Points (1,5) and (4,2) with width 2 give X1 0, Y1
      ' 1, X2 5, Y2 6.
      Dim lw2 As Double = (lineWidth / 2D)
      With result
        .X1 -= lw2
        .Y1 -= lw2
        .X2 += lw2
        .Y2 += lw2
      End With
    End If

    Return (result)
  End Function

  ''' <summary>
  ''' 最大長線分の中点を取得します
  ''' </summary>
  ''' <param name="close">閉じた状態の場合は真</param>
  Public Function GetMaxLengthLineMidPoint(ByVal close As Boolean) As SdoPoint
    Dim p As SdoPoint = Nothing

    ' A segment's midpoint is taken only when it is strictly longer than every earlier segment, so
    ' the first of equally long segments wins. With no segment longer than zero, the default
    ' SdoPoint is returned.
    If (_count > 0) Then
      '各線分の長さを取得.
      Dim maxLineLength As Double = 0D
      Dim lineLength As Double
      For i As Integer = 0 To (_count - 2)
        lineLength = SdoTools.GetPointDistance(Me.Item(i), Me.Item(i + 1))
        If (lineLength > maxLineLength) Then
          '最大長を更新.
          maxLineLength = lineLength
          '中点座標を取得.
          p = SdoTools.GetMiddlePoint(Me.Item(i), Me.Item(i + 1))
        End If
      Next

      '閉じている場合は始点終点を結ぶ線.
      If (close) Then
        ' The closing segment from the last point back to the first replaces the result only when
        ' it is strictly longer than all the open segments.
        lineLength = SdoTools.GetPointDistance(Me.Item(_count - 1), Me.Item(0))
        If (lineLength > maxLineLength) Then
          '最大長を更新.
          maxLineLength = lineLength
          '中点座標を取得.
          p = SdoTools.GetMiddlePoint(Me.Item(_count - 1), Me.Item(0))
        End If
      End If
    End If

    Return (p)
  End Function

  ''' <summary>一番近い座標点のインデックスを返します。</summary>
  Public Function GetIndexOfNearPoint(ByVal p As SdoPoint) As Integer
    Dim result As Integer = -1

    If (_count > 0) Then
      ' The search starts at index 0 with its distance, and a later point wins only when strictly
      ' nearer, so ties keep the lowest index. An empty list returns -1.
      result = 0
      Dim nearPointDistance As Double = SdoTools.GetPointDistance(p, Item(0))
      Dim nextPointDistance As Double
      For i As Integer = 1 To (_count - 1)
        nextPointDistance = SdoTools.GetPointDistance(p, Item(i))
        If (nextPointDistance < nearPointDistance) Then
          nearPointDistance = nextPointDistance
          result = i
        End If
      Next
    End If

    Return (result)
  End Function

  ''' <summary>座標点をソートして設定します。</summary>
  ''' <param name="basePoint">基点</param>
  Public Overloads Sub Sort(ByVal basePoint As SdoPoint)
    ' This is a selection sort by distance from basePoint. Each pass finds the nearest remaining
    ' point and swaps it into position i1, so points at equal distances can change their relative
    ' order.
    For i1 As Integer = 0 To (_count - 2)
      '一番近い点を検索.
      Dim nearPointDistance As Double = SdoTools.GetPointDistance(basePoint, Item(i1))
      Dim nearPointIndex As Integer = i1
      Dim nextPointDistance As Double
      For i2 As Integer = (i1 + 1) To (_count - 1)
        nextPointDistance = SdoTools.GetPointDistance(basePoint, Item(i2))
        If (nextPointDistance < nearPointDistance) Then
          nearPointDistance = nextPointDistance
          nearPointIndex = i2
        End If
      Next

      '一番近い点が同じでなければ入れ替え.
      If (nearPointIndex <> i1) Then
        Dim np As SdoPoint = Item(i1)
        Item(i1) = Item(nearPointIndex)
        Item(nearPointIndex) = np
      End If
    Next
  End Sub

  ''' <summary>座標点をソートして設定します。</summary>
  Public Overloads Sub Sort()
    For i1 As Integer = 0 To (_count - 2)
      ' Points are compared by their rounded copies, first on X and then on Y, but the original
      ' unrounded points are the ones moved.
      Dim rNearPoint As SdoPoint = SdoPoint.GetRoundPoint(Item(i1))
      Dim nearPointIndex As Integer = i1
      For i2 As Integer = (i1 + 1) To (_count - 1)
        Dim rNextPoint As SdoPoint = SdoPoint.GetRoundPoint(Item(i2))
        If ((rNextPoint.X < rNearPoint.X) OrElse _
            ((rNextPoint.X = rNearPoint.X) AndAlso (rNextPoint.Y < rNearPoint.Y))) Then
          rNearPoint = rNextPoint
          nearPointIndex = i2
        End If
      Next

      '一番近い点が同じでなければ入れ替え.
      If (nearPointIndex <> i1) Then
        Dim np As SdoPoint = Item(i1)
        Item(i1) = Item(nearPointIndex)
        Item(nearPointIndex) = np
      End If
    Next
  End Sub

  ''' <summary>
  ''' 点郡位置を移動して一致していれば真
  ''' </summary>
  Public Function ShiftCompare(ByVal ps As SdoPoints) As Boolean
    Dim result As Boolean = False

    ' Two empty lists match, and lists of different length never do.
    If ((Me._count = 0) AndAlso (ps.Count = 0)) Then
      result = True
    ElseIf (Me._count = ps.Count) Then
      ' Every position holding ps's first point is tried as a start for the same closed sequence
      ' in the same direction. For A,B,C against B,C,A, the B at index 1 is followed through C and
      ' then, after wrapping, A.
      For p0Index As Integer = 0 To Me._count - 1
        If (Me.Item(p0Index).Identical(ps.Item(0))) Then
          Dim p1Index As Integer = p0Index + 1
          result = True
          For c As Integer = 1 To ps.Count - 1
            ' Wrap to the start so the walk continues round the closed sequence.
            If (p1Index >= Me._count) Then
              p1Index = 0
            End If
            If (Me.Item(p1Index).Identical(ps.Item(c)) = False) Then
              result = False
              Exit For
            End If
            p1Index += 1
          Next
          ' The search stops once one start position matches fully. Otherwise result is set True
          ' again at the next candidate, and if none matches it ends False.
          If (result) Then
            Exit For
          End If
        End If
      Next
    End If

    Return (result)
  End Function

  ''' <summary>重複している座標を１つにまとめる</summary>
  Public Sub Optimize()
    ' Walking from the end, each point is compared with the points before it until one differs,
    ' and the run of identical neighbours keeps only its first point. For A,A,A,B the pass at
    ' index 2 removes indexes 1 and 2, leaving A,B. Only neighbouring duplicates merge, and the
    ' last point is never compared with the first.
    For p1Index As Integer = (_count - 1) To 1 Step -1
      Dim p0Index As Integer = p1Index
      Do While ((p0Index > 0) AndAlso (Me.Item(p1Index).Identical(Me.Item(p0Index - 1))))
        p0Index -= 1
      Loop
      If (p1Index <> p0Index) Then
        Me.Remove(p0Index + 1, p1Index - p0Index)
        ' The scan continues from the start of the collapsed run, since the entries after it have
        ' moved.
        p1Index = p0Index
      End If
    Next
  End Sub

  ''' <summary>座標点を回.</summary>
  ''' <param name="pin">回転の中心となるピンポイント</param>
  ''' <param name="angle">回転角度(ラジアン)</param>
  Public Sub Rotation(ByRef pin As SdoPoint, ByVal angle As Double)
    ' A zero angle returns at once without touching any point.
    If (angle = 0) Then
      Exit Sub
    End If

    '時計回り回転とする.
    angle *= (-1)

    ' After the sign flip, the formulas rotate each point about pin. With pin (0,0) and angle
    ' pi/2, the point (1,0) becomes (0,1), which is clockwise on a surface whose Y axis points
    ' down.
    Dim p As SdoPoint
    For i As Integer = 0 To (_count - 1)
      'ピンポイントから座標までの距離を取得.
      p = New SdoPoint((Item(i).X - pin.X), (Item(i).Y - pin.Y))
      '座標点が原点にある場合の回転後の座標に、ピンポイントの座標を加算する.
      Item(i).X = (pin.X + (p.X * Math.Cos(angle)) + (p.Y * Math.Sin(angle)))
      'Y座標の場合は、X値の符号も反転される.
      Item(i).Y = (pin.Y + (-p.X * Math.Sin(angle)) + (p.Y * Math.Cos(angle)))
    Next
  End Sub

  ''' <summary>
  ''' 総距離を取得します
  ''' </summary>
  Public Function GetTotalDistance() As Double
    Dim result As Double = 0D

    ' Only consecutive segments are summed, with no closing segment, so fewer than two points give
    ' 0.
    For pIndex As Integer = 0 To (_count - 2)
      result += SdoTools.GetPointDistance(Me.Item(pIndex), Me.Item(pIndex + 1))
    Next

    Return (result)
  End Function

  ''' <summary>
  ''' 閉じたポリライン状にコピーした線郡を取得します
  ''' </summary>
  Public Function ToPolygonLineList() As List(Of SdoLine)
    Return (Me.ToLineList(True))
  End Function

  ''' <summary>
  ''' 座標点をコピーした線郡を取得します
  ''' </summary>
  ''' <param name="close">閉じた状態なら真</param>
  Public Function ToLineList(ByVal close As Boolean) As List(Of SdoLine)
    Dim lines As New List(Of SdoLine)
    For pIndex As Integer = 0 To (_count - 2)
      lines.Add(New SdoLine((Me.Item(pIndex)), (Me.Item(pIndex + 1))))
    Next
    ' The closing segment is added even for a single point, giving one zero-length line from that
    ' point to itself.
    If (close AndAlso (_count > 0)) Then
      lines.Add(New SdoLine((Me.Item(_count - 1)), (Me.Item(0))))
    End If

    Return (lines)
  End Function

  ''' <summary>Xmlから設定します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  ''' <param name="provider">取り込み時の変換方法を指定するプロバイダ</param>
  Public Sub LoadXml(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
    ' Loading replaces the current contents, because Clear keeps the buffer but resets the count.
    Clear(0)

    Dim e As XmlElement
    For Each child As XmlNode In parent.ChildNodes
      ' Nodes that are not elements, and elements not named Item, are skipped.
      e = TryCast(child, XmlElement)
      If (e IsNot Nothing AndAlso e.Name = "Item") Then
        Me.Add(New SdoPoint(e, provider))
      End If
    Next
  End Sub

  ''' <summary>Xmlを追加します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  Public Sub AppendXml(ByVal parent As XmlElement)
    For i As Integer = 0 To _count - 1
      ' Each live point is written as an Item element, the name LoadXml reads back.
      Item(i).AppendXml(AppendElement(parent, "Item"))
    Next
  End Sub
End Class
