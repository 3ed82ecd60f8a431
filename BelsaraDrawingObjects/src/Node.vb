' Three drawing shapes and the object that owns every page live here. The rectangle shape rebuilds
' four corner points from its left-bottom point, width and height before drawing. It then fills
' and outlines either as a plain rectangle, or, when rotated, through a device region and rotated
' point loops. The region shape copies its vertex lists into working lists, fills its region when
' selected, and can be compared with another point set. The right-angle polyline drags the
' neighbours of a moved vertex so that its horizontal and vertical segments stay aligned, first in
' a preview and then in its stored vertices. SdoRoot holds the page collection, a clipboard page
' and the shared settings, and turns events from whichever page is active into its own events.
Option Explicit On
Option Strict On

Option Infer Off

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms

''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' Sdo長方形シェイプオブジェクト
''' </summary>
''' ----------------------------------------------------------------------------------------------------
<Serializable()> _
Public Class SdoRectangleShape
    Inherits SdoShape
    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">オーナーコレクション</param>
    ''' <param name="key">キー値</param>
    ''' <param name="layerKey">レイヤーキー</param>
    '''--------------------------------------------------------------------------------
    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     図形タイプ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------------
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.長方形
        End Get
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     図形の次元（実態）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------------
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            ' Reports the rectangle as two-dimensional, whereas the region and right-angle
            ' polyline below both report 次元1.
            Return SdoShapeDimensions.次元2
        End Get
    End Property

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     図形の描画
    ''' </summary>
    ''' <param name="d">描画条件</param>
    ''' -------------------------------------------------------------------------------
    Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
        ' Filling is done before the outline so the outline is painted on top of the fill.
        Dim g As SdoGraphics = d.Graphics
        With Me

            ' Color.Empty means no fill is set, so no brush is created; FillDraw lets the caller
            ' turn off filling for this pass.
            If d.FillDraw = True AndAlso .FillColor <> Color.Empty Then
                Dim br As Brush = .CreateFillBrush(d)
                ' With no rotation the two opposite corners set by RefreshBefore are enough: item
                ' 0 is the left-bottom corner and item 2 the opposite corner.
                If ._angle = 0.0 Then
                    With .WorkDatas
                        g.FillRectangle(br, .Item(0), .Item(2))
                    End With
                Else
                    ' A rotated rectangle cannot be given by two corners, so the fill goes through
                    ' the region from CreateDeviceRegion; when that returns Nothing, nothing is
                    ' filled.
                    Dim reg As Region = .CreateDeviceRegion(g)
                    If Not reg Is Nothing Then
                        g.Device.FillRegion(br, reg)
                        ' The region is disposed right after use because it is created again on
                        ' every draw.
                        reg.Dispose()
                        reg = Nothing
                    End If
                End If
                ' The brush is disposed on both paths, rotated or not.
                br.Dispose()
            End If

            ' The outline is drawn only when a line color is set, independently of whether a fill
            ' was drawn.
            If .LineColor <> Color.Empty Then
                Dim pen As Pen = .CreateDrawPen(d)
                If ._angle = 0.0 Then
                    With .WorkDatas
                        ' In edge mode a thick pen is split by CompoundArray into two thin strips
                        ' at its edges, which leaves the middle of the stroke hollow. For example,
                        ' width 5 gives f = 0.2, so the strips cover 0–0.2 and 0.8–1 of the pen,
                        ' one unit each.
                        If pen.Width >= 3 AndAlso d.LineWidthEdgeDraw = True Then
                            Dim f As Single = 1 / pen.Width
                            pen.CompoundArray = New Single() {0, f, 1 - f, 1}
                        End If

                        ' Uses the same corner pair, items 0 and 2, as the unrotated fill.
                        g.DrawRectangle(pen,
                                        .Item(0), .Item(2))
                    End With
                ElseIf pen.Width >= 3 AndAlso d.LineWidthEdgeDraw = True Then

                    ' A rotated rectangle cannot use the compound pen, so the two stroke edges are
                    ' drawn as separate outlines with a zero-width pen, which GDI+ draws as a
                    ' one-pixel line.
                    pen.Width = 0

                    ' Half the line width is added outward for the outer loop and taken inward for
                    ' the inner loop. For example, LineWidth 4 and Width 10 give an outer span of
                    ' -2 to 12 and an inner span of 2 to 8, measured from the base point.
                    Dim hlw As Double = .LineWidth / 2

                    Dim pts As New SdoPoints
                    Dim basePt As SdoPoint = .GetLeftBottomPoint
                    Dim pt1 As New SdoPoint
                    Dim pt2 As New SdoPoint

                    pt1 = basePt
                    pt2 = basePt
                    pt1.Offset(-hlw, -hlw)
                    pt2.Offset(.Width + hlw, .Height + hlw)
                    ' The corner pair goes through Optimize before the loop is built, as in
                    ' RefreshBefore.
                    pt1.Optimize(pt2)
                    pts.Clear()
                    ' Five points are added, the last repeating the first, because DrawLines draws
                    ' an open polyline and the loop has to close itself.
                    pts.Add(pt1.X, pt1.Y)
                    pts.Add(pt2.X, pt1.Y)
                    pts.Add(pt2.X, pt2.Y)
                    pts.Add(pt1.X, pt2.Y)
                    pts.Add(pt1.X, pt1.Y)
                    ' The loop is turned about _pin by _angleRadians so the outline follows the
                    ' rotated fill region.
                    pts.Rotation(._pin, ._angleRadians)
                    g.DrawLines(pen, pts)

                    ' The inner edge is built the same way, with the offsets reversed to shrink
                    ' the rectangle by half the line width.
                    pt1 = basePt
                    pt2 = basePt
                    pt1.Offset(hlw, hlw)
                    pt2.Offset(.Width - hlw, .Height - hlw)
                    pt1.Optimize(pt2)
                    pts.Clear()
                    pts.Add(pt1.X, pt1.Y)
                    pts.Add(pt2.X, pt1.Y)
                    pts.Add(pt2.X, pt2.Y)
                    pts.Add(pt1.X, pt2.Y)
                    pts.Add(pt1.X, pt1.Y)
                    pts.Rotation(._pin, ._angleRadians)
                    g.DrawLines(pen, pts)
                Else
                    ' This covers the remaining cases, a thin pen or edge mode off with rotation.
                    ' The working corners are copied and the first corner is added again so
                    ' DrawLines closes the four sides.
                    Dim pts As SdoPoints = New SdoPoints(.WorkDatas)
                    pts.Add(.WorkDatas.Item(0))
                    g.DrawLines(pen, pts)
                End If
                ' The pen is created on every draw and disposed on every path.
                pen.Dispose()
            End If
        End With
    End Sub

