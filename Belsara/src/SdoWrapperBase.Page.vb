' Builds and manages the drawing pages of the wrapped SdoRoot. AddSdoPage adds one page per
' TubingSystem and normally runs InitializeSdoPage, which sets the paper, registers the reserved
' layers and draws the background grid. InitializeSdoPageBackGround clears the Grid layer before
' drawing, so RefreshDrawArea can rebuild the grid repeatedly without stacking lines. Other
' methods find shapes at a point, remove shapes by layer, size images, reorder image shapes by
' their Tag, pick a label point on a polyline and step between similar shapes in position order on
' the active page.
Imports C1.Win.C1FlexGrid
Imports Belsara.CalcObj.TalvatoSpec
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

Partial Friend Class SdoWrapperBase

#Region "ページ制御処理"

    ''' <summary>
    ''' Sdoページの作成
    ''' </summary>
    ''' <param name="ts">系統番号キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function AddSdoPage(ts As TubingSystem, container As Control, Optional initializeCancel As Boolean = False) As SdoPage

        ' The page is keyed by ts.Key and titled with ts.Text. The TubingSystem kept in Tag is
        ' what InitializeSdoPageBackGround reads for the canvas size.
        Dim newPage As SdoPage = _sdo.Pages.Add(ts.Key, ts.Text)
        newPage.Tag = ts
        newPage.OwnerContainer = container

        ' With initializeCancel = True the page gets no paper settings, layers, grid or zoom until
        ' InitializeSdoPage is called for it.
        If initializeCancel = False Then
            '初期化処理
            InitializeSdoPage(newPage)
        End If

        Return newPage
    End Function

    ''' <summary>
    ''' Sdoページの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeSdoPage(sdoPage As SdoPage)
        sdoPage.PaperKey = SdoPaperKeys.Original
        sdoPage.PaperScale = 1.0

        ' Layers are registered before the background is built because every grid line is assigned
        ' to the Grid layer. The zoom is set last, at 100 with origin (0,0), after the paper size
        ' is known.
        sdoPage.PaperAnchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        'レイヤーを初期化
        InitializeLayers(sdoPage)
        'BackGroundセルを初期化
        InitializeSdoPageBackGround(sdoPage)
        '描画する範囲を設定
        sdoPage.SetZoom(100, New Point(0, 0))
    End Sub

    ''' <summary>
    ''' レイヤーの初期化処理
    ''' </summary>
    ''' <param name="page">レイヤーの初期化を行うSdoPage</param>
    ''' <remarks></remarks>
    Protected Sub InitializeLayers(page As SdoPage)
        ' Maps each reserved key to the name given when its layer is created. Each key must appear
        ' once, since Dictionary.Add throws on a repeated key.
        Dim layerList As New Dictionary(Of ReservedLayerKeys, String)
        layerList.Add(ReservedLayerKeys.Grid, "Grid")
        layerList.Add(ReservedLayerKeys.RefrigerantTubing, "RefrigerantTubing")
        layerList.Add(ReservedLayerKeys.ControlWiring, "ControlWiring")
        layerList.Add(ReservedLayerKeys.ControlWiringDecoration, "ControlWiringOption")
        layerList.Add(ReservedLayerKeys.PowerSupplyWiring, "PowerSupplyWiring")
        layerList.Add(ReservedLayerKeys.PowerSupplyWiringDecoration, "PowerSupplyWiringDecoration")
        layerList.Add(ReservedLayerKeys.Unit, "Unit")
        layerList.Add(ReservedLayerKeys.Information, "Information")
        layerList.Add(ReservedLayerKeys.Accessories, "Accesories")
        layerList.Add(ReservedLayerKeys.Branch, "Branch")
        layerList.Add(ReservedLayerKeys.RefrigerantInformation, "RefrigerantInformation")
        layerList.Add(ReservedLayerKeys.TubingSize, "TubingSize")
        layerList.Add(ReservedLayerKeys.TubingLength, "TubingLength")
        layerList.Add(ReservedLayerKeys.Elevation, "Elevation")
        layerList.Add(ReservedLayerKeys.Controllers, "Controllers")
        layerList.Add(ReservedLayerKeys.GroupControlWire, "GroupControlWire")
        layerList.Add(ReservedLayerKeys.Debug, "Debug")
        layerList.Add(ReservedLayerKeys.SystemBorder, "System Border")
        layerList.Add(ReservedLayerKeys.FreeText, "Free Text")
        layerList.Add(ReservedLayerKeys.FreeText_RefrigerantTubing, "Free Text Refrigerant Tubing")
        layerList.Add(ReservedLayerKeys.FreeText_ControlWiring, "Free Text Control Wiring")
        layerList.Add(ReservedLayerKeys.FreeText_PowerSupplyWiring, "Free Text Power Supply Wiring")
        layerList.Add(ReservedLayerKeys.FreeLine, "Free Line")
        layerList.Add(ReservedLayerKeys.TubeAccessories, "TubeAccessories")
        layerList.Add(ReservedLayerKeys.UnitComment, "UnitComment")
        layerList.Add(ReservedLayerKeys.TubingSystemName, "TubingSystemName")
        layerList.Add(ReservedLayerKeys.UserInterface, "UserInterface")
        '未登録のレイヤキーのレイヤが有ればレイヤコレクションに登録（同一キーのレイヤは登録しない）
        For Each kv As KeyValuePair(Of ReservedLayerKeys, String) In layerList
            Dim layerKey As ReservedLayerKeys = kv.Key
            Dim layerName As String = kv.Value

            ' Layers already on the page are left as they are, so calling this again keeps their
            ' Enabled, PointSearch and Visible settings.
            If page.Layers.Contains(kv.Key) = False Then
                Dim layer = page.Layers.Add(kv.Key, kv.Value)
                ' Background, information and decoration layers get neither Enabled nor
                ' PointSearch. Branch and TubeAccessories stay point-searchable but not Enabled.
                ' Debug, TubingSize and Elevation also start hidden, and every other layer is
                ' Enabled and searchable.
                Select Case kv.Key
                    Case ReservedLayerKeys.Grid, _
                         ReservedLayerKeys.Information, _
                         ReservedLayerKeys.SystemBorder, _
                         ReservedLayerKeys.GroupControlWire, _
                         ReservedLayerKeys.ControlWiringDecoration, _
                         ReservedLayerKeys.RefrigerantInformation, _
                         ReservedLayerKeys.PowerSupplyWiringDecoration
                        layer.Enabled = False
                        layer.PointSearch = False
                    Case ReservedLayerKeys.Branch, _
                         ReservedLayerKeys.TubeAccessories
                        layer.Enabled = False
                        layer.PointSearch = True
                    Case ReservedLayerKeys.Debug, _
                         ReservedLayerKeys.TubingSize, _
                         ReservedLayerKeys.Elevation
                        layer.Enabled = False
                        layer.PointSearch = False
                        layer.Visible = False
                    Case Else
                        layer.Enabled = True
                        layer.PointSearch = True
                End Select
                ' Independently of the first Select, the control-wiring and power-supply layers
                ' (including their decoration, group-wire and free-text layers) start hidden.
                Select Case kv.Key
                    Case ReservedLayerKeys.ControlWiring, _
                         ReservedLayerKeys.ControlWiringDecoration, _
                         ReservedLayerKeys.GroupControlWire, _
                         ReservedLayerKeys.FreeText_ControlWiring, _
                         ReservedLayerKeys.PowerSupplyWiring, _
                         ReservedLayerKeys.PowerSupplyWiringDecoration, _
                         ReservedLayerKeys.FreeText_PowerSupplyWiring
                        layer.Visible = False
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' CollectionKey順にフレームデータを作る
    ''' </summary>
    ''' <param name="page">フレームデータを作る対象のSdoPage</param>
    ''' <remarks></remarks>
    Public Sub RefreshDrawArea(Optional page As SdoPage = Nothing)
        ' With no page given, every page of the SdoRoot gets its background rebuilt; otherwise
        ' only the one passed.
        If IsNothing(page) = True Then
            For Each pg As SdoPage In _sdo.Pages
                InitializeSdoPageBackGround(pg)
            Next
        Else
            InitializeSdoPageBackGround(page)
        End If

    End Sub

    ''' <summary>
    ''' CollectionKey順にフレームデータを作る
    ''' </summary>
    ''' <param name="page">フレームデータを作る対象のSdoPage</param>
    ''' <remarks></remarks>
    Protected Overridable Sub InitializeSdoPageBackGround(page As SdoPage)

        ''Sdoのサイズを取得
        Dim BlockCountX As Integer = 10
        ' Ten blocks per side is the default when the page has no TubingSystem in Tag.
        Dim BlockCountY As Integer = 10
        Dim SdoWidth As Double
        Dim SdoHeight As Double

        Dim ts As TubingSystem = Nothing

        If IsNothing(page.Tag) = False Then
            ' CType throws InvalidCastException if Tag holds anything other than a TubingSystem.
            ts = CType(page.Tag, TubingSystem)
        End If

        If IsNothing(ts) = False Then
            ' The same count is used for both axes, so the canvas is always square.
            BlockCountX = ts.CanvasBlockCount
            BlockCountY = ts.CanvasBlockCount
        End If

        ' Each block is 200 units. For example, CanvasBlockCount 8 gives a 1600 x 1600 paper, and
        ' the default gives 2000 x 2000.
        SdoWidth = 200 * BlockCountX
        SdoHeight = 200 * BlockCountY

        'ページのマージンを2倍にする
        page.PaperMarginPixel = New Point(SdoConstants.PaperMarginPixel.X * 2, SdoConstants.PaperMarginPixel.Y * 2)

        'ページの最大サイズを設定
        page.PaperOriginalSize = New Size(SdoWidth, SdoHeight)

        'グリッド用のレイヤーのアイテムを削除
        RemoveShapesByLayerKey(page, ReservedLayerKeys.Grid)

        'マージン背景用、グリッド、センタラインシェイプを作成
        Dim key As Integer = Int32.MinValue
        ' key starts at Int32.MinValue and rises by one after each grid shape, giving every line
        ' of this build its own key.
        Dim Shape As SdoLineShape = Nothing

        'センターパスの作成
        If SpgDrawingConfig.PageCenterColor <> Color.Empty _
        Then

            ' Drawn only when PageCenterColor is not Color.Empty. i = 0 draws the vertical line x
            ' = SdoWidth/2 and is stored in ts.LastGridShape when a system is present; i = 1 draws
            ' the horizontal line y = SdoHeight/2.
            For i As Integer = 0 To 1
                Shape = CType(page.Shapes.Add(SdoShapeTypes.線分, key, -1), SdoLineShape)
                If i = 0 And Not (ts Is Nothing) Then
                    ts.LastGridShape = Shape
                End If

                With Shape
                    .LayerKey = ReservedLayerKeys.Grid
                    .Closed = False
                    .LineColor = SpgDrawingConfig.PageCenterColor
                    '頂点の更新
                    .Vertexes.Clear()
                    If i = 0 Then
                        .Vertexes.Add(New SdoPoint(SdoWidth / 2, 0))
                        .Vertexes.Add(New SdoPoint(SdoWidth / 2, SdoHeight))
                    Else
                        .Vertexes.Add(New SdoPoint(0, SdoHeight / 2))
                        .Vertexes.Add(New SdoPoint(SdoWidth, SdoHeight / 2))
                    End If
                    ' Grid lines are locked against moving so they cannot be dragged with drawn
                    ' items.
                    .MoveLocked = True
                    .ZOrder(1)
                    .Refresh()
                End With
                Shape = Nothing
                key += 1
            Next
        End If


        '1ブロックあたりのループ
        For b As Integer = 0 To 1
            ' Pass b = 0 draws major lines every 200 units in GridColor, and b = 1 draws minor
            ' lines every 10 units in GridLightColor. cnt = 0 gives vertical lines across the
            ' width and cnt = 1 horizontal lines down the height.
            Dim unit As Integer = If(b = 0, 200, 10)

            For cnt As Integer = 0 To 1
                Dim lineLenPx As Double = If(cnt = 0, SdoWidth, SdoHeight)

                'Drawing.pnt.x/200が割り切れれば太線

                For i As Double = 0 To lineLenPx Step unit
                    ' Minor positions that fall on a multiple of 200 are skipped, so no major line
                    ' is drawn twice. On a 2000-unit canvas each direction gets 11 major lines (0
                    ' to 2000) and 201 − 11 = 190 minor ones, for 402 lines plus any two center
                    ' lines.
                    If b = 0 Or (b = 1 And i Mod 200 > 0) Then
                        Shape = CType(page.Shapes.Add(SdoShapeTypes.線分, key, -1), SdoLineShape)

                        With Shape
                            .LayerKey = ReservedLayerKeys.Grid
                            .Closed = False
                            .LineColor = If(b = 0, SpgDrawingConfig.GridColor, SpgDrawingConfig.GridLightColor)
                            '頂点の更新
                            .Vertexes.Clear()
                            If cnt = 0 Then
                                .Vertexes.Add(New SdoPoint(i, 0))
                                .Vertexes.Add(New SdoPoint(i, SdoHeight))
                            Else
                                .Vertexes.Add(New SdoPoint(0, i))
                                .Vertexes.Add(New SdoPoint(SdoWidth, i))
                            End If
                            .MoveLocked = True
                            .ZOrder(1)
                            .Refresh()
                        End With
                        Shape = Nothing
                        key += 1
                    End If
                Next
            Next

        Next
    End Sub

#End Region

#Region "シェイプ制御処理"

    ''' <summary>
    ''' 指定レイヤーのItemを削除する
    ''' </summary>
    ''' <param name="page">対象のSdoページ</param>
    ''' <param name="layerKey">対象のレイヤーKey</param>
    ''' <remarks></remarks>
    Public Sub RemoveShapesByLayerKey(page As SdoPage, layerKey As ReservedLayerKeys)
        Dim restShape As SdoShape = Nothing
        Dim next_shape As SdoShape = page.Shapes.First
        Do Until next_shape Is Nothing
            ' The successor is taken before the current shape may be removed, so the walk can
            ' continue after removal.
            restShape = page.Shapes.Next(next_shape)
            If next_shape.LayerKey = layerKey Then
                page.Shapes.Remove(next_shape, True)
            End If
            next_shape = restShape
        Loop
    End Sub

    ''' <summary>
    ''' 指定レイヤーのItemを削除する
    ''' </summary>
    ''' <param name="page">対象のSdoページ</param>
    ''' <param name="layerKeyList">対象のレイヤーKey一覧</param>
    ''' <remarks></remarks>
    Public Sub RemoveShapesByLayerKeys(page As SdoPage, layerKeyList As List(Of ReservedLayerKeys))
        ' Same walk as RemoveShapesByLayerKey, but a shape is removed when its layer is any key in
        ' layerKeyList.
        Dim restShape As SdoShape = Nothing
        Dim next_shape As SdoShape = page.Shapes.First
        Do While Not (next_shape Is Nothing)
            If page.Shapes.Contains(next_shape) = True Then
                restShape = page.Shapes.Next(next_shape)
                If layerKeyList.Contains(next_shape.LayerKey) = True Then
                    page.Shapes.Remove(next_shape, True)
                End If
                next_shape = restShape
            End If
        Loop
    End Sub
    ''' <summary>
    ''' ImageShapeにイメージを設定する
    ''' </summary>
    ''' <param name="shape">イメージを設定するSdoImageShape</param>
    ''' <param name="imageKey">設定するイメージのキー</param>
    ''' <remarks></remarks>
    Public Sub RefreshImageShapeImage(shape As SdoImageShape, imageKey As String)

        ' Fits the image into a box 80 wide for landscape images or 60 high otherwise, keeping the
        ' aspect ratio. For example, 200 x 100 gives 80 x 40, 100 x 200 gives 30 x 60, and a
        ' square image gives 60 x 60.
        Dim img = _root.ImageManager.GetImage(imageKey)

        'サイズ
        If img.Width > img.Height Then
            shape.Width = 80
            shape.Height = 80 * (img.Height / img.Width)
        Else
            shape.Height = 60
            shape.Width = 60 * (img.Width / img.Height)
        End If
        'イメージ
        shape.Image = img
        shape.Refresh()

    End Sub

    ''' <summary>
    ''' ポイントがpolylineの線上にあるか否か判定する
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function PointOnSdoPolyline(ByRef p As SdoPoint, ByRef polyline As SdoShape, Optional ByRef pointOnVertex As Boolean = False) As Integer
        ' Returns the vertex index when p equals a vertex, or i when p lies on the segment from
        ' vertex i to i+1, else -1. For vertices (0,0), (100,0), (100,100), the point (100,50)
        ' returns 1. pointOnVertex is only ever set to True, so the caller's value stays when p is
        ' on a segment or absent.
        Dim ret As Integer = -1 '該当する点が無い場合は-1
        '最終の点から順に検索することで終点を含むシェイプが開始点を含まないことを保証する。
        '検索ポイントを含むシェイプがある場合、そのシェイプの最終点を検索ポイントと同一としたときのインデックスを返す。
        If p.Identical(polyline.Vertexes.Item(polyline.Vertexes.Count - 1)) = True Then
            pointOnVertex = True
            ret = polyline.Vertexes.Count - 1
        Else
            For i As Integer = 0 To polyline.Vertexes.Count - 1
                If p.Identical(polyline.Vertexes.Item(i)) = True Then
                    pointOnVertex = True
                    ret = i
                    Exit For
                Else
                    If i <= polyline.Vertexes.Count - 2 _
                    AndAlso SdoTools.PointOnLine(p, polyline.Vertexes.Item(i), polyline.Vertexes.Item(i + 1)) = True Then
                        ret = i
                        Exit For
                    End If
                End If
            Next
        End If
        Return ret

    End Function


    ''' <summary>
    ''' Follows page.Shapes.Search hits at searchPt, passing each hit back as the start of the next
    ''' Search. It returns the first 直角ポリライン whose first or last vertex equals searchPt, on layerKey
    ''' unless that is None, or Nothing when the hits run out.
    ''' </summary>
    Public Function SearchSdoPolylineShapeByVertex(page As SdoPage, _
                                                   searchPt As SdoPoint, _
                                                   Optional layerKey As ReservedLayerKeys = ReservedLayerKeys.None, _
                                                   Optional startShape As SdoShape = Nothing, _
                                                   Optional cancelKeys As ArrayList = Nothing) As SdoShape

        'searchPtに接しているPolylineShapeを検索する
        Dim thisShape As SdoShape = page.Shapes.Search(searchPt, startShape)
        While Not (thisShape Is Nothing)
            If (layerKey = ReservedLayerKeys.None _
            Or thisShape.LayerKey = layerKey) _
            AndAlso thisShape.ShapeType = SdoShapeTypes.直角ポリライン _
            AndAlso (thisShape.Vertexes.Item(0).Identical(searchPt) _
            Or thisShape.Vertexes.Item(thisShape.Vertexes.Count - 1).Identical(searchPt)) Then
                ' A match whose Tag is listed in cancelKeys is passed over and the search goes on.
                If cancelKeys Is Nothing OrElse _
                cancelKeys.Contains(thisShape.Tag) = False _
                Then
                    Exit While
                End If
            End If
            thisShape = page.Shapes.Search(searchPt, thisShape)
        End While
        Return thisShape
    End Function

    ''' <summary>
    ''' Same walk as SearchSdoPolylineShapeByVertex without the endpoint test; None for layerKey or
    ''' shapeType means that property is not filtered.
    ''' </summary>
    Public Function SearchSdoShapeEx(page As SdoPage, _
                                     searchPt As SdoPoint, _
                                     Optional layerKey As ReservedLayerKeys = ReservedLayerKeys.None, _
                                     Optional shapeType As SdoShapeTypes = SdoShapeTypes.None, _
                                     Optional startShape As SdoShape = Nothing) As SdoShape

        Dim thisShape As SdoShape = page.Shapes.Search(searchPt, startShape)
        While Not (thisShape Is Nothing)
            If (layerKey = ReservedLayerKeys.None _
            Or thisShape.LayerKey = layerKey) _
            AndAlso (shapeType = SdoShapeTypes.None _
            Or thisShape.ShapeType = shapeType) Then
                Exit While
            End If
            thisShape = page.Shapes.Search(searchPt, thisShape)
        End While
        Return thisShape
    End Function

    ''' <summary>
    ''' 表示優先レベルの調整処理
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2014/04/25 表示優先レベルの上から順番に検索するよう修正
    ''' </history>
    Public Sub CollectShapeOrder(shapes As SdoShapes)
        ' Only image shapes are reordered, in a fixed sequence: ordinary units first, then Reducer
        ' tags, then the two tag strings, and CleanlessPipingKit tags last. Each later group is
        ' therefore applied on top of the earlier ones.
        Dim findElectricBox As Boolean = False
        Dim findReducer As Boolean = False
        Dim eShape As SdoShape = Nothing

        '全SDOオブジェクト用リストの生成
        Dim listOfSdoUnitWrapper As New SdoShapeCollection()
        For Each shape As SdoShape In shapes
            Select Case shape.ShapeType
                Case SdoShapeTypes.イメージ
                    listOfSdoUnitWrapper.Add(shape)
                    Exit Select
            End Select
        Next

        Dim existSaverBox As Boolean = False
        Dim existUnionAdapter As Boolean = False
        '電気箱の優先レベルを調整
        For Each sdoUnit As SdoShape In listOfSdoUnitWrapper
            ' The two string tags are matched on ToString before any type test. Image shapes whose
            ' Tag is Nothing fall through to the ordinary-unit branch.
            If Not (sdoUnit.Tag Is Nothing) AndAlso sdoUnit.Tag.ToString = "econavi_sensor" Then
                existSaverBox = True
            ElseIf Not (sdoUnit.Tag Is Nothing) AndAlso sdoUnit.Tag.ToString = "s_link_adapter" Then
                existUnionAdapter = True
            ElseIf TypeOf sdoUnit.Tag Is CleanlessPipingKit Then
                findElectricBox = True
            Else
                If TypeOf sdoUnit.Tag Is Reducer Then
                    findReducer = True
                Else
                    ' The first ordinary unit gets ZOrder(0) and becomes the reference. Each later
                    ' one is passed to SetOrderBack with that reference.
                    If eShape Is Nothing Then
                        sdoUnit.ZOrder(0)
                        eShape = sdoUnit
                    Else
                        shapes.SetOrderBack(sdoUnit, eShape)
                    End If
                End If

            End If
        Next
        'リデューサの優先度設定
        If findReducer Then
            ' Runs after the ordinary units, so reducers receive ZOrder(0) later than them, in
            ' collection order.
            For Each sdoUnit As SdoShape In listOfSdoUnitWrapper
                If TypeOf sdoUnit.Tag Is Reducer Then
                    sdoUnit.ZOrder(0)
                End If
            Next
        End If
        ' Shapes tagged econavi_sensor or s_link_adapter get ZOrder(0) after the reducers.
        If existSaverBox Or existUnionAdapter Then
            For Each sdoUnit As SdoShape In listOfSdoUnitWrapper
                If Not (sdoUnit.Tag Is Nothing) Then
                    Dim tagItem As String = sdoUnit.Tag.ToString
                    If tagItem = "econavi_sensor" _
                    OrElse tagItem = "s_link_adapter" _
                    Then
                        sdoUnit.ZOrder(0)
                    End If
                End If
            Next
        End If
        If findElectricBox Then
            '上記までの調整で単独がトップに有るはずなので
            '連結を一段下へ1個ずつ移動する
            For Each sdoUnit As SdoShape In listOfSdoUnitWrapper
                If TypeOf sdoUnit.Tag Is CleanlessPipingKit Then
                    shapes.SetOrderBack(sdoUnit, Nothing)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' PolyLineShapeのHalfPointを取得する
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="lineDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSdoPolylineHalfPoint(shape As SdoShape, Optional ByRef lineDir As LineDirectionKeys = LineDirectionKeys.Slant) As SdoPoint
        ' Picks a label point on a polyline. Tube-specific rules handle ends at an outdoor unit,
        ' ice thermal storage unit, indoor unit or header joint; otherwise the midpoint of the
        ' longest segment is used. lineDir reports the direction of the segment finally chosen.
        Dim longestDistanse As Double = 0
        Dim point1, point2, halfPoint As SdoPoint
        halfPoint = New SdoPoint()
        Dim halfPointFlag As Boolean = False

        If TypeOf shape.Tag Is Tube Then
            Dim thisTube As Tube = CType(shape.Tag, Tube)
            ' The outdoor-unit rule applies only when the tube's first OutItem is not an
            ' IndoorUnit. point1 is the vertex at the unit's Pin end, and point2 is its neighbour.
            If thisTube.InItems.Count > 0 AndAlso TypeOf thisTube.InItems(0) Is OutdoorUnit Then
                If thisTube.OutItems.Count > 0 AndAlso Not TypeOf thisTube.OutItems(0) Is IndoorUnit Then
                    Dim outUnit As OutdoorUnit = CType(thisTube.InItems(0), OutdoorUnit)
                    If shape.Vertexes.Item(0).Identical(outUnit.Shape.Pin) = True Then
                        point1 = shape.Vertexes.Item(0)
                        point2 = shape.Vertexes.Item(1)
                    Else
                        point1 = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                        point2 = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                    End If
                    ' Applies only when point1.X mod 200 is 100; otherwise the flag stays False
                    ' and later rules decide. A vertical segment gives a point 50 units from
                    ' point1 toward point2, e.g. point1 (300,400) and point2 (300,800) give
                    ' (300,450); any other segment gives its midpoint.
                    If point1.X Mod 200 = 100 Then
                        If point1.X.Equals(point2.X) Then
                            Dim up As Double = If(point1.Y > point2.Y, -50, 50)
                            halfPoint = New SdoPoint((point1.X + point2.X) / 2, point1.Y + up)
                        Else
                            halfPoint = New SdoPoint((point1.X + point2.X) / 2, (point1.Y + point2.Y) / 2)
                        End If
                        halfPointFlag = True
                    End If
                End If
            ElseIf thisTube.InItems.Count > 0 AndAlso TypeOf thisTube.InItems(0) Is IceThermalStorageUnit Then
                ' point1 is the end touching either of the unit's first two function points. A
                ' vertical segment gives a point 50 units (10 × 5) from point1 toward point2.
                ' There is no grid test here, so this rule always sets the flag.
                Dim iTSUnit As IceThermalStorageUnit = CType(thisTube.InItems(0), IceThermalStorageUnit)
                If shape.Vertexes.Item(0).Identical(iTSUnit.Shape.FunctionPoints.Item(0).Location) = True _
                Or shape.Vertexes.Item(0).Identical(iTSUnit.Shape.FunctionPoints.Item(1).Location) = True Then
                    point1 = shape.Vertexes.Item(0)
                    point2 = shape.Vertexes.Item(1)
                Else
                    point1 = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                    point2 = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                End If
                If point1.X.Equals(point2.X) Then
                    Dim up As Double = (If(point1.Y > point2.Y, -10, 10)) * 5
                    halfPoint = New SdoPoint((point1.X), point1.Y + up)
                Else
                    halfPoint = New SdoPoint((point1.X + point2.X) / 2, (point1.Y + point2.Y) / 2)
                End If
                halfPointFlag = True

            ElseIf thisTube.OutItems.Count > 0 AndAlso TypeOf thisTube.OutItems(0) Is IndoorUnit Then
                ' Also requires point1.X mod 200 = 100. The midpoint of the segment at the unit's
                ' Pin end is taken, and on a vertical segment it is nudged 5 units toward point2:
                ' (100,0) to (100,200) gives (100,105).
                Dim inUnit As IndoorUnit = CType(thisTube.OutItems(0), IndoorUnit)
                If shape.Vertexes.Item(0).Identical(inUnit.Shape.Pin) = True Then
                    point1 = shape.Vertexes.Item(0)
                    point2 = shape.Vertexes.Item(1)
                Else
                    point1 = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                    point2 = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                End If
                If point1.X Mod 200 = 100 Then
                    halfPoint = New SdoPoint((point1.X + point2.X) / 2, (point1.Y + point2.Y) / 2)
                    If point1.X = point2.X Then
                        halfPoint.Y = halfPoint.Y + (If(point1.Y < point2.Y, 10, -10)) * 0.5
                    End If
                    halfPointFlag = True
                End If
            End If

            ' Runs only when no earlier rule set the flag and the tube has exactly one InItem, a
            ' HeaderJoint. If SearchFunctionPoint finds the first vertex on the header's shape,
            ' the segment at the last vertex is used; otherwise the first segment is used.
            If halfPointFlag = False _
            AndAlso thisTube.InItems.Count = 1 _
            AndAlso TypeOf thisTube.InItems(0) Is HeaderJoint Then
                Dim h As HeaderJoint = CType(thisTube.InItems(0), HeaderJoint)
                Dim i As Integer
                If h.Shape.SearchFunctionPoint(shape.Vertexes.Item(0), , , i) = True Then
                    point1 = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                    point2 = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                Else
                    point1 = shape.Vertexes.Item(0)
                    point2 = shape.Vertexes.Item(1)
                End If
                halfPoint = New SdoPoint((point1.X + point2.X) / 2, (point1.Y + point2.Y) / 2)
                halfPointFlag = True
            End If
        End If

        ' Only a strictly longer segment replaces the current one, so ties keep the earlier
        ' segment. Vertices (0,0), (0,100), (300,100) give (150,100), Horizontal.
        If halfPointFlag = False Then
            For i As Integer = 0 To shape.Vertexes.Count - 2
                Dim distanse As Double = SdoTools.GetPointDistance(shape.Vertexes.Item(i), shape.Vertexes.Item(i + 1))
                If distanse > longestDistanse Then
                    longestDistanse = distanse
                    point1 = shape.Vertexes.Item(i)
                    point2 = shape.Vertexes.Item(i + 1)
                End If
            Next
            halfPoint = New SdoPoint((point1.X + point2.X) / 2, (point1.Y + point2.Y) / 2)
        End If
        ' A zero-length segment counts as Horizontal because the Y test comes first.
        If point1.Y = point2.Y Then
            lineDir = LineDirectionKeys.Horizontal
        ElseIf point1.X = point2.X Then
            lineDir = LineDirectionKeys.Vertical
        Else
            lineDir = LineDirectionKeys.Slant
        End If
        Return halfPoint
    End Function

    ''' <summary>
    ''' アクティブページが変更になった場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub _sdo_ActivePageChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _sdo.ActivePageChanged
        ' The field is updated before the wrapper's own event is raised, so handlers that read
        ' ActivePage see the new page.
        _sdoActivePage = _sdo.Pages.ActiveItem
        RaiseEvent ActivePageChanged(sender, e)
    End Sub
#End Region

#Region "その他の処理"
    ''' <summary>
    ''' Steps from startShape to the next (or, with reverse, previous) shape on the active page.
    ''' Only shapes with the same shape type, layer and GetObjectType of Tag are considered, ordered
    ''' by their pin or polyline half point.
    ''' </summary>
    Protected Function SearchNextPositionShape(startShape As SdoShape, Optional reverse As Boolean = False) As SdoShape
        Dim thisShape As SdoShape = Nothing

        Dim shapeList As New SortedList(Of Double, SdoShape)
        ' Needs ActiveSystem and the active page set. The canvas size uses the same 200 units per
        ' block as the background grid.
        Dim canvasHeight As Double = _activeSystem.CanvasBlockCount * 200
        Dim canvasWidth As Double = _activeSystem.CanvasBlockCount * 200
        For Each shape As SdoShape In _sdoActivePage.Shapes
            If shape.ShapeType = startShape.ShapeType _
            AndAlso shape.LayerKey = startShape.LayerKey _
            AndAlso GetObjectType(startShape.Tag) = GetObjectType(shape.Tag) Then
                Dim pin As SdoPoint
                If shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                    pin = GetSdoPolylineHalfPoint(shape, LineDirectionKeys.Slant)
                Else
                    pin = shape.Pin
                End If
                ' Key = X + (canvasHeight − Y) × canvasWidth, so shapes with larger Y sort first
                ' and X orders each row. On a 1600 canvas, pin (300,400) gives 300 + 1200 × 1600 =
                ' 1920300.
                Dim addKey As Double = pin.X + ((canvasHeight - pin.Y) * canvasWidth)
                ' Equal keys are bumped by 1 until free, so shapes at the same point all stay in
                ' the list in the order they were met.
                Do Until Not shapeList.ContainsKey(addKey)
                    addKey += 1
                Loop
                shapeList.Add(addKey, shape)
            End If
        Next

        ' Returns Nothing if startShape itself failed the filter. Otherwise the index wraps at
        ' both ends, so with a single match the start shape comes back.
        If shapeList.ContainsValue(startShape) Then
            Dim nextIndex As Integer = shapeList.IndexOfValue(startShape)
            If reverse = True Then
                nextIndex -= 1
                If nextIndex < 0 Then
                    nextIndex = shapeList.Count - 1
                End If
            Else
                nextIndex += 1
                If nextIndex > shapeList.Count - 1 Then
                    nextIndex = 0
                End If
            End If
            thisShape = shapeList.Values(nextIndex)
        End If

        Return thisShape
    End Function
#End Region

End Class