#Region "編集ハンドル関連処理"

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     自分自身の移動
    '''     （編集ハンドルの描画）
    ''' </summary>
    ''' <param name="d">描画オブジェクト</param>
    ''' <param name="offsetX">移動量X</param>
    ''' <param name="offsetY">移動量Y</param>
    ''' -------------------------------------------------------------------------------
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' Moving the whole shape is drawn by the shared rectangle-type routine of the base class.
        DrawMovingRectType(d, offsetX, offsetY)
    End Sub

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     編集ハンドルのオフセット処理（移動）
    ''' </summary>
    ''' <param name="editHandle">編集ハンドル</param>
    ''' <param name="offsetX">移動量X</param>
    ''' <param name="offsetY">移動量Y</param>
    ''' -------------------------------------------------------------------------------
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                              ByRef editHandle As SdoShapeEditHandle, _
                                              ByVal offsetX As Double, _
                                              ByVal offsetY As Double)
        ' Handle drags use the shared rectangle-type handle routine, so corner handles act the
        ' same as on other rectangle-type shapes.
        DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

#End Region

    ''' -----------------------------------------------------------------------
    ''' <summary>
    '''     作業データセット
    '''     前処理
    ''' </summary>
    ''' -----------------------------------------------------------------------
    Protected Overrides Sub RefreshBefore()
        ' 座標整列
        Dim lbPt As SdoPoint = Me.GetLeftBottomPoint()
        ' The opposite corner is the left-bottom point plus Width and Height, and the pair is then
        ' run through Optimize.
        Dim ruPt As New SdoPoint(lbPt.X + Me.Width, lbPt.Y + Me.Height)
        lbPt.Optimize(ruPt)

        ' WorkDatas is rebuilt counter-clockwise as left-bottom, right-bottom, right-top,
        ' left-top. Draw relies on items 0 and 2 being opposite corners. For example, (0,0) with
        ' width 10 and height 5 gives (0,0), (10,0), (10,5), (0,5).
        Me.WorkDatas.Clear()
        Me.WorkDatas.Add(lbPt.X, lbPt.Y)
        Me.WorkDatas.Add(ruPt.X, lbPt.Y)
        Me.WorkDatas.Add(ruPt.X, ruPt.Y)
        Me.WorkDatas.Add(lbPt.X, ruPt.Y)

    End Sub

End Class

''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' Sd領域シェイプオブジェクト
''' </summary>
''' ----------------------------------------------------------------------------------------------------
<Serializable()> _
Public Class SdoRegionShape
    Inherits SdoShape

    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">オーナーコレクション</param>
    ''' <param name="key">キー値</param>
    ''' <param name="layerKey">レイヤーキー</param>
    '''--------------------------------------------------------------------------------
    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        ' A region is always created closed, whatever the base class default is.
        Me.Closed = True
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     図形タイプ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------------
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.領域
        End Get
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     図形の次元（実態）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------------
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            ' The region reports 次元1 even though it is filled when selected.
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     図形の選択描画
    ''' </summary>
    ''' <param name="d">描画オブジェクト</param>
    ''' -------------------------------------------------------------------------------
    Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)

        ' With no working points there is no region to build, so selection drawing is skipped.
        If Me.WorkDatas.Count <= 0 Then
            Return
        End If

        Dim g As SdoGraphics = d.Graphics

        ' The selection is shown by filling the whole device region with the brush supplied in the
        ' arguments, not with the shape's own fill brush.
        Dim reg As Region = Me.CreateDeviceRegion(g)
        If Not reg Is Nothing Then
            g.Device.FillRegion(d.RegionBrush, reg)
            reg.Dispose()
            reg = Nothing
        End If

    End Sub

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     編集ハンドルのオフセット（移動）
    ''' </summary>
    ''' <param name="d">描画オブジェクト</param>
    ''' <param name="editHandle">編集ハンドル</param>
    ''' <param name="offsetX">移動量X</param>
    ''' <param name="offsetY">移動量Y</param>
    ''' -------------------------------------------------------------------------------
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                              ByRef editHandle As SdoShapeEditHandle, _
                                              ByVal offsetX As Double, _
                                              ByVal offsetY As Double)
        ' Every handle on a region, whatever its type, previews a move of the whole shape; the
        ' handle itself is not used.
        DrawMoving(d, offsetX, offsetY)
    End Sub

    ''' -----------------------------------------------------------------------
    ''' <summary>
    '''     作業データセット
    '''     前処理
    ''' </summary>
    ''' -----------------------------------------------------------------------
    Protected Overrides Sub RefreshBefore()
        ' The outer vertex list and the child vertex lists are copied into working data so that
        ' drawing and CompareRegion work on the working copies.
        Me.WorkDatas.Import(Me.Vertexes)
        ' The child count is copied separately from the array, so the used count can be smaller
        ' than the array length.
        Me.WorkDataChildCount = Me.VertexesChildCount
        ' ReDim Preserve resizes the working child array to the length of VertexesChilds and keeps
        ' existing SdoPoints objects for reuse. A zero-length VertexesChilds gives an upper bound
        ' of -1, which means an empty array.
        ReDim Preserve Me.WorkDataChilds(Me.VertexesChilds.Length - 1)
        For i As Integer = 0 To Me.WorkDataChilds.Length - 1
            ' Only slots that are new or empty get a new list before the import.
            If Me.WorkDataChilds(i) Is Nothing Then
                Me.WorkDataChilds(i) = New SdoPoints
            End If
            Me.WorkDataChilds(i).Import(Me.VertexesChilds(i))
        Next
    End Sub

    ''' -----------------------------------------------------------------------
    ''' <summary>
    '''     領域の比較
    ''' </summary>
    ''' <param name="regionPoints"></param>
    ''' <param name="regionChildPoints"></param>
    ''' <param name="regionChildPointCount"></param>
    ''' -----------------------------------------------------------------------
    Public Function CompareRegion(ByVal regionPoints As SdoPoints, _
                                  ByVal regionChildPoints() As SdoPoints, _
                                  ByVal regionChildPointCount As Integer) As Boolean

        ' The result stays False unless both the outer points and the child count match.
        Dim f As Boolean = False
        ' The outer point lists are compared with ShiftCompare, and the child counts must be equal
        ' before any child is examined.
        If Me.WorkDatas.ShiftCompare(regionPoints) = True AndAlso regionChildPointCount = Me.WorkDataChildCount Then
            ' 親群は一致した
            f = True

            ' 子群比較
            Dim ht As New Dictionary(Of Integer, String)
            ' Each child of this region is matched to some child of the candidate, in any order.
            ' The dictionary records which candidate children are already taken, so one candidate
            ' child cannot match two of ours; only its keys are used.
            For c1 As Integer = 0 To Me.WorkDataChildCount - 1
                For c2 As Integer = 0 To regionChildPointCount - 1
                    If ht.ContainsKey(c2) = False AndAlso Me.WorkDataChilds(c1).ShiftCompare(regionChildPoints(c2)) = True Then
                        ht.Add(c2, Nothing)
                        Exit For
                    End If
                Next
                ' After child c1 exactly c1 + 1 candidates must be taken. For example, with two
                ' children each, if child 0 matches candidate 1 the count is 1 and the check
                ' passes, but if child 1 then matches nothing the count stays 1 and the result is
                ' False. With zero children the loop does not run and the result stays True.
                If c1 <> ht.Count - 1 Then
                    ' 一致ない場合
                    f = False
                    Exit For
                End If
            Next
        End If

        ' Returns True only when the outer points match and every child found its own distinct
        ' counterpart.
        Return f

    End Function
End Class

''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' Sd直角ポリラインシェイプオブジェクト
''' </summary>
''' ----------------------------------------------------------------------------------------------------
<Serializable()> _
Public Class SdoRightAnglePolylineShape
    Inherits SdoPolylineShape
    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">オーナーコレクション</param>
    ''' <param name="key">キー値</param>
    ''' <param name="layerKey">レイヤーキー</param>
    '''--------------------------------------------------------------------------------
    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     図形タイプ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------------
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.直角ポリライン
        End Get
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     図形の次元（実態）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' --------------------------------------------------------------------------------
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            ' The polyline reports the same dimension as the region shape.
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     頂点座標移動時の描画
    ''' </summary>
    ''' <param name="d">描画オブジェクト</param>
    ''' <param name="editHandle">編集ハンドル</param>
    ''' <param name="offsetX">移動量X</param>
    ''' <param name="offsetY">移動量Y</param>
    ''' -------------------------------------------------------------------------------
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                              ByRef editHandle As SdoShapeEditHandle, _
                                              ByVal offsetX As Double, _
                                              ByVal offsetY As Double)

        ' The move handle previews the whole shape moving; every other handle moves a single
        ' vertex.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            DrawMoving(d, offsetX, offsetY)
        Else
            With Me
                Dim g As SdoGraphics = d.Graphics

                ' 移動対象の頂点のインデックス値
                Dim baseVertexesPointIndex As Integer = 0
                ' Which vertex moves comes from the handle type: 始点 is index 0, 終点 is the last
                ' vertex, and any other handle carries its own VertexesPointIndex.
                ' MoveHandleOffset uses the same rule, so the preview matches the final edit.
                Select Case editHandle.HandleType
                    Case SdoShapeEditHandleTypes.始点
                        baseVertexesPointIndex = 0
                    Case SdoShapeEditHandleTypes.終点
                        baseVertexesPointIndex = .Vertexes.Count - 1
                    Case Else
                        baseVertexesPointIndex = editHandle.VertexesPointIndex
                End Select

                ' The preview works on wrkPnts, a list built from Vertexes; MoveHandleOffset then
                ' applies the same adjustment to Vertexes itself.
                Dim wrkPnts As New SdoPoints(.Vertexes)

                ' 移動後の頂点を取得
                Dim basePoint As SdoPoint = wrkPnts.Item(baseVertexesPointIndex)
                ' basePoint becomes the vertex's position after the drag.
                basePoint.Offset(offsetX, offsetY)

                ' A previous neighbour that shares the vertex's Y, meaning a horizontal segment,
                ' takes the new Y. Otherwise, if it shares X, meaning a vertical segment, it takes
                ' the new X, so the segment stays aligned. For example, a previous point (0,0)
                ' next to a vertex at (10,0) shares Y 0, so its Y becomes basePoint.Y. A neighbour
                ' sharing neither is left as it is.
                If baseVertexesPointIndex - 1 >= 0 Then
                    If SdoPoint.IdenticalPointValue(wrkPnts.Item(baseVertexesPointIndex - 1).Y, wrkPnts.Item(baseVertexesPointIndex).Y) = True Then
                        ' 左隣の点のＹ値=頂点のＹ値の場合
                        ' 左隣の点のＹ値を移動後の頂点のＹ値に設定
                        wrkPnts.Item(baseVertexesPointIndex - 1).Y = basePoint.Y
                    ElseIf SdoPoint.IdenticalPointValue(wrkPnts.Item(baseVertexesPointIndex - 1).X, wrkPnts.Item(baseVertexesPointIndex).X) = True Then
                        ' 左隣の点のＸ値=頂点のＸ値の場合
                        ' 左隣の点のＸ値を移動後の頂点のＸ値に設定
                        wrkPnts.Item(baseVertexesPointIndex - 1).X = basePoint.X
                    End If
                End If

                ' The same rule is applied to the next neighbour; the bounds check means the first
                ' vertex has no previous neighbour and the last has no next one.
                If baseVertexesPointIndex + 1 <= wrkPnts.Count - 1 Then
                    If SdoPoint.IdenticalPointValue(wrkPnts.Item(baseVertexesPointIndex + 1).Y, wrkPnts.Item(baseVertexesPointIndex).Y) = True Then
                        ' 右隣の点のＹ値=頂点のＹ値の場合
                        ' 右隣の点のＹ値を移動後の頂点のＹ値に設定
                        wrkPnts.Item(baseVertexesPointIndex + 1).Y = basePoint.Y
                    ElseIf SdoPoint.IdenticalPointValue(wrkPnts.Item(baseVertexesPointIndex + 1).X, wrkPnts.Item(baseVertexesPointIndex).X) = True Then
                        ' 右隣の点のＸ値=頂点のＸ値の場合
                        ' 右隣の点のＸ値を移動後の頂点のＸ値に設定
                        wrkPnts.Item(baseVertexesPointIndex + 1).X = basePoint.X
                    End If
                End If

                ' The moved vertex is written back only after both neighbours have been compared
                ' with the value held at its index.
                wrkPnts.Item(baseVertexesPointIndex) = basePoint

                ' Draws the adjusted polyline segment by segment with the preview pen from the
                ' arguments.
                For i As Integer = 0 To wrkPnts.Count - 2
                    g.DrawLine(d.DrawPen, wrkPnts.Item(i), wrkPnts.Item(i + 1))
                Next

                ' A closed polyline also gets the segment from the last point back to the first.
                If .Closed = True Then
                    g.DrawLine(d.DrawPen, wrkPnts.Item(wrkPnts.Count - 1), wrkPnts.Item(0))
                End If

            End With
        End If

    End Sub

#Region "編集ハンドル関連処理"

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    '''     編集ハンドルのオフセット（移動）
    ''' </summary>
    ''' <param name="editHandle">編集ハンドル</param>
    ''' <param name="offsetX">移動量X</param>
    ''' <param name="offsetY">移動量Y</param>
    ''' -------------------------------------------------------------------------------
    Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, _
                                          ByVal offsetX As Double, _
                                          ByVal offsetY As Double)
        ' The move handle moves the whole shape through MoveOffset, and every other handle edits
        ' one vertex in place.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            MoveOffset(offsetX, offsetY)
        Else
            With Me
                ' 移動対象の頂点のインデックス値
                Dim baseVertexesPointIndex As Integer = 0
                ' This uses the same index rule as DrawEditHandleMoving, so the result matches
                ' what the preview showed.
                Select Case editHandle.HandleType
                    Case SdoShapeEditHandleTypes.始点
                        baseVertexesPointIndex = 0
                    Case SdoShapeEditHandleTypes.終点
                        baseVertexesPointIndex = .Vertexes.Count - 1
                    Case Else
                        baseVertexesPointIndex = editHandle.VertexesPointIndex
                End Select

                ' 移動後の頂点を取得
                Dim basePoint As SdoPoint = .Vertexes.Item(baseVertexesPointIndex)
                ' The new position is computed before the neighbours are adjusted, because they
                ' take their X or Y from it.
                basePoint.Offset(offsetX, offsetY)

                ' This applies the same neighbour rule as the preview, but to the stored Vertexes,
                ' so the change is permanent.
                If baseVertexesPointIndex - 1 >= 0 Then
                    If SdoPoint.IdenticalPointValue(.Vertexes.Item(baseVertexesPointIndex - 1).Y, .Vertexes.Item(baseVertexesPointIndex).Y) = True Then
                        ' 左隣の点のＹ値=頂点のＹ値の場合
                        ' 左隣の点のＹ値を移動後の頂点のＹ値に設定
                        .Vertexes.Item(baseVertexesPointIndex - 1).Y = basePoint.Y
                    ElseIf SdoPoint.IdenticalPointValue(.Vertexes.Item(baseVertexesPointIndex - 1).X, .Vertexes.Item(baseVertexesPointIndex).X) = True Then
                        ' 左隣の点のＸ値=頂点のＸ値の場合
                        ' 左隣の点のＸ値を移動後の頂点のＸ値に設定
                        .Vertexes.Item(baseVertexesPointIndex - 1).X = basePoint.X
                    End If
                End If

                ' The next neighbour is handled the same way, within the bounds of the list.
                If baseVertexesPointIndex + 1 <= .Vertexes.Count - 1 Then
                    If SdoPoint.IdenticalPointValue(.Vertexes.Item(baseVertexesPointIndex + 1).Y, .Vertexes.Item(baseVertexesPointIndex).Y) = True Then
                        ' 右隣の点のＹ値=頂点のＹ値の場合
                        ' 右隣の点のＹ値を移動後の頂点のＹ値に設定
                        .Vertexes.Item(baseVertexesPointIndex + 1).Y = basePoint.Y
                    ElseIf SdoPoint.IdenticalPointValue(.Vertexes.Item(baseVertexesPointIndex + 1).X, .Vertexes.Item(baseVertexesPointIndex).X) = True Then
                        ' 右隣の点のＸ値=頂点のＸ値の場合
                        ' 右隣の点のＸ値を移動後の頂点のＸ値に設定
                        .Vertexes.Item(baseVertexesPointIndex + 1).X = basePoint.X
                    End If
                End If

                ' 頂点に格納
                .Vertexes.Item(baseVertexesPointIndex) = basePoint

                ' 移動ポイントをクリア
                .FunctionPoints.Clear()

            End With
        End If
    End Sub

#End Region

End Class

''' ----------------------------------------------------------------------------------------------------
''' <summary>
''' Sdoルートオブジェクト
''' </summary>
''' ----------------------------------------------------------------------------------------------------
Public Class SdoRoot
    Implements IDisposable

    ''' <summary>
    ''' Raised after the page collection's active item changes and _activePage has been updated.
    ''' </summary>
    Public Event ActivePageChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Every tracked change on the active page, and every change of active page, is funnelled into
    ''' this one event.
    ''' </summary>
    Public Event ActivePageStatusChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ActivePageGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ActivePageLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Set at the end of the first Dispose call, so later calls return at once.
    ''' </summary>
    Protected _disposed As Boolean = False

    ''' <summary>
    ''' Stored here and exposed through RightAngleActionMode; nothing in this class reads it.
    ''' </summary>
    Protected _rightAngleActionMode As Boolean = False              ' 直角アクションモード

    ''' <summary>
    ''' Both fields are WithEvents, so the Handles methods below are wired to them. Assigning
    ''' _activePage unhooks the old page and hooks the new one.
    ''' </summary>
    Protected WithEvents _pages As SdoPages = Nothing               ' ページオブジェクト一覧
    Protected WithEvents _activePage As SdoPage = Nothing           ' アクティブページ
    ''' <summary>
    ''' The clipboard page is created in the constructor with no owner and is disposed with the
    ''' root.
    ''' </summary>
    Protected _clipboardPage As SdoPage = Nothing                   ' クリップボードページ

    ' マウスのホイールの拡大率。
    Protected _mouseWheelZoomRate As Double = 2.0

    Protected _autoScroll As Boolean = False                        ' オートスクロール

    ''' <summary>
    ''' Circle division settings start from the SdoConstants defaults and can be changed through the
    ''' properties below.
    ''' </summary>
    Protected _circleDivMinCount As Integer = SdoConstants.CircleDivMinCount
    Protected _circleDivMaxLineLength As Integer = SdoConstants.CircleDivMaxLineLength

    Protected _environmentColors As SdoEnvironmentColors            ' カラー
    Protected _paperHeaderFont As Font = Nothing                    ' 用紙のヘッダーフォント
    ''' <summary>
    ''' The root owns only this default font and disposes it. A font set through PaperHeaderFont is
    ''' not disposed here.
    ''' </summary>
    Private _defaultPaperHeaderFont As Font = Nothing               ' 既定のヘッダーフォント

    ''' <summary>
    ''' The default undo depth; changing it through MaxUndoCount also pushes the new depth to
    ''' existing pages.
    ''' </summary>
    Protected _maxUndoCount As Integer = 50                           ' アンドウバッファ数
    Protected _defaultTextFontHeight As Single = 150.0F
    ''' <summary>
    ''' A public field with no use inside this class.
    ''' </summary>
    Public ImageAutoAction As Boolean = False

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     コンストラクタ
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Sub New()
        ' カラー初期化
        Me._environmentColors.Background = SystemColors.AppWorkspace
        ' The background layer and the reference view layer start in the same grey.
        Me._environmentColors.BackgroundLayer = Color.FromArgb(192, 192, 192)
        Me._environmentColors.ReferenceViewLayer = Color.FromArgb(192, 192, 192)
        Me._environmentColors.Paper = Color.White
        Me._environmentColors.PaperBorder = Color.Black
        Me._environmentColors.PaperHeader = Color.Black

        ' ヘッダーのフォント
        Me._defaultPaperHeaderFont = New Font("MS UI Gothic", 9)
        ' The header font starts as the default font, so both fields refer to the same object
        ' until a caller sets another.
        Me._paperHeaderFont = Me._defaultPaperHeaderFont

        ' The page collection receives this root as its owner, and its ActiveItemChanged event
        ' drives _activePage.
        Me._pages = New SdoPages(Me)

        Me._clipboardPage = New SdoPage(Nothing, 1)

    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     破棄処理
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose
        ' This is the standard dispose pattern: managed resources are released, and finalization
        ' is suppressed because nothing is left to clean up.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     破棄処理
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' ------------------------------------------------------------------------------
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Repeated calls do nothing, so pages and fonts are never disposed twice.
        If Me._disposed = True Then
            Return
        End If

        ' Pages, the clipboard page and the default font are disposed only when called from
        ' Dispose(). The references are cleared either way.
        If disposing = True Then
            Me._pages.Dispose()
            Me._clipboardPage.Dispose()
            If Not Me._defaultPaperHeaderFont Is Nothing Then
                Me._defaultPaperHeaderFont.Dispose()
                Me._defaultPaperHeaderFont = Nothing
            End If
        End If
        Me._pages = Nothing
        Me._clipboardPage = Nothing

        Me._disposed = True
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    ''' ページ一覧
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public ReadOnly Property Pages() As SdoPages
        Get
            Return Me._pages
        End Get
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     アクティブページの取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public ReadOnly Property ActivePage() As SdoPage
        Get
            Return Me._activePage
        End Get
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     クリップボードページを取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public ReadOnly Property ClipboardPage() As SdoPage
        Get
            Return Me._clipboardPage
        End Get
    End Property


    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     アクティブか
    ''' </summary>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public Function IsActive() As Boolean
        ' With no active page the root is never active; otherwise the focus state of the active
        ' page's picture box decides.
        If Me._activePage Is Nothing Then
            Return False
        End If

        Return Me._activePage.WindowPictureBoxFocus
    End Function

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     色取得、設定処理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public Property EnvironmentColors() As SdoEnvironmentColors
        Get
            Return Me._environmentColors
        End Get
        Set(value As SdoEnvironmentColors)

            ' The new colors are stored first and then pushed to every page through
            ' RefreshEnvironmentColors.
            Me._environmentColors = value

            Me._pages.RefreshEnvironmentColors()

        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     用紙のヘッダーフォント取得、設定処理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public Property PaperHeaderFont As Font
        Get
            Return Me._paperHeaderFont
        End Get
        Set(ByVal value As Font)
            Me._paperHeaderFont = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     オートスクロール取得、設定処理
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Property AutoScroll() As Boolean
        Get
            Return Me._autoScroll
        End Get
        Set(ByVal value As Boolean)
            Me._autoScroll = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     アンドゥバッファ数
    ''' </summary>
    ''' <value>Integer</value>
    ''' ------------------------------------------------------------------------------
    Public Property MaxUndoCount() As Integer
        Get
            Return Me._maxUndoCount
        End Get
        Set(value As Integer)
            ' Setting the same value returns early, so pages are not updated needlessly.
            If Me._maxUndoCount = value Then Return

            ' 既存のページのアンドゥバッファを変更する
            For Each pg As SdoPage In Me.Pages
                ' Every existing page's undo buffer takes the new depth before the field is
                ' stored.
                pg.UndoBuffers.MaxUndoCount = value
            Next

            Me._maxUndoCount = value

        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     デフォルトのテキストフォントヘイト取得、設定処理
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' ------------------------------------------------------------------------------
    Public Property DefaultTextFontHeight As Single
        Get
            Return Me._defaultTextFontHeight
        End Get
        Set(value As Single)
            Me._defaultTextFontHeight = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     円オブジェクト描画時の最大分割線長さ
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Property CircleDivMaxLineLength() As Integer
        Get
            Return Me._circleDivMaxLineLength
        End Get
        Set(ByVal value As Integer)
            Me._circleDivMaxLineLength = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     円オブジェクト描画時の最小分割数
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Property CircleDivMinCount() As Integer
        Get
            Return Me._circleDivMinCount
        End Get
        Set(ByVal value As Integer)
            Me._circleDivMinCount = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     直角アクションモードの取得
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Property RightAngleActionMode() As Boolean
        Get
            Return Me._rightAngleActionMode
        End Get
        Set(ByVal value As Boolean)
            Me._rightAngleActionMode = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     マウスのホイールの拡大率、設定処理
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Property MouseWheelZoomRate() As Double
        Get
            Return Me._mouseWheelZoomRate
        End Get
        Set(ByVal value As Double)
            Me._mouseWheelZoomRate = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     保存済み
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Property Saved() As Boolean
        Get
            ' The saved state is kept by the page collection, not by the root.
            Return Me._pages.Saved
        End Get
        Set(ByVal value As Boolean)
            Me._pages.Saved = value
        End Set
    End Property

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ActivePageChanged イベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Public Sub OnActevePageChanged(ByVal e As EventArgs)
        ' Raises ActivePageChanged with this root as sender.
        RaiseEvent ActivePageChanged(Me, e)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ActivePageStatusChanged イベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Public Sub OnActivePageStatusChanged(ByVal e As EventArgs)
        RaiseEvent ActivePageStatusChanged(Me, e)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ActiveItemChanged イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _pages_ActiveItemChanged(sender As Object, e As EventArgs) Handles _pages.ActiveItemChanged
        ' Reassigning the WithEvents field moves the page handlers to the new active page.
        ' ActivePageChanged is raised before ActivePageStatusChanged, so listeners see the new
        ' page first.
        Me._activePage = Me._pages.ActiveItem
        OnActevePageChanged(New EventArgs)
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ActionModeChanged イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_ActionModeChanged(sender As Object, e As System.EventArgs) Handles _activePage.ActionModeChanged
        ' Each page event is passed on as ActivePageStatusChanged with new EventArgs; the page's
        ' own sender and arguments are dropped.
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     OperationModeChange イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_OperationModeChange(sender As Object, e As System.EventArgs) Handles _activePage.OperationModeChange
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ShapeAddOperated イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_ShapeAddOperated(sender As Object, e As System.EventArgs) Handles _activePage.ShapeAddOperated
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ShapeDeleted イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_ShapeDeleted(sender As Object, e As SdoShapesEventArgs) Handles _activePage.ShapeDeleted
        ' A deletion is reported only as a status change; the SdoShapesEventArgs content is not
        ' passed on.
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ShapeMoved イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_ShapeMoved(sender As Object, e As SdoShapesEventArgs) Handles _activePage.ShapeMoved
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ShapeRestoring イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_ShapeRestoring(sender As Object, e As SdoShapesEventArgs) Handles _activePage.ShapeRestoring
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ShapeSelected イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_ShapeSelected(sender As Object, e As System.EventArgs) Handles _activePage.ShapeSelected
        OnActivePageStatusChanged(New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ウィンドウクライアント（ActivePage内）がフォーカスを取得した時に発生する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_WindowClientGotFocus(sender As Object, e As System.EventArgs) Handles _activePage.WindowClientGotFocus
        ' Focus changes in the active page's window client are raised as root events with this
        ' root as sender.
        RaiseEvent ActivePageGotFocus(Me, New EventArgs)
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''     ウィンドウクライアント（ActivePage内）がフォーカスを失った時に発生する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' ------------------------------------------------------------------------------
    Private Sub _activePage_WindowClientLostFocus(sender As Object, e As System.EventArgs) Handles _activePage.WindowClientLostFocus
        RaiseEvent ActivePageLostFocus(Me, New EventArgs)
    End Sub

End Class
