' Keeps the shapes of one page in a linked list whose order is the drawing order, from the first
' node (bottom, painted first) to the last (top). A dictionary from shape key to list node sits
' beside it, so lookup, removal and reordering by key need no list scan. Every add, remove, clear,
' import and XML load updates both structures together. Creation goes through the Add family: a
' key comes from a counter, the shape is appended at the top, its properties are set and Refresh
' runs last. Hit tests and searches walk backwards from the top shape, and drawing walks forwards.
' CreateRegionVertexes cuts visible outlines into segments and traces the loop around an inner
' point, plus holes, in the form AddRegion and GetAgreeRegion take.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys

''' <summary>
''' シェイプコレクションクラス。
''' </summary>
''' <remarks></remarks>
Public Class SdoShapes
    Implements IEnumerable(Of SdoShape), IDisposable

#Region "[Field]"
    ''' <summary>
    ''' Set once Dispose has run, so a second Dispose call does nothing; Import also copies this
    ''' flag from the source collection.
    ''' </summary>
    Protected _disposed As Boolean = False
    ''' <summary>
    ''' 上位位ページコレクションクラスインスタンス参照値。
    ''' </summary>
    ''' <remarks></remarks>
    Protected _page As SdoPage = Nothing
    ''' <summary>
    ''' First key handed out by CreateKey and the value Clear resets the counter to; with 0 here a
    ''' fresh or cleared collection issues keys 0, 1, 2 and so on.
    ''' </summary>
    Protected ReadOnly _startKey As Integer = 0
    ''' <summary>
    ''' Next key CreateKey will issue. Any add with an explicit key at or above it moves it to that
    ''' key plus one, so later generated keys never repeat an explicit key seen since the last
    ''' Clear.
    ''' </summary>
    Protected _newKey As Integer = _startKey
    ''' <summary>
    ''' Shapes in drawing order: the first node is the bottom shape painted first and the last node
    ''' is the topmost, which hit tests and searches visit first.
    ''' </summary>
    Protected _items As LinkedList(Of SdoShape) = Nothing
    ''' <summary>
    ''' Maps each shape key to its node in _items for constant-time lookup, and lets reordering and
    ''' removal unlink a node without searching; both structures must always hold the same shapes.
    ''' </summary>
    Protected _keyItems As Dictionary(Of SdoShapeKeys, LinkedListNode(Of SdoShape)) = Nothing

    ''' <summary>
    ''' Keys of starting-point shapes; only the entry at index 0 is read here, as this page's
    ''' reference point when searches are aligned with other pages.
    ''' </summary>
    Protected _startingPointShapeKeys As SdoShapeKeyCollection = Nothing
    ''' <summary>
    ''' Keys of shapes that carry function points; searches and function-point drawing iterate this
    ''' list instead of every shape, and each use checks Contains first, so a listed key with no
    ''' shape is skipped.
    ''' </summary>
    Protected _functionPointShapeKeys As SdoShapeKeyCollection = Nothing

#End Region

#Region "[New]"
    ''' <summary>
    ''' コンストラクタ。
    ''' </summary>
    ''' <param name="page">上位のページコレクションクラスインスタンス参照値。</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef page As SdoPage)
        ' Creates empty list, dictionary and key lists; the page may be Nothing, in which case
        ' Root, Pages, Layers and Selection all return Nothing.
        MyBase.New()
        _page = page
        _items = New LinkedList(Of SdoShape)
        _keyItems = New Dictionary(Of SdoShapeKeys, LinkedListNode(Of SdoShape))
        _startingPointShapeKeys = New SdoShapeKeyCollection()
        _functionPointShapeKeys = New SdoShapeKeyCollection()
    End Sub
#End Region

#Region "[Dispose]"

    ''' <summary>
    ''' Runs the managed cleanup path, which also clears all shapes, then tells the garbage
    ''' collector not to finalize this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Guarded by _disposed so repeat calls are harmless. Only the managed path calls Clear; both
    ''' paths then drop every reference, so the collection must not be used after disposal because
    ''' members read _items and _keyItems directly.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
            If disposing Then
                Me.Clear()
            End If
            'Add cleanup code
            _items = Nothing
            _keyItems = Nothing
            _startingPointShapeKeys = Nothing
            _functionPointShapeKeys = Nothing
            _page = Nothing
            _disposed = True
        End If
    End Sub

#End Region

#Region "Add、Remove、Clear、Item等"

    ''' <summary>
    ''' シェイプコレクション反復子。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetEnumerator() As IEnumerator(Of SdoShape) Implements IEnumerable(Of SdoShape).GetEnumerator
        ' Enumerates in list order, bottom shape first. Adding, removing or reordering shapes
        ' during enumeration makes the LinkedList enumerator throw, which is why RemoveAll gathers
        ' keys before removing.
        Return _items.GetEnumerator
    End Function

    ''' <summary>
    ''' Non-generic form required by IEnumerable; returns the same list enumerator as the typed
    ''' version.
    ''' </summary>
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator
    End Function

    ''' <summary>
    ''' ルートコレクションクラスインスタンス参照値取得。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Root() As SdoRoot
        Get
            ' Reaches the root through the owning page; a collection without a page has no root.
            If (_page IsNot Nothing) Then
                Return _page.Root
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' ページコレクションクラスインスタンス参照値取得。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property Pages() As SdoPages
        Get
            ' The page's owning collection, which also holds the sibling pages searched by
            ' SearchFunctionPoint.
            If (_page IsNot Nothing) Then
                Return _page.OwnerCollection
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' ページコレクションクラスインスタンス参照値取得。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Page() As SdoPage
        Get
            Return _page
        End Get
    End Property

    ''' <summary>
    ''' レイヤーコレクションクラスインスタンス参照値取得。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Layers() As SdoLayers
        Get
            If (_page IsNot Nothing) Then
                Return _page.Layers
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' シェイプ選択クラスインスタンス参照値取得。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Selection() As SdoShapeSelection
        Get
            ' Read by RefreshSelectionByLayerChanged; Nothing without a page.
            If (_page IsNot Nothing) Then
                Return _page.Selection
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' レイヤーキーの使用数を取得する。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCountOfLayerKeys() As Dictionary(Of Integer, Integer)
        ' Counts shapes per layer key in one pass; a layer with no shapes gets no entry rather
        ' than a zero. For example shapes on layers 1, 1 and 3 give {1: 2, 3: 1}.
        Dim dic As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        ' The Using block disposes the enumerator when the loop ends, as For Each would.
        Using enumerator As IEnumerator(Of SdoShape) = Me.GetEnumerator()
            Dim item As SdoShape = Nothing

            While enumerator.MoveNext()
                item = enumerator.Current

                If dic.ContainsKey(item.LayerKey) Then
                    dic(item.LayerKey) += 1
                Else
                    dic.Add(item.LayerKey, 1)
                End If
            End While
        End Using

        Return dic
    End Function

    ''' <summary>
    ''' 指定されたシェイプが存在するか。
    ''' </summary>
    ''' <param name="item">対象となるシェイプ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Contains(ByVal item As SdoShape) As Boolean
        ' Membership is by key only, so another shape object with the same key also counts as
        ' contained; item must not be Nothing since its Key is read.
        Return _keyItems.ContainsKey(item.Key)
    End Function

    ''' <summary>
    ''' 指定されたキーのシェイプが存在するか。
    ''' </summary>
    ''' <param name="key">キーの値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Contains(ByVal key As SdoShapeKeys) As Boolean
        Return _keyItems.ContainsKey(key)
    End Function

    ''' <summary>
    ''' 新キーの作成。
    ''' </summary>
    ''' <param name="key">作成したいキーの値 (省略時には新規発生キー値を使用する)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CreateKey(Optional ByVal key As SdoShapeKeys = SdoShapeKeys.None) As SdoShapeKeys
        ' Without a key, issues the counter value and advances it; with a key, returns it
        ' unchanged and only raises the counter past it. With counter 5: CreateKey() returns 5 and
        ' leaves 6, CreateKey(10) returns 10 and leaves 11, CreateKey(3) returns 3 and leaves 11.
        ' The key is not checked against existing shapes here; a duplicate only fails later in
        ' Add.
        If key = SdoShapeKeys.None Then
            key = _newKey
            _newKey += 1
        Else
            If CInt(key) >= _newKey Then
                _newKey = CInt(key) + 1
            End If
        End If
        Return CType(key, SdoShapeKeys)
    End Function

#Region "Add"

    ''' <summary>
    ''' 引数として渡されたシェイプの追加。
    ''' </summary>
    ''' <param name="shape">追加するシェイプ</param>
    ''' <remarks></remarks>
    Public Overridable Sub Add(ByVal shape As SdoShape)
        ' Appends at the end of the list, so a new shape is topmost, and stores its node under its
        ' key; Dictionary.Add throws ArgumentException when the key is already present. The
        ' counter is raised as in CreateKey, so shapes added with outside keys are never matched
        ' by later generated keys.
        _keyItems.Add(shape.Key, _items.AddLast(shape))
        If CInt(shape.Key) >= _newKey Then
            _newKey = CInt(shape.Key) + 1
        End If
    End Sub

    ''' <summary>
    ''' シェイプタイプにより新シェイプ、追加。
    ''' </summary>
    ''' <param name="shapeType">作成されるシェイプ</param>
    ''' <param name="key">作成するキーの値。(省略時には新規発生したキーの値を使用) </param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用) </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Add(ByVal shapeType As SdoShapeTypes, Optional ByVal key As SdoShapeKeys = SdoShapeKeys.None, _
        Optional ByVal layerKey As Integer = -1) As SdoShape

        Dim item As SdoShape = Nothing

        ' CreateKey is called only inside the matching branch, so the counter moves once per shape
        ' created. Every branch passes this collection as owner, so the shape knows its collection
        ' before Add registers it.
        Select Case shapeType
            Case SdoShapeTypes.線分
                item = New SdoLineShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.円弧
                item = New SdoArcShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.スプライン
                item = New SdoSplineShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.ポリライン
                item = New SdoPolylineShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.直角ポリライン
                item = New SdoRightAnglePolylineShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.長方形
                item = New SdoRectangleShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.円
                item = New SdoCircleShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.楕円
                item = New SdoEllipseShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.点
                item = New SdoPointShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.図面基準点
                item = New SdoStartingPointShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.領域
                item = New SdoRegionShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.テキスト
                item = New SdoTextShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.イメージ
                item = New SdoImageShape(Me, CreateKey(key), layerKey)
            Case SdoShapeTypes.グループ
                item = New SdoGroupShape(Me, CreateKey(key), layerKey)
        End Select
        ' Registers the new shape at the top of the drawing order before returning it to the
        ' caller for further setup.
        Add(item)
        Return item
    End Function

    ''' <summary>
    ''' XML要素オブジェクトにより新シェイプの作成。
    ''' </summary>
    ''' <param name="parent">作成に使用するXML要素</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Add(ByVal parent As XmlElement) As SdoShape
        ' Reads with no format provider; the overload below does the work.
        Return Me.Add(parent, Nothing)
    End Function

    ''' <summary>
    ''' XML要素オブジェクトにより新シェイプの作成。
    ''' </summary>
    ''' <param name="parent">作成に使用するXML要素</param>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Add(ByVal parent As XmlElement, ByVal provider As IFormatProvider) As SdoShape
        Dim shape As SdoShape = Nothing

        ' ShapeType picks the concrete class and Key gives the shape back the key it was saved
        ' with, which also moves the counter past it.
        Dim shapeType As SdoShapeTypes = CType(XmlTools.GetAttributeValueInteger(parent, "ShapeType"), SdoShapeTypes)
        Dim key As SdoShapeKeys = CType(XmlTools.GetAttributeValueInteger(parent, "Key"), SdoShapeKeys)

        ' Created with layer -1; LoadXml then fills the rest of the shape's state from the
        ' element, with provider used for value parsing.
        shape = Me.Add(shapeType, key, -1)
        shape.LoadXml(parent, provider)
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　線分の追加。
    ''' </summary>
    ''' <param name="x1">X1座標</param>
    ''' <param name="y1">Y1座標</param>
    ''' <param name="x2">X2座標</param>
    ''' <param name="y2">Y2座標</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByVal layerKey As Integer = -1) As SdoLineShape
        ' Each AddX helper follows the same order: create with a fresh key, register with Add, set
        ' properties, and call Refresh only after every property is set.
        Dim shape As SdoLineShape = New SdoLineShape(Me, Me.CreateKey(), layerKey)
        Me.Add(shape)
        With shape
            ' An open two-vertex path; the vertex list is cleared first so exactly the two given
            ' points remain.
            .Closed = False
            .Vertexes.Clear()
            .Vertexes.Add(x1, y1)
            .Vertexes.Add(x2, y2)
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　スプラインの追加。
    ''' </summary>
    ''' <param name="layerKey">レイヤーキーの値。省略時には非表示レイヤーでない最初のレイヤーを使用。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddSpline(Optional ByVal layerKey As Integer = -1) As SdoSplineShape
        ' Only key and layer are set here; the caller supplies the spline's points and refreshes
        ' it.
        Dim shape As SdoSplineShape = New SdoSplineShape(Me, Me.CreateKey(), layerKey)
        Me.Add(shape)
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　ポリラインの追加。
    ''' </summary>
    ''' <param name="layerKey">レイヤーキーの値。省略時には非表示レイヤーでない最初のレイヤーを使用。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddPolyline(Optional ByVal layerKey As Integer = -1) As SdoPolylineShape
        ' Only key and layer are set here; the caller supplies the polyline's points.
        Dim shape As SdoPolylineShape = New SdoPolylineShape(Me, Me.CreateKey(), layerKey)
        Me.Add(shape)
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　直角ポリラインの追加。
    ''' </summary>
    ''' <param name="layerKey">レイヤーキーの値。省略時には非表示レイヤーでない最初のレイヤーを使用。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddRightAnglePolylineShape(Optional ByVal layerKey As Integer = -1) As SdoPolylineShape
        ' Declared to return the base polyline type, though the object created is the right-angle
        ' subclass.
        Dim shape As SdoRightAnglePolylineShape = New SdoRightAnglePolylineShape(Me, Me.CreateKey(), layerKey)
        Me.Add(shape)
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　長方形の追加。
    ''' </summary>
    ''' <param name="x1">X1座標</param>
    ''' <param name="y1">Y1座標</param>
    ''' <param name="x2">X2座標</param>
    ''' <param name="y2">Y2座標</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddRectangle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByVal layerKey As Integer = -1) As SdoRectangleShape
        ' The pin is the left-bottom anchor and is always (x1, y1); only the size uses absolute
        ' differences. For (2, 3) to (8, 1) the pin is (2, 3) with width 6 and height 2, so the
        ' shape is anchored at the first point whichever corner it is.
        Dim shape As SdoRectangleShape = New SdoRectangleShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .PinType = SdoShapePinTypes.LeftBottom
            .Pin = New SdoPoint(x1, y1)
            .Width = Math.Abs(x2 - x1)
            .Height = Math.Abs(y2 - y1)
            .FillColor = Color.Empty
            .Closed = True
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　楕円の追加。
    ''' </summary>
    ''' <param name="x1">X1座標</param>
    ''' <param name="y1">Y1座標</param>
    ''' <param name="x2">X2座標</param>
    ''' <param name="y2">Y2座標</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddEllipse(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByVal layerKey As Integer = -1) As SdoEllipseShape
        ' Uses the same left-bottom pin and absolute size as AddRectangle, so (2, 3) to (8, 1)
        ' gives a 6 by 2 ellipse anchored at (2, 3).
        Dim shape As SdoEllipseShape = New SdoEllipseShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .PinType = SdoShapePinTypes.LeftBottom
            .Pin = New SdoPoint(x1, y1)
            .Width = Math.Abs(x2 - x1)
            .Height = Math.Abs(y2 - y1)
            .FillColor = Color.Empty
            .Closed = True
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　領域の追加。
    ''' </summary>
    ''' <param name="vertexes">追加する領域の座標群クラスインスタンス参照値。</param>
    ''' <param name="vertexesChilds">追加する領域の子となる座標群クラスインスタンス参照値配列。</param>
    ''' <param name="vertexesChildCount">追加する領域の子となる座標群クラスインスタンス参照値配列の要素数。</param>
    ''' <param name="layerKey">同じ属性を持つレイヤークラスインスタンス参照値が追加されるページコレクションクラスインスタンス参照値。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddRegion(ByVal vertexes As SdoPoints, ByVal vertexesChilds() As SdoPoints, ByVal vertexesChildCount As Integer, _
        Optional ByVal layerKey As Integer = -1) As SdoRegionShape

        ' Builds a filled region from an outer ring plus vertexesChildCount inner rings, the same
        ' form CreateRegionVertexes produces; vertexesChilds must hold at least that many entries.
        Dim shape As SdoRegionShape = New SdoRegionShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .PinType = SdoShapePinTypes.LeftBottom
            ' The pin becomes the outer vertex nearest the first corner of the optimized bounding
            ' rectangle; when the search returns -1, the pin is left as the constructor set it.
            Dim index As Integer = vertexes.GetIndexOfNearPoint(vertexes.GetRectRegion().Optimize.ToPoint1)
            If index >= 0 Then
                .PinDirect = vertexes.Item(index)
            End If
            .LineColor = Color.Empty
            .LineStyle = DashStyle.Solid
            .LineWidth = 0
            ' Half-transparent blue fill (alpha 128 of 255), with no outline colour and zero line
            ' width, so the region shows only as fill.
            .FillColor = Color.FromArgb(128, Color.Blue)
            .FillType = SdoFillTypes.Solid
            .FillHatchStyle = HatchStyle.Horizontal
            .Closed = True
            '受葉の移動を防ぐ
            .SizeLocked = True
            .MoveLocked = True
            '座標クリア
            .Vertexes.Clear()
            ' Outer and inner rings are both cleared before importing, so only the given rings
            ' remain.
            .VertexesChildsClear()
            .Vertexes.Import(vertexes)
            ' Copies inner rings point by point; input ring i becomes child ring i of the shape,
            ' keeping point order.
            For i As Integer = 0 To vertexesChildCount - 1 Step 1
                For j As Integer = 0 To vertexesChilds(i).Count - 1 Step 1
                    .VertexesChildAdd(i, vertexesChilds(i).Item(j).X, vertexesChilds(i).Item(j).Y)
                Next
            Next
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　円の追加。
    ''' </summary>
    ''' <param name="x">中心のX座標</param>
    ''' <param name="y">中心のY座標</param>
    ''' <param name="radius">半径</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    Public Function AddCircle(ByVal x As Double, ByVal y As Double, ByVal radius As Double, Optional ByVal layerKey As Integer = -1) As SdoCircleShape
        ' Centre-middle pin type, so Center is the anchor and Radius gives the size.
        Dim shape As SdoCircleShape = New SdoCircleShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .PinType = SdoShapePinTypes.CenterMiddle
            .Center = New SdoPoint(x, y)
            .Radius = radius
            .FillColor = Color.Empty
            .Closed = True
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　円弧の追加。中心 (cx, cy) の周りを始点から終点まで反時計回りに描く。
    ''' </summary>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    Public Function AddArc(ByVal cx As Double, ByVal cy As Double, ByVal sx As Double, ByVal sy As Double, ByVal ex As Double, ByVal ey As Double, _
                           ByVal radius As Double, Optional ByVal layerKey As Integer = -1) As SdoArcShape
        ' The two vertexes are start and end points; centre and radius are stored separately, and
        ' nothing here checks that both points lie at that radius.
        Dim shape As SdoArcShape = New SdoArcShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Closed = False
            .Center = New SdoPoint(cx, cy)
            .Radius = radius
            .Vertexes.Clear()
            .Vertexes.Add(sx, sy)
            .Vertexes.Add(ex, ey)
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　点の追加。
    ''' </summary>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    Public Function AddPoint(ByVal x As Double, ByVal y As Double, Optional ByVal layerKey As Integer = -1) As SdoPointShape
        ' A point needs only its centre before Refresh.
        Dim shape As SdoPointShape = New SdoPointShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Center = New SdoPoint(x, y)
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　図面基準点の追加。Refresh で StartingPointShapeKeys に登録される。
    ''' </summary>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    Public Function AddStartingPoint(ByVal x As Double, ByVal y As Double, Optional ByVal layerKey As Integer = -1) As SdoStartingPointShape
        Dim shape As SdoStartingPointShape = New SdoStartingPointShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Center = New SdoPoint(x, y)
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　テキストの追加。
    ''' </summary>
    ''' <param name="x">基準点のX座標</param>
    ''' <param name="y">基準点のY座標</param>
    ''' <param name="text">追加するテキスト</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddText(ByVal x As Double, ByVal y As Double, ByVal text As String, Optional ByVal layerKey As Integer = -1) As SdoTextShape
        ' Anchored at (x, y) by its left-bottom corner, with no outline or fill colour, a fixed
        ' font name, no bold, italic, strike or underline, zero margins and an underline-type
        ' drawer line.
        Dim shape As SdoTextShape = New SdoTextShape(Me, Me.CreateKey, layerKey)

        Me.Add(shape)
        With shape
            .Pin = New SdoPoint(x, y)
            .PinType = SdoShapePinTypes.LeftBottom
            .Closed = True
            .Text = text
            .LineColor = Color.Empty
            .FillColor = Color.Empty
            '文字属性
            .TextFontName = "ＭＳ Ｐゴシック"
            ' Takes the root's default text height when the collection reaches a root, otherwise
            ' 150.
            .TextFontHeight = If(Me.Root IsNot Nothing, Me.Root.DefaultTextFontHeight, 150.0F)
            .TextFontBold = False
            .TextFontItalic = False
            .TextFontStrikethrough = False
            .TextFontUnderLine = False
            .TextDrawerLineType = SdoTextDrawerLineTypes.UnderLine
            .TextDrawerLineStyle = DashStyle.Solid
            .TextDrawerLineWidth = 1.0!
            .TextDrawerLineColor = Color.Empty
            .TextMarginLeft = 0
            .TextMarginTop = 0
            .TextMarginRight = 0
            .TextMarginBottom = 0

            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 新シェイプ　イメージの追加。
    ''' 要素数は省略する。
    ''' </summary>
    ''' <param name="p">基準点</param>
    ''' <param name="image">追加するイメージ</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddImage(ByRef p As SdoPoint, ByVal image As Image, Optional ByVal layerKey As Integer = -1) As SdoImageShape
        ' Uses the image's own size as the shape size; image must not be Nothing since its Size is
        ' read before the shape is created.
        Return Me.AddImage(p, New SdoSize(image.Size), image, layerKey)
    End Function

    ''' <summary>
    ''' 新シェイプ　イメージの追加。
    ''' </summary>
    ''' <param name="p">基準点</param>
    ''' <param name="size">イメージの大きさ</param>
    ''' <param name="image">追加するイメージ</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddImage(ByRef p As SdoPoint, ByRef size As SdoSize, ByVal image As Image, Optional ByVal layerKey As Integer = -1) As SdoImageShape
        ' The pin takes p's coordinates and size sets width and height directly; the image is
        ' assigned before the final Refresh.
        Dim shape As SdoImageShape = New SdoImageShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .PinType = SdoShapePinTypes.LeftBottom
            .Pin = New SdoPoint(p.X, p.Y)
            .Width = size.Width
            .Height = size.Height
            .LineColor = Color.Empty
            .FillColor = Color.Empty
            .Closed = True
            .Image = image
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' グループシェイプの追加。
    ''' </summary>
    ''' <param name="childItems">子項目コレクションクラスインスタンス</param>
    ''' <param name="layerKey">レイヤーキーの値。(省略時には非表示レイヤーでない最初のレイヤーを使用)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddGroup(ByVal childItems As SdoShapeCollection, _
        Optional ByVal layerKey As Integer = -1) As SdoGroupShape

        ' The group is registered first so it has a key before SetGroup writes that key into each
        ' child; with no children it stays an empty group with constructor defaults.
        Dim shape As SdoGroupShape = New SdoGroupShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        If childItems IsNot Nothing AndAlso childItems.Count <> 0 Then
            Me.SetGroup(shape, childItems)
        End If
        Return shape
    End Function

    ''' <summary>
    ''' グループシェイプ定義設定。
    ''' </summary>
    ''' <param name="item">設定対象となるグループシェイプ</param>
    ''' <param name="childItems">設定する子項目コレクションクラスインスタンス</param>
    ''' <remarks></remarks>
    Public Sub SetGroup(ByVal item As SdoGroupShape, ByVal childItems As SdoShapeCollection)
        ' Does nothing unless item reports the group type and at least one child is given. The
        ' bounding box uses only children whose ParentAsync is false, but every child is linked to
        ' the group afterwards.
        If item.ShapeType = SdoShapeTypes.グループ AndAlso childItems IsNot Nothing AndAlso childItems.Count <> 0 Then
            Dim searchok As Boolean = False
            Dim childRect As SdoRectRegion = Nothing
            ' The loop widens childRect to cover each qualifying child. For child boxes
            ' (0,0)-(4,2) and (6,1)-(10,8) it becomes (0,0)-(10,8); searchok records that at least
            ' one child counted.
            childRect.InitMaxMin()
            For Each childItem As SdoShape In childItems
                With childItem
                    If Not .ParentAsync Then
                        If .RectRegion.X1 < childRect.X1 Then
                            childRect.X1 = .RectRegion.X1
                        End If
                        If .RectRegion.Y1 < childRect.Y1 Then
                            childRect.Y1 = .RectRegion.Y1
                        End If
                        If .RectRegion.X2 > childRect.X2 Then
                            childRect.X2 = .RectRegion.X2
                        End If
                        If .RectRegion.Y2 > childRect.Y2 Then
                            childRect.Y2 = .RectRegion.Y2
                        End If
                        searchok = True
                    End If
                End With
            Next

            With item
                .PinType = SdoShapePinTypes.CenterMiddle
                If searchok Then
                    '親シェイプの設定
                    .Width = childRect.X2 - childRect.X1
                    .Height = childRect.Y2 - childRect.Y1
                    ' With the centre-middle pin type the pin is the box centre, X1 plus half the
                    ' width and Y1 plus half the height: (5, 4) for the example box.
                    .Pin = New SdoPoint(childRect.X1 + (.Width / 2), childRect.Y1 + (.Height / 2))
                Else
                    '親シェイプの設定
                    .Width = 0
                    .Height = 0
                    .Pin = New SdoPoint(0, 0)
                End If
                .LineColor = Color.Empty
                .FillColor = Color.Empty
                .Closed = True
            End With

            '子お項目定義設定
            For Each childItem As SdoShape In childItems
                ' Links both ways, child to group by ParentShapeKey and group to child by
                ' ChildShapeKeys; entries already in ChildShapeKeys are kept and the new ones
                ' appended.
                childItem.ParentShapeKey = item.Key
                item.ChildShapeKeys.Add(childItem.Key)
            Next
            ' Refresh runs only after all children are linked.
            item.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' 引数として渡されたシェイプとその子供をコレクションに追加。
    ''' </summary>
    ''' <param name="sourceShape">追加するシェイプ</param>
    ''' <param name="destLayer">追加を行うレイヤー</param>
    ''' <param name="addedLayers">追加された際にレイヤーも追加された場合のレイヤークラスインスタンス参照値</param>
    ''' <remarks></remarks>
    Public Function AddShape(ByVal sourceShape As SdoShape, Optional ByVal destLayer As SdoLayer = Nothing, Optional ByRef addedLayers As List(Of SdoLayer) = Nothing) As SdoShapeCollection
        ' Copies a root shape and all its descendants into this collection with new keys.
        ' addedLayers is always replaced by a new list, even when nothing is copied; a shape with
        ' a parent key is ignored, so a child is never copied without its root.
        Dim addedShapes As SdoShapeCollection = New SdoShapeCollection()

        addedLayers = New List(Of SdoLayer)
        If sourceShape IsNot Nothing AndAlso sourceShape.ParentShapeKey = SdoShapeKeys.None Then
            ' None as the parent key makes the copy a root in this collection.
            Me.AddShapeSub(sourceShape, SdoShapeKeys.None, destLayer, addedShapes, addedLayers)
        End If
        Return addedShapes
    End Function

    ''' <summary>
    ''' 指定されたシェイプおよび子シェイプの追加を行う。
    ''' </summary>
    ''' <param name="sourceShape">コピー元シェイプクラス</param>
    ''' <param name="destParentShapeKey">コピー先シェイプをコピー元シェイプの子としたい場合のシェイプキー</param>
    ''' <param name="destLayer">コピー先となるレイヤー</param>
    ''' <param name="addedShapes">コピーされたシェイプ一覧</param>
    ''' <param name="addedLayers">コピー時にレイヤーもコピーされた場合のレイヤークラスインスタンス参照値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function AddShapeSub(ByVal sourceShape As SdoShape, ByVal destParentShapeKey As SdoShapeKeys, ByVal destLayer As SdoLayer, ByRef addedShapes As SdoShapeCollection, ByRef addedLayers As List(Of SdoLayer)) As SdoShape
        ' Recursive copy: resolves a destination layer, creates a shape of the same type with a
        ' fresh key, imports the source's state, restores the parent key and layer that Import
        ' overwrote, then copies each child and records its new key. Returns Nothing only when
        ' sourceShape is Nothing.
        Dim newshape As SdoShape = Nothing

        If sourceShape IsNot Nothing Then
            ' Layer choice when destLayer is Nothing: if the source belongs to a page, this page's
            ' layer with the same Text, created from the source layer and reported in addedLayers
            ' when none matches; otherwise this page's active layer. Without a page here, layer
            ' stays Nothing and -1 is passed.
            Dim layer As SdoLayer = destLayer
            If layer Is Nothing AndAlso Me._page IsNot Nothing Then
                If sourceShape.OwnerCollection.Page IsNot Nothing Then
                    Dim sLayer As SdoLayer = sourceShape.Layer
                    layer = Me._page.Layers.ItemOfText(sLayer.Text)
                    If layer Is Nothing Then
                        layer = Me._page.Layers.Add()
                        layer.Import(sLayer)
                        addedLayers.Add(layer)
                    End If
                Else
                    layer = Me._page.ActiveLayer
                End If
            End If

            '新規シェイプクラスの追加
            newshape = Me.Add(sourceShape.ShapeType, , If(layer IsNot Nothing, layer.Key, -1))

            addedShapes.Add(newshape)

            ' The layer key is saved before Import, which copies the source shape's state, and
            ' written back afterwards; ParentShapeKey is likewise set to the new parent's key.
            Dim layerKey As Integer = newshape.LayerKey
            newshape.Import(sourceShape, False)
            '特定の情報は元のシェイプクラスにはふさわしくない
            With newshape
                .ParentShapeKey = destParentShapeKey
                .LayerKey = layerKey
            End With

            '子シェイプの全コピー
            newshape.ChildShapeKeys.Clear()
            For Each childKey As SdoShapeKeys In sourceShape.ChildShapeKeys
                Dim newChildShape As SdoShape
                ' Children are read from the source's own collection by key and copied with the
                ' same destLayer argument, so with Nothing each child resolves its own layer by
                ' name.
                newChildShape = AddShapeSub(sourceShape.OwnerCollection.Item(childKey), newshape.Key, destLayer, addedShapes, addedLayers)
                newshape.ChildShapeKeys.Add(newChildShape.Key)
            Next
            ' Refreshed only after all its children exist.
            newshape.Refresh()
        End If
        Return newshape
    End Function

#End Region

#Region "Remove"

    ''' <summary>
    ''' 全シェイプの削除。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Clear()
        ' Resets the key counter as well as emptying all four structures, so keys start again at
        ' _startKey.
        _newKey = _startKey
        _items.Clear()
        _keyItems.Clear()
        _startingPointShapeKeys.Clear()
        _functionPointShapeKeys.Clear()
    End Sub

    ''' <summary>
    ''' シェイプの削除。
    ''' </summary>
    ''' <param name="shape">削除するシェイプ</param>
    ''' <param name="childRemove">子シェイプも削除するか</param>
    ''' <remarks></remarks>
    Public Overridable Sub Remove(ByVal shape As SdoShape, Optional ByVal childRemove As Boolean = True)
        ' Removes by key; the shape must be in the collection.
        Remove(shape.Key, childRemove)
    End Sub

    ''' <summary>
    ''' 指定されたキーのシェイプを削除する。
    ''' </summary>
    ''' <param name="key">削除するシェイプのキーの値</param>
    ''' <param name="childRemove">子シェイプも削除するか</param>
    ''' <remarks>
    ''' 子シェイプが他の親シェイプで使用されていた場合や 
    ''' 子シェイプが他の親シェイプで追加されることは無いのでシェイプキーの再利用は考えない
    ''' まだ、子シェイプの親参照などが残っているため一時削除かもしれない
    ''' </remarks>
    Public Overridable Sub Remove(ByVal key As SdoShapeKeys, Optional ByVal childRemove As Boolean = True)
        ' Throws KeyNotFoundException if the key is absent, since the indexer reads the dictionary
        ' directly. The key is dropped from both key lists before its children are handled.
        Dim shape As SdoShape = Me(key)

        '開始点シェイプキー参照値クリア
        _startingPointShapeKeys.Remove(key)
        '機能点シェイプキー参照値クリア
        _functionPointShapeKeys.Remove(key)

        ' Children are removed recursively with childRemove True, so the whole subtree goes.
        ' Iterating from the last index down keeps the remaining indexes valid if ChildShapeKeys
        ' shrinks as children are removed.
        If childRemove Then
            For i As Integer = shape.ChildShapeKeys.Count - 1 To 0 Step -1
                Me.Remove(shape.ChildShapeKeys(i), True)
            Next
        End If

        ' The dictionary entry is read for the node before the key is removed, so unlinking the
        ' node must come before removing the key.
        shape.ParentShape = Nothing
        _items.Remove(_keyItems(key))
        _keyItems.Remove(key)
    End Sub

    ''' <summary>
    ''' 指定されたレイヤーキーを持つすべてのシェイプの削除を行う。
    ''' </summary>
    ''' <param name="layerKey">削除するシェイプのレイヤーキー</param>
    ''' <remarks></remarks>
    Public Overridable Sub RemoveAll(ByVal layerKey As Integer)
        ' Keys are collected first because removing from _items during For Each over it would make
        ' the LinkedList enumerator throw.
        Dim keys As SdoShapeKeyCollection = New SdoShapeKeyCollection
        For Each item As SdoShape In _items
            If item.LayerKey = layerKey Then
                keys.Add(item.Key)
            End If
        Next
        For Each key As SdoShapeKeys In keys
            ' Contains is checked because an earlier Remove in this loop may already have taken
            ' this shape as a child of another removed shape.
            If Me.Contains(key) Then
                Me.Remove(key)
            End If
            ' The key lists are cleaned even when the shape was already gone, so no entries for
            ' this layer remain.
            If _startingPointShapeKeys.Contains(key) Then
                _startingPointShapeKeys.Remove(key)
            End If
            If _functionPointShapeKeys.Contains(key) Then
                _functionPointShapeKeys.Remove(key)
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' 指定されたキーのシェイププロパティ
    ''' </summary>
    ''' <param name="key">指定されたキーの値</param>
    ''' <value>格納するシェイプ</value>
    ''' <returns>取得したシェイプ</returns>

    Default Public ReadOnly Property Item(ByVal key As SdoShapeKeys) As SdoShape
        Get
            ' Throws KeyNotFoundException for an unknown key; check Contains first when the key
            ' may be absent.
            Return _keyItems.Item(key).Value
        End Get
    End Property

#End Region

    ''' <summary>
    ''' 一致する領域を取得する。
    ''' </summary>
    ''' <param name="vertexes">一致条件となる座標群クラスインスタンス参照値</param>
    ''' <param name="vertexesChilds">一致条件となる座標群クラスインスタンス配列参照値</param>
    ''' <param name="vertexesChildCount">一致条件となる座標群クラスインスタンス配列の要素数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAgreeRegion(ByVal vertexes As SdoPoints, ByVal vertexesChilds() As SdoPoints, ByVal vertexesChildCount As Integer) As SdoShape
        ' Walks from the topmost shape down and returns the first region on a visible layer whose
        ' CompareRegion matches the given rings, or Nothing.
        Dim node As LinkedListNode(Of SdoShape) = Nothing
        Dim agreeRegion As SdoShape = Nothing
        node = _items.Last
        While node IsNot Nothing
            Dim item As SdoShape = node.Value

            If item.ShapeType = SdoShapeTypes.領域 Then
                If item.Layer.Visible Then
                    '領域一致チェック
                    If CType(item, SdoRegionShape).CompareRegion(vertexes, vertexesChilds, vertexesChildCount) Then
                        agreeRegion = item
                        Exit While
                    End If
                End If
            End If
            node = node.Previous
        End While

        Return agreeRegion
    End Function

    ''' <summary>
    ''' 全返値を取得する。
    ''' </summary>
    ''' <param name="InnerX"></param>
    ''' <param name="InnerY"></param>
    ''' <param name="findLayerKeys"></param>
    ''' <param name="vertexes"></param>
    ''' <param name="vertexesChilds"></param>
    ''' <param name="vertexesChildCount"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CreateRegionVertexes(ByVal InnerX As Double, ByVal InnerY As Double, ByVal findLayerKeys() As Integer, _
        ByRef vertexes As SdoPoints, ByRef vertexesChilds() As SdoPoints, ByRef vertexesChildCount As Integer) As Boolean

        ' Traces the closed outline around the inner point (InnerX, InnerY) from the edges of
        ' visible shapes, plus holes inside it. Outputs are reset first. Steps: collect edges as
        ' segments, split them where they cross, drop duplicates, sort endpoints by X, cast a ray
        ' upward from the inner point to find the nearest edge, trace loops from it with
        ' FindRegionVertexes, then look for enclosed islands that become holes.
        vertexes = New SdoPoints()
        vertexesChilds = New SdoPoints() {}
        vertexesChildCount = 0

        ' Tracks the largest endpoint X and Y; maxPoint.Y is the far end of the upward ray, so the
        ' ray reaches past every collected edge.
        Dim maxPoint As SdoPoint = New SdoPoint(Double.MinValue, Double.MinValue)
        Dim pWorkLine1, pWorkLine2 As SdoPoint
        Dim node As LinkedListNode(Of SdoShape)
        Dim w As SdoRectRegion
        Dim sortLineIndex As Integer
        Dim sortLine() As RegionSortLineIndexType
        Dim pointDic() As SdoPoints
        Dim newVertexesChilds() As SdoPoints
        Dim i0, i1, i2 As Integer

        Dim workLineEnd As Integer
        ' Starts with room for one segment per shape plus two; it grows in blocks of &H1000
        ' entries whenever workLineEnd passes the upper bound.
        Dim workLine(_items.Count + 1) As RegionWorkLineType
        'ワーク座標群のキー作成
        workLineEnd = 0

        ' Walks shapes top to bottom, keeping only those on searched layers (an empty
        ' findLayerKeys means every layer) that are also visible.
        node = _items.Last
        Do While node IsNot Nothing
            Dim selectI As SdoShape = node.Value

            Dim searchok As Boolean = False

            With selectI
                '検索対象レイヤーのみ
                If findLayerKeys.Length = 0 OrElse Array.IndexOf(findLayerKeys, .LayerKey) >= 0 Then
                    '処理対象はレイヤー非表示以外
                    If .Layer.Visible Then
                        searchok = True
                    End If
                End If
            End With

            If searchok Then
                '最外周のみ線分に分解して格納する
                With selectI
                    ' Zero-dimension shapes have no edges; regions and text are also skipped, so
                    ' existing regions and text never bound a new region.
                    If .ShapeDimension <> SdoShapeDimensions.次元0 Then
                        '領域、テキストは非対象
                        Select Case .ShapeType
                            Case SdoShapeTypes.領域
                            Case SdoShapeTypes.テキスト
                            Case Else
                                Dim pi1 As Integer
                                ' pi1 runs one ahead of i0, giving edges (0,1), (1,2) and so on;
                                ' at the last vertex a closed shape wraps to vertex 0 and an open
                                ' one stops. For 4 closed vertexes: (0,1),(1,2),(2,3),(3,0); open:
                                ' only the first three.
                                pi1 = 1
                                For i0 = 0 To .WorkDatas.Count - 1 Step 1
                                    If i0 >= (.WorkDatas.Count - 1) Then
                                        If .Closed Then
                                            '閉じている場合は最後の子座標は先頭子座標と結果で処理
                                            pi1 = 0
                                        Else
                                            Exit For
                                        End If
                                    End If

                                    ' Zero-length edges are skipped. Each kept segment is stored
                                    ' so endpoint 0 has the smaller X or, when X matches within
                                    ' tolerance, the smaller Y.
                                    If Not .WorkDatas.Item(i0).Identical(.WorkDatas.Item(pi1)) Then
                                        ' Grows the array before writing past its upper bound.
                                        If workLineEnd > UBound(workLine) Then
                                            ReDim Preserve workLine(workLineEnd + &H1000 - 1)
                                        End If
                                        'X座標値が等しい場合は、わずかな差で座標登録が異なるケースがある
                                        If SdoPoint.IdenticalPointValue(.WorkDatas.Item(i0).X, .WorkDatas.Item(pi1).X) Then
                                            '上部座標のY座標値が小さい場合は等しい
                                            If .WorkDatas.Item(i0).Y <= .WorkDatas.Item(pi1).Y Then
                                                '上部座標のY座標値が小さい場合は等しい
                                                workLine(workLineEnd)(0) = .WorkDatas.Item(i0)
                                                workLine(workLineEnd)(1) = .WorkDatas.Item(pi1)
                                            Else
                                                '上部座標のY座標値が大きい場合は逆転
                                                workLine(workLineEnd)(0) = .WorkDatas.Item(pi1)
                                                workLine(workLineEnd)(1) = .WorkDatas.Item(i0)
                                            End If
                                        Else
                                            '左部座標のX座標値が小さい場合は等しい
                                            If .WorkDatas.Item(i0).X <= .WorkDatas.Item(pi1).X Then
                                                '左部座標のX座標値が小さい場合は等しい
                                                workLine(workLineEnd)(0) = .WorkDatas.Item(i0)
                                                workLine(workLineEnd)(1) = .WorkDatas.Item(pi1)
                                            Else
                                                '左部座標のX座標値が大きい場合は逆転
                                                workLine(workLineEnd)(0) = .WorkDatas.Item(pi1)
                                                workLine(workLineEnd)(1) = .WorkDatas.Item(i0)
                                            End If
                                        End If

                                        ' maxPoint.X only needs endpoint 1, which has the larger
                                        ' or equal X; Y is checked at both ends because either may
                                        ' be higher.
                                        If workLine(workLineEnd)(1).X > maxPoint.X Then
                                            maxPoint.X = workLine(workLineEnd)(1).X
                                        End If
                                        If workLine(workLineEnd)(0).Y > maxPoint.Y Then
                                            maxPoint.Y = workLine(workLineEnd)(0).Y
                                        End If

                                        If workLine(workLineEnd)(1).Y > maxPoint.Y Then
                                            maxPoint.Y = workLine(workLineEnd)(1).Y
                                        End If

                                        workLineEnd += 1
                                    End If
                                    pi1 += 1
                                Next
                        End Select
                    End If
                End With
            End If
            node = node.Previous
        Loop

        ' No edges at all means no region can be traced.
        If workLineEnd = 0 Then
            Return False
        Else
            '分割データの作成
            ReDim pointDic(workLineEnd - 1)
            For i1 = 0 To workLineEnd - 1 Step 1
                pointDic(i1) = New SdoPoints()
            Next
            Dim w2 As SdoRectRegion = New SdoRectRegion()
            '画面内に重なっている線分で領域が作成可能かチェック
            For i1 = 0 To workLineEnd - 2 Step 1
                pWorkLine1 = workLine(i1)(0)
                pWorkLine2 = workLine(i1)(1)
                If pWorkLine1.X <= pWorkLine2.X Then
                    w2.X1 = pWorkLine1.X - 0.0001
                    w2.X2 = pWorkLine2.X + 0.0001
                Else
                    w2.X1 = pWorkLine2.X - 0.0001
                    w2.X2 = pWorkLine1.X + 0.0001
                End If
                If pWorkLine1.Y <= pWorkLine2.Y Then
                    w2.Y1 = pWorkLine1.Y - 0.0001
                    w2.Y2 = pWorkLine2.Y + 0.0001
                Else
                    w2.Y1 = pWorkLine2.Y - 0.0001
                    w2.Y2 = pWorkLine1.Y + 0.0001
                End If
                Dim w3 As SdoRectRegion = New SdoRectRegion()
                Dim pWorkLine3 As SdoPoint
                Dim pWorkLine4 As SdoPoint
                Dim searchok As Boolean
                For i2 = i1 + 1 To workLineEnd - 1 Step 1
                    pWorkLine3 = workLine(i2)(0) : pWorkLine4 = workLine(i2)(1)
                    searchok = True
                    If pWorkLine3.X <= pWorkLine4.X Then
                        w3.X1 = pWorkLine3.X
                        w3.X2 = pWorkLine4.X
                    Else
                        w3.X1 = pWorkLine4.X
                        w3.X2 = pWorkLine3.X
                    End If
                    If pWorkLine3.Y <= pWorkLine4.Y Then
                        w3.Y1 = pWorkLine3.Y
                        w3.Y2 = pWorkLine4.Y
                    Else
                        w3.Y1 = pWorkLine4.Y
                        w3.Y2 = pWorkLine3.Y
                    End If
                    If w3.X2 < w2.X1 Then
                        searchok = False
                    ElseIf w3.X1 > w2.X2 Then
                        searchok = False
                    ElseIf w3.Y2 < w2.Y1 Then
                        searchok = False
                    ElseIf w3.Y1 > w2.Y2 Then
                        searchok = False
                    End If
                    If searchok Then
                        '端点は無視
                        If Not pWorkLine3.Identical(pWorkLine1) AndAlso Not pWorkLine4.Identical(pWorkLine1) AndAlso Not pWorkLine3.Identical(pWorkLine2) AndAlso Not pWorkLine4.Identical(pWorkLine2) Then
                            ' Pairs sharing an endpoint are skipped, since they meet rather than
                            ' cross. A crossing is recorded on a segment only where it is not one
                            ' of that segment's own ends, so at a T-junction only the segment
                            ' passing through is split.
                            Dim p3 As SdoPoint = New SdoPoint()
                            If SdoTools.GetLineIntersectPoint(pWorkLine1, pWorkLine2, pWorkLine3, pWorkLine4, p3) Then
                                If Not p3.Identical(pWorkLine1) AndAlso Not p3.Identical(pWorkLine2) Then
                                    pointDic(i1).Add(p3)
                                End If
                                If Not p3.Identical(pWorkLine3) AndAlso Not p3.Identical(pWorkLine4) Then
                                    pointDic(i2).Add(p3)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            ' Splits each segment at its recorded crossings. The For bound is fixed on entry, so
            ' segments appended here are not split again.
            For i1 = 0 To workLineEnd - 1 Step 1
                With pointDic(i1)
                    If .Count > 0 Then
                        Dim wDataA As SdoPoints = New SdoPoints(.Count)
                        Dim i3, i5 As Integer
                        ' Selection sort of the crossings, ascending by X and, for X equal within
                        ' tolerance, ascending by Y, matching the stored segment direction;
                        ' consecutive repeats are skipped when copying into wDataA.
                        For i3 = 0 To .Count - 1 Step 1
                            i5 = i3
                            For i4 As Integer = i3 + 1 To .Count - 1 Step 1
                                If SdoPoint.IdenticalPointValue(.Item(i4).X, .Item(i5).X) Then
                                    If Not SdoPoint.IdenticalPointValue(.Item(i4).Y, .Item(i5).Y) Then
                                        If .Item(i4).Y < .Item(i5).Y Then
                                            i5 = i4
                                        End If
                                    End If
                                Else
                                    If .Item(i4).X < .Item(i5).X Then
                                        i5 = i4
                                    End If
                                End If
                            Next
                            If i3 <> i5 Then
                                Dim p4 As SdoPoint = .Item(i3)
                                .Item(i3) = .Item(i5)
                                .Item(i5) = p4
                            End If
                            Dim ok1 As Boolean = True
                            If wDataA.Count > 0 Then
                                If wDataA.Item(wDataA.Count - 1).Identical(.Item(i3)) Then
                                    ok1 = False
                                End If
                            End If
                            If ok1 Then
                                wDataA.Add(.Item(i3))
                            End If
                        Next
                        ' Turns segment A-B with crossings c1, c2 into A-c1, c1-c2, c2-B: the
                        ' original is cut to end at c1, c1-B is appended, and for each later
                        ' crossing the last appended piece is cut to end there and a new piece to
                        ' B appended.
                        If wDataA.Count > 0 Then
                            Dim p4 As SdoPoint = workLine(i1)(1)
                            workLine(i1)(1) = wDataA.Item(0)
                            If workLineEnd > UBound(workLine) Then
                                ReDim Preserve workLine(workLineEnd + &H1000 - 1)
                            End If
                            workLine(workLineEnd)(0) = wDataA.Item(0)
                            workLine(workLineEnd)(1) = p4
                            workLineEnd += 1
                            For i3 = 1 To wDataA.Count - 1 Step 1
                                If workLineEnd > UBound(workLine) Then
                                    ReDim Preserve workLine(workLineEnd + &H1000 - 1)
                                End If
                                workLine(workLineEnd - 1)(1) = wDataA.Item(i3)
                                workLine(workLineEnd)(0) = wDataA.Item(i3)
                                workLine(workLineEnd)(1) = p4
                                workLineEnd += 1
                            Next
                        End If
                    End If
                End With
            Next
        End If

        'キーにより同一ワーク座標を除去する
        Dim keyPoints As Dictionary(Of String, RegionWorkLineType) = New Dictionary(Of String, RegionWorkLineType)
        Dim key1 As String

        ' Drops duplicate segments by an order-independent rounded key, keeping the first; the
        ' array is rewritten only if something was dropped.
        For i1 = 0 To workLineEnd - 1 Step 1
            key1 = workLine(i1).GetPointKey
            If Not keyPoints.ContainsKey(key1) Then
                keyPoints.Add(key1, workLine(i1))
            End If
        Next
        If keyPoints.Count < workLineEnd Then
            i1 = 0
            For Each kv1 As KeyValuePair(Of String, RegionWorkLineType) In keyPoints
                workLine(i1) = kv1.Value
                i1 += 1
            Next
            workLineEnd = keyPoints.Count
        End If

        'ソート用の添字配列を作成する
        ReDim sortLine(workLineEnd * 2 - 1)
        ' Builds a max-heap of endpoint references keyed on X: each endpoint moves up past parents
        ' whose X is not greater than its own. No endpoint is marked used yet, so the heap gets
        ' all 2 × workLineEnd entries.
        sortLineIndex = 0
        For i1 = 0 To 1 Step 1
            For i2 = 0 To workLineEnd - 1 Step 1
                If Not workLine(i2).Invalid(i1) Then
                    'ヒープソートを行う
                    Dim i3 As Integer = sortLineIndex, i4 As Integer, c0 As Double, p1 As Double
                    If i3 > 0 Then
                        c0 = workLine(i2)(i1).X
                        i4 = If(i3 > 0, (i3 - 1) \ 2, -1)
                        Do Until i4 < 0
                            p1 = workLine(sortLine(i4).LineIndex)(sortLine(i4).PointIndex).X
                            If c0 < p1 Then
                                Exit Do
                            End If
                            sortLine(i3) = sortLine(i4)
                            i3 = i4
                            i4 = If(i3 > 0, (i3 - 1) \ 2, -1)
                        Loop
                    End If
                    sortLine(i3).LineIndex = i2
                    sortLine(i3).PointIndex = i1
                    sortLineIndex += 1
                End If
            Next
        Next

        ' Heap-sort extraction: the largest X moves to the end of the live range and the displaced
        ' entry sinks, leaving sortLine in ascending X order for the binary search in
        ' FindRegionVertexes. Xs 3, 1, 2 end as 1, 2, 3.
        i1 = sortLineIndex - 1
        Do While i1 > 0
            Dim p As RegionSortLineIndexType = sortLine(i1)
            sortLine(i1) = sortLine(0)
            i1 -= 1
            Dim p0 As Double = workLine(p.LineIndex)(p.PointIndex).X
            Dim p1 As Double
            i2 = 0
            Dim i3 As Integer
            Do
                i3 = 1 + i2 * 2
                If i3 > i1 Then
                    Exit Do
                End If
                p1 = workLine(sortLine(i3).LineIndex)(sortLine(i3).PointIndex).X
                If p0 >= p1 Then
                    i3 += 1
                    If i3 > i1 Then
                        Exit Do
                    End If
                    p1 = workLine(sortLine(i3).LineIndex)(sortLine(i3).PointIndex).X
                    If p0 >= p1 Then
                        Exit Do
                    End If
                Else
                    If 1 + i3 <= i1 AndAlso p1 < workLine(sortLine(i3 + 1).LineIndex)(sortLine(i3 + 1).PointIndex).X Then
                        i3 += 1
                    End If
                End If
                sortLine(i2) = sortLine(i3)
                i2 = i3
            Loop
            sortLine(i2) = p
        Loop
        ' Without any sorted endpoint the tracing below cannot run.
        If sortLineIndex <= 0 Then Return False

        '領域用グリッドルート判定
        ReDim pointDic(1)
        ' The ray runs straight up from the inner point to the highest endpoint Y.
        pWorkLine1 = New SdoPoint(InnerX, InnerY)
        pWorkLine2 = New SdoPoint(InnerX, maxPoint.Y)
        Dim findGridMaxYPoint As SdoPoint
        Dim findGridIndex As Integer
        Dim objectGridIndex As Integer
        ' newVertexesChilds keeps each hole in reversed point order, parallel to vertexesChilds,
        ' and is used for containment tests between holes.
        newVertexesChilds = New SdoPoints() {New SdoPoints()}
        Do
            ' Each pass picks, among segments spanning InnerX that reach at or above InnerY and
            ' still have an unused endpoint, the one the ray meets lowest. Tracing marks endpoints
            ' used, so a later pass moves on to an edge not yet walked.
            findGridIndex = -1 : findGridMaxYPoint = New SdoPoint()
            For objectGridIndex = 0 To workLineEnd - 1 Step 1
                With workLine(objectGridIndex)
                    If .Point(0).X <= InnerX Then
                        If .Point(1).X >= InnerX Then
                            If .Point(0).Y >= InnerY OrElse .Point(1).Y >= InnerY Then
                                If (Not .Invalid(0)) OrElse (Not .Invalid(1)) Then
                                    Dim myp As SdoPoint = New SdoPoint()
                                    If SdoTools.GetLineIntersectPoint(pWorkLine1, pWorkLine2, .Point(0), .Point(1), myp) Then
                                        If myp.Y < findGridMaxYPoint.Y OrElse findGridIndex = -1 Then
                                            findGridMaxYPoint = myp
                                            findGridIndex = objectGridIndex
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            Next
            If findGridIndex < 0 Then
                Exit Do
            Else
                '開始グリッドが判明
                If FindRegionVertexes(workLine, sortLine, findGridIndex, pointDic) Then
                    Dim pointArea(1) As Double
                    For i0 = 0 To 1 Step 1
                        If pointDic(i0).Count > 0 Then
                            '面積が同じ場合はエラー
                            pointArea(i0) = SdoTools.GetPolygonArea(pointDic(i0))
                            If pointArea(i0) > -0.00000001 AndAlso pointArea(i0) < +0.00000001 Then
                                pointDic(i0).Clear()
                            End If
                        End If
                    Next
                    ' Nothing left to trace from this edge ends the search.
                    If pointDic(0).Count = 0 AndAlso pointDic(1).Count = 0 Then
                        Exit Do
                    End If

                    'pointDic(0)と(1)のポリゴンの面積
                    'プラスは領域

                    For i0 = 0 To 1 Step 1
                        ' A positive-area loop containing the inner point is the outer boundary.
                        ' After Exit For, i0 is 0 or 1, which the check below reads as found; a
                        ' completed loop leaves i0 at 2.
                        If pointDic(i0).Count > 0 Then
                            If pointArea(i0) > 0 Then
                                If SdoTools.PointInPolygon(pointDic(i0), InnerX, InnerY) Then
                                    vertexes.Import(pointDic(i0))
                                    'メイングリッドは確定
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If i0 <= 1 Then
                        '内部座標を含む領域が確定
                        Exit Do
                    End If
                    ' Otherwise the first negative-area loop is taken as a hole candidate; i0 of 2
                    ' means none.
                    For i0 = 0 To 1 Step 1
                        If pointDic(i0).Count > 0 Then
                            If pointArea(i0) < 0 Then
                                Exit For
                            End If
                        End If
                    Next
                    If i0 <= 1 Then
                        '子領域をもつ領域発生
                        Dim find1, findEnd1 As Integer
                        find1 = 0 : findEnd1 = 0
                        ' find1 is the other slot, reused to hold the hole's points in reverse
                        ' order by reading pointDic(i0) from its last point back.
                        If i0 = 0 Then
                            find1 = 1
                        Else
                            find1 = 0
                        End If
                        pointDic(find1).Import(pointDic(i0))
                        Dim pointDicLast2 As Integer = pointDic(find1).Count - 1
                        For findEnd1 = 0 To pointDic(find1).Count - 1 Step 1
                            pointDic(find1).Item(findEnd1) = pointDic(i0).Item(pointDicLast2)
                            pointDicLast2 -= 1
                        Next
                        ' The hole is dropped if a stored hole, in reversed form, contains its
                        ' first point. Otherwise any stored hole whose first point lies inside the
                        ' new one is removed by shifting later entries down, and the new hole is
                        ' appended.
                        For findEnd1 = 0 To vertexesChildCount - 1 Step 1
                            If SdoTools.PointInPolygon(newVertexesChilds(findEnd1), pointDic(i0).Item(0).X, pointDic(i0).Item(0).Y) Then
                                Exit For
                            End If
                        Next
                        If findEnd1 > vertexesChildCount - 1 Then
                            ' Walking from the end lets entries shift down without skipping any
                            ' not yet visited.
                            For findEnd1 = vertexesChildCount - 1 To 0 Step -1
                                If SdoTools.PointInPolygon(pointDic(find1), vertexesChilds(findEnd1).Item(0).X, vertexesChilds(findEnd1).Item(0).Y) Then
                                    For pointDicLast2 = findEnd1 To vertexesChildCount - 2 Step 1
                                        vertexesChilds(pointDicLast2).Import(vertexesChilds(pointDicLast2 + 1))
                                        newVertexesChilds(pointDicLast2).Import(newVertexesChilds(pointDicLast2 + 1))
                                    Next
                                    vertexesChildCount -= 1
                                End If
                            Next
                            ' Arrays grow by one; vertexesChilds gets the hole as traced,
                            ' newVertexesChilds its reversed copy, and the count rises.
                            ReDim Preserve vertexesChilds(vertexesChildCount)
                            ReDim Preserve newVertexesChilds(vertexesChildCount)
                            vertexesChilds(vertexesChildCount) = New SdoPoints()
                            vertexesChilds(vertexesChildCount).Import(pointDic(i0))
                            newVertexesChilds(vertexesChildCount) = New SdoPoints()
                            newVertexesChilds(vertexesChildCount).Import(pointDic(find1))
                            vertexesChildCount += 1
                        End If
                    End If
                End If
            End If
        Loop

        ' No enclosing loop was found for the inner point.
        If vertexes.Count = 0 Then Return False

        'データリストの座標で全項目チェック
        w.X1 = vertexes.Item(0).X : w.Y1 = vertexes.Item(0).Y
        ' w becomes the bounding box of the outer loop; only segments with both ends inside it are
        ' considered as holes.
        w.X2 = vertexes.Item(0).X : w.Y2 = vertexes.Item(0).Y
        For i2 = 1 To vertexes.Count - 1 Step 1
            With vertexes.Item(i2)
                If .X < w.X1 Then
                    w.X1 = .X
                ElseIf .X > w.X2 Then
                    w.X2 = .X
                End If
                If .Y < w.Y1 Then
                    w.Y1 = .Y
                ElseIf .Y > w.Y2 Then
                    w.Y2 = .Y
                End If
            End With
        Next
        ' Second search for holes: a segment with an unused endpoint inside the box, touching no
        ' edge of the outer loop, whose first endpoint lies inside that loop, belongs to an
        ' island; its traced loop is stored as a hole by the same rules as above.
        For i1 = 0 To workLineEnd - 1 Step 1
            With workLine(i1)
                If (Not .Invalid(0)) OrElse (Not .Invalid(1)) Then
                    '領域に含まれる線分で領域に含まれないチェックは行わない
                    If SdoTools.PointInRect(w, .Point(0).X, .Point(0).Y) Then
                        If SdoTools.PointInRect(w, .Point(1).X, .Point(1).Y) Then
                            '子領域をもつ領域発生
                            'メイングリッドとの交点は無視
                            '子領域指定で孤立した領域になる場合は無視
                            Dim pointDicLast2 As Integer = vertexes.Count - 1
                            Dim i3 As Integer
                            For i3 = 0 To vertexes.Count - 1 Step 1
                                ' Walks the outer loop's edges as (previous, current) pairs,
                                ' starting with the closing edge from the last point; any contact
                                ' disqualifies the segment.
                                If SdoTools.LineContactLine(vertexes.Item(pointDicLast2), vertexes.Item(i3), .Point(0), .Point(1)) Then
                                    '閉じた領域と線分の交点の場合
                                    Exit For
                                End If
                                pointDicLast2 = i3
                            Next

                            If i3 > vertexes.Count - 1 Then
                                '子領域になる場合は、交点は無いはず
                                If SdoTools.PointInPolygon(vertexes, .Point(0).X, .Point(0).Y) Then
                                    ' Tracing marks the island's endpoints used, so its other
                                    ' segments fail the unused-endpoint check above once both
                                    ' their ends have been walked.
                                    If FindRegionVertexes(workLine, sortLine, i1, pointDic) Then
                                        Dim pointArea(1) As Double
                                        For i0 = 0 To 1 Step 1
                                            If pointDic(i0).Count > 0 Then
                                                '面積が同じ場合はエラー
                                                pointArea(i0) = SdoTools.GetPolygonArea(pointDic(i0))
                                                If pointArea(i0) > -0.00000001 AndAlso pointArea(i0) < +0.00000001 Then
                                                    pointDic(i0).Clear()
                                                End If
                                            End If
                                        Next
                                        For i0 = 0 To 1 Step 1
                                            If pointDic(i0).Count > 0 Then
                                                If pointArea(i0) < 0 Then
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        If i0 <= 1 Then
                                            '子領域をもつ領域発生
                                            Dim find1, findEnd1 As Integer
                                            find1 = 0 : findEnd1 = 0
                                            If i0 = 0 Then
                                                find1 = 1
                                            Else
                                                find1 = 0
                                            End If
                                            pointDic(find1).Import(pointDic(i0))
                                            Dim pointDicLast As Integer = pointDic(find1).Count - 1
                                            For findEnd1 = 0 To pointDic(find1).Count - 1 Step 1
                                                pointDic(find1).Item(findEnd1) = pointDic(i0).Item(pointDicLast)
                                                pointDicLast -= 1
                                            Next
                                            For findEnd1 = 0 To vertexesChildCount - 1 Step 1
                                                If SdoTools.PointInPolygon(newVertexesChilds(findEnd1), pointDic(i0).Item(0).X, pointDic(i0).Item(0).Y) Then
                                                    Exit For
                                                End If
                                            Next
                                            If findEnd1 > vertexesChildCount - 1 Then
                                                For findEnd1 = vertexesChildCount - 1 To 0 Step -1
                                                    If SdoTools.PointInPolygon(pointDic(find1), vertexesChilds(findEnd1).Item(0).X, vertexesChilds(findEnd1).Item(0).Y) Then
                                                        For pointDicLast = findEnd1 To vertexesChildCount - 2 Step 1
                                                            vertexesChilds(pointDicLast).Import(vertexesChilds(pointDicLast + 1))
                                                            newVertexesChilds(pointDicLast).Import(newVertexesChilds(pointDicLast + 1))
                                                        Next
                                                        vertexesChildCount -= 1
                                                    End If
                                                Next
                                                ReDim Preserve vertexesChilds(vertexesChildCount)
                                                ReDim Preserve newVertexesChilds(vertexesChildCount)
                                                vertexesChilds(vertexesChildCount) = New SdoPoints()
                                                vertexesChilds(vertexesChildCount).Import(pointDic(i0))
                                                newVertexesChilds(vertexesChildCount) = New SdoPoints()
                                                newVertexesChilds(vertexesChildCount).Import(pointDic(find1))
                                                vertexesChildCount += 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next
        ' True once an outer loop exists, whether or not any holes were found.
        Return True
    End Function

    ''' <summary>
    ''' 開始ワーク線分から連結する線分をたどり、閉じた領域の座標群を検索する。
    ''' </summary>
    ''' <param name="workLines">ワーク線分配列</param>
    ''' <param name="sortLineIndexes">X座標でソートされたワーク線分の添字配列</param>
    ''' <param name="startWorkLineIndex">開始ワーク線分の添字</param>
    ''' <param name="vertexes">発見された座標群 (要素数2)</param>
    ''' <returns>座標群が発見された場合は真</returns>
    ''' <remarks></remarks>
    Private Function FindRegionVertexes(ByRef workLines() As RegionWorkLineType, ByRef sortLineIndexes() As RegionSortLineIndexType, _
        ByVal startWorkLineIndex As Integer, ByRef vertexes() As SdoPoints) As Boolean

        ' Traces loops through connected segments from the given one, once from endpoint 1 and
        ' once from endpoint 0, writing each into vertexes at that index; vertexes must have two
        ' slots. At each junction it takes the segment with the largest angle in [0, 2π) from the
        ' reverse of the incoming direction, and stops on reaching an endpoint already used.
        Dim result As Boolean
        For i As Integer = 0 To 1 Step 1
            vertexes(i) = New SdoPoints()
        Next
        ' An endpoint already marked used is not traced from, so its slot stays empty.
        For pointIndex As Integer = 1 To 0 Step -1
            If Not workLines(startWorkLineIndex).Invalid(pointIndex) Then
                Dim lastPoint As SdoPoint
                Dim workLineIndex, otherPointIndex As Integer
                Dim startPoint As SdoPoint = workLines(startWorkLineIndex)(pointIndex)
                workLineIndex = startWorkLineIndex
                otherPointIndex = If(pointIndex <> 0, 0, 1)
                Dim points As SdoPoints = New SdoPoints(1024)
                points.Add(startPoint)
                lastPoint = startPoint
                Dim prevLineIndex, low, high, middle As Integer
                Dim lastAngle, maxAngle As Double
                Dim nextPoint, midPoint, checkPoint As SdoPoint
                Dim otherIndex As Integer
                Dim candidatePoint As SdoPoint
                Dim angle As Double
                Dim farPoint As SdoPoint
                Dim position As Integer
                Dim flags As String
                Dim nextPosition, pairPosition As Integer
                Do
                    '通過した端点を無効にする
                    If otherPointIndex = 0 Then
                        workLines(workLineIndex).Invalid(1) = True
                    Else
                        workLines(workLineIndex).Invalid(0) = True
                    End If
                    nextPoint = workLines(workLineIndex)(otherPointIndex)
                    points.Add(nextPoint)
                    ' lastAngle is the direction back along the segment just walked, from its far
                    ' end to its near end.
                    lastAngle = SdoTools.GetLineAngle(nextPoint, lastPoint)
                    lastPoint = nextPoint
                    prevLineIndex = workLineIndex
                    workLineIndex = -1
                    '同じX座標の位置を二分探索
                    low = 0
                    high = UBound(sortLineIndexes)
                    middle = 0
                    Do While high >= low
                        middle = Int((low + high) \ 2)
                        midPoint = New SdoPoint()
                        midPoint.X = workLines(sortLineIndexes(middle).LineIndex)(sortLineIndexes(middle).PointIndex).X
                        If SdoPoint.IdenticalPointValue(midPoint.X, lastPoint.X) Then
                            Exit Do
                        End If
                        If midPoint.X < lastPoint.X Then
                            low = middle + 1
                        Else
                            high = middle - 1
                        End If
                    Loop
                    If high < low Then
                        Exit Do
                    End If
                    ' Steps back to just before the first entry with that X, so the scan below
                    ' covers the whole block of equal-X endpoints.
                    For high = middle - 1 To 0 Step -1
                        checkPoint = New SdoPoint()
                        checkPoint.X = workLines(sortLineIndexes(high).LineIndex)(sortLineIndexes(high).PointIndex).X
                        If Not SdoPoint.IdenticalPointValue(checkPoint.X, lastPoint.X) Then
                            Exit For
                        End If
                    Next
                    '最も角度の大きい連結線分を選択
                    maxAngle = 0
                    ' For each endpoint identical to the current point, the score is
                    ' direction(current to far end) minus lastAngle, wrapped into [0, 2π); the
                    ' segment just walked scores 0. Arriving heading at angle 0 (lastAngle π), a
                    ' branch at π/2 scores 3π/2 and one at 3π/2 scores π/2, so the π/2 branch
                    ' wins; ties keep the first.
                    For low = high + 1 To UBound(sortLineIndexes) Step 1
                        middle = sortLineIndexes(low).LineIndex
                        otherIndex = sortLineIndexes(low).PointIndex
                        candidatePoint = workLines(middle)(otherIndex)
                        If candidatePoint.Identical(lastPoint) Then
                            If otherIndex = 0 Then
                                otherIndex = 1
                            Else
                                otherIndex = 0
                            End If
                            angle = 0
                            If middle = prevLineIndex Then
                                angle = 0
                            Else
                                farPoint = workLines(middle)(otherIndex)
                                angle = SdoTools.GetLineAngle(lastPoint, farPoint) - lastAngle
                                If angle < 0 Then
                                    angle += Math.PI * 2
                                End If
                            End If
                            If angle > maxAngle OrElse workLineIndex = -1 Then
                                maxAngle = angle
                                workLineIndex = middle
                                otherPointIndex = otherIndex
                            End If
                        Else
                            ' An endpoint at the same X but another Y is passed over; setting its
                            ' Y to the current one leaves only X to compare, and once X differs
                            ' the block has ended.
                            candidatePoint.Y = lastPoint.Y
                            If Not candidatePoint.Identical(lastPoint) Then
                                Exit For
                            End If
                        End If
                    Next
                    ' The chosen segment is entered at the end opposite otherPointIndex; if that
                    ' end is already used, the trace stops there.
                    If workLineIndex >= 0 Then
                        If otherPointIndex = 0 Then
                            low = 1
                        Else
                            low = 0
                        End If
                        If workLines(workLineIndex).Invalid(low) Then
                            workLineIndex = -1
                        End If
                    End If
                Loop While workLineIndex >= 0
                ' Drops the final point; when the loop closes back to the start, that point
                ' repeats the first one.
                points.Remove(points.Count - 1)
                If points.Count >= 3 Then
                    '往復している座標を除外する
                    flags = Space(points.Count)
                    position = 0
                    Do
                        position = InStr(1 + position, flags, " ") - 1
                        If position < 0 Then
                            Exit Do
                        End If
                        nextPosition = InStr(1 + position + 1, flags, " ") - 1
                        If nextPosition < 0 Then
                            nextPosition = InStr(1, flags, " ") - 1
                            If nextPosition = position Then
                                Exit Do
                            End If
                        End If
                        nextPosition = InStr(1 + nextPosition + 1, flags, " ") - 1
                        If nextPosition < 0 Then
                            nextPosition = InStr(1, flags, " ") - 1
                            If nextPosition = position Then
                                Exit Do
                            End If
                        End If
                        If points.Item(position).Identical(points.Item(nextPosition)) Then
                            pairPosition = InStr(1 + position + 1, flags, " ") - 1
                            If pairPosition < 0 Then
                                pairPosition = InStr(1, flags, " ") - 1
                            End If
                            Mid(flags, 1 + pairPosition) = "*"
                            Mid(flags, 1 + nextPosition) = "*"
                            position = -1
                        End If
                        position += 1
                    Loop
                    ' No marks: every point is kept. Some kept: only those are copied, and fewer
                    ' than three leave the slot empty. All marked: the slot stays empty.
                    If Len(LTrim(flags)) = 0 Then
                        vertexes(pointIndex).Import(points)
                    ElseIf InStr(flags, " ") <> 0 Then
                        With vertexes(pointIndex)
                            .Clear(points.Count)
                            For position = 0 To points.Count - 1 Step 1
                                If Mid(flags, 1 + position, 1) = " " Then
                                    .Add(points.Item(position))
                                End If
                            Next
                            If .Count < 3 Then
                                .Clear()
                            End If
                        End With
                    End If
                End If
            End If
        Next
        result = (vertexes(0).Count > 0 OrElse vertexes(1).Count > 0)
        Return result
    End Function

    ''' <summary>
    ''' 指定されたシェイプと他のシェイプの交点のうち、検索点の近くで最も近いものを探す。
    ''' </summary>
    ''' <param name="shape">検索するシェイプ</param>
    ''' <param name="searchPoint">検索点</param>
    ''' <param name="foundPoint">見つかった交点</param>
    ''' <returns>見つかればTrue</returns>
    Public Function SearchPointIntersect(ByVal shape As SdoShape, ByRef searchPoint As SdoPoint, ByRef foundPoint As SdoPoint) As Boolean
        ' The search box extends HitTestIntersectPointMarginPixel pixels, in world units, each
        ' way; without a page or screen graphics both margins stay 0 and the box shrinks to the
        ' search point.
        Dim lenL As Double = 0
        Dim lenH As Double = 0
        If _page IsNot Nothing AndAlso _page.ScreenGraphics IsNot Nothing Then
            lenL = _page.ScreenGraphics.GetWorldWidth(SdoConstants.HitTestIntersectPointMarginPixel)
            lenH = Math.Abs(_page.ScreenGraphics.GetWorldHeight(SdoConstants.HitTestIntersectPointMarginPixel))
        End If
        Dim searchRect As New SdoRectRegion(searchPoint.X - lenL, searchPoint.Y - lenH, searchPoint.X + lenL, searchPoint.Y + lenH)
        Dim ret As Boolean = False
        Dim nearest As Double = Double.MaxValue
        Dim points As SdoPoints = shape.WorkDatas
        ' A shape needs two work points to have an edge; foundPoint is changed only when a
        ' crossing is found.
        If points Is Nothing OrElse points.Count < 2 Then
            Return False
        End If
        ' Open shapes use edges (0,1) up to (Count−2, Count−1); closed ones add the closing edge
        ' back to the first point through Mod. Four closed points give (0,1),(1,2),(2,3),(3,0).
        Dim lastIndex As Integer = If(shape.Closed, points.Count - 1, points.Count - 2)
        For i As Integer = 0 To lastIndex
            Dim p1 As SdoPoint = points.Item(i)
            Dim p2 As SdoPoint = points.Item((i + 1) Mod points.Count)
            ' Only edges that pass through the search box can give a crossing inside it.
            If Not SdoTools.LineInRect(searchRect, p1, p2) Then Continue For
            ' Other shapes count only if they have work data, lie on a layer allowing point search
            ' and pass ContainsRectRegion for the box; of all crossings inside the box, the one
            ' nearest the search point wins across every edge and shape.
            For Each other As SdoShape In Me
                If other Is shape OrElse other.WorkDatas Is Nothing Then Continue For
                If Not other.Layer.CanPointSearch() OrElse Not other.ContainsRectRegion(searchRect) Then Continue For
                Dim crossings As SdoPoints = other.GetLineIntersectPoints(p1, p2)
                For k As Integer = 0 To crossings.Count - 1
                    If SdoTools.PointInRect(searchRect, crossings.Item(k)) Then
                        Dim d As Double = SdoTools.GetPointDistance(crossings.Item(k), searchPoint)
                        If d < nearest Then
                            nearest = d
                            foundPoint = crossings.Item(k)
                            ret = True
                        End If
                    End If
                Next k
            Next
        Next i
        Return ret
    End Function

    ''' <summary>
    ''' 連結点を検索する。
    ''' </summary>
    ''' <param name="searchRect"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SearchConnectPointShape(ByRef searchRect As SdoRectRegion) As SdoShape
        ' Returns the first function-point shape, in list order, whose top-most ancestor matches
        ' Search on the rectangle; the result is the function-point shape itself, not that
        ' ancestor.
        Dim shape As SdoShape = Nothing

        For Each key As SdoShapeKeys In _functionPointShapeKeys
            If Me.Contains(key) Then
                Dim shapeWork As SdoShape = Me.Item(key)
                If shapeWork.TopMost.Search(searchRect, True) Then
                    shape = shapeWork
                    Exit For
                End If
            End If
        Next
        Return shape
    End Function

    ''' <summary>
    ''' 指定した座標群を含む機能点を検索。
    ''' </summary>
    ''' <param name="searchPoint">検索座標</param>
    ''' <param name="searchRect">検索範囲</param>
    ''' <param name="searchPointType">検索する機能点のタイプ</param>
    ''' <param name="foundShape">発見されたシェイプ。無い場合は nothing</param>
    ''' <param name="foundPointIndex">発見された機能点インデックス。無い場合は-1となる。</param>
    ''' <param name="foundPoint">発見された機能点座標。無い場合は、検索座標と同じ座標となる。</param>
    ''' <returns>見つかった・見つからない</returns>
    ''' <remarks></remarks>
    Public Function SearchFunctionPoint(ByRef searchPoint As SdoPoint, ByRef searchRect As SdoRectRegion, ByVal searchPointType As SdoFunctionPointTypes, _
        ByRef foundShape As SdoShape, ByRef foundPointIndex As Integer, ByRef foundPoint As SdoPoint) As Boolean

        ' Outputs start as no shape, index -1 and a new point; each shape's own
        ' SearchFunctionPoint reports a distance, and a candidate closer than the best so far
        ' replaces all three outputs.
        Dim exist As Boolean = False

        foundShape = Nothing
        foundPoint = New SdoPoint()
        foundPointIndex = -1
        Dim foundPointDistance As Double = Double.MaxValue

        '機能点を持つもの
        For i As Integer = 0 To _functionPointShapeKeys.Count - 1 Step 1
            Dim key As SdoShapeKeys = _functionPointShapeKeys.Item(i)
            If Me.Contains(key) Then
                Dim findPointIndex As Integer = -1
                Dim findPoint As SdoPoint = New SdoPoint()
                Dim findPointDistance As Double = 0

                If Me.Item(key).SearchFunctionPoint(searchPoint, searchRect, searchPointType, False, findPointIndex, findPoint, findPointDistance) Then
                    If findPointDistance < foundPointDistance Then
                        foundShape = Me.Item(key)
                        foundPointIndex = findPointIndex
                        foundPoint = findPoint
                        foundPointDistance = findPointDistance
                        exist = True
                    End If
                End If
            End If
        Next

        '諸シェイプの図面基準点を合わせる
        If Me._page IsNot Nothing Then
            '同じページコレクション内に存在する別ページを対象に設定
            Dim lastStp As SdoShape = Nothing
            ' Other pages in the same page collection are searched too, shifted by the difference
            ' between their first starting point and this page's. With this page's at (10,10) and
            ' the other's at (15,12) the offset is (5,2): a search at (100,100) runs at (105,102),
            ' and a hit at (106,103) is reported as (101,101).
            If Me._startingPointShapeKeys.Count <> 0 Then
                lastStp = Me(Me._startingPointShapeKeys(0))
            End If
            For Each oPage As SdoPage In Me._page.OwnerCollection
                If oPage IsNot Me._page Then
                    Dim oShapes As SdoShapes
                    oShapes = oPage.Shapes

                    Dim oFunctionPointShapeKeys As SdoShapeKeyCollection
                    oFunctionPointShapeKeys = oShapes.FunctionPointShapeKeys

                    ' Without a starting point on either page the offset stays zero.
                    Dim offsetX As Double = 0.0#, offsetY As Double = 0.0#
                    If lastStp IsNot Nothing Then
                        If oShapes.StartingPointShapeKeys.Count <> 0 Then
                            Dim newStp As SdoShape
                            newStp = oShapes(oShapes.StartingPointShapeKeys(0))
                            If Not newStp.Center.Identical(lastStp.Center) Then
                                offsetX = newStp.Center.X - lastStp.Center.X
                                offsetY = newStp.Center.Y - lastStp.Center.Y
                            End If
                        End If
                    End If
                    Dim myPoint As SdoPoint, myRect As SdoRectRegion
                    myPoint = New SdoPoint(searchPoint.X + offsetX, searchPoint.Y + offsetY)
                    myRect = New SdoRectRegion(searchRect.X1 + offsetX, searchRect.Y1 + offsetY, searchRect.X2 + offsetX, searchRect.Y2 + offsetY)
                    For ii As Integer = 0 To oFunctionPointShapeKeys.Count - 1 Step 1
                        Dim key As SdoShapeKeys = oFunctionPointShapeKeys.Item(ii)
                        If oShapes.Contains(key) Then

                            Dim findPoint As SdoPoint = New SdoPoint()
                            Dim findPointDistance As Double = 0
                            ' A hit on another page wins only by being closer; it reports no shape
                            ' and index -1, with its point shifted back into this page's
                            ' coordinates.
                            If oShapes.Item(key).SearchFunctionPoint(myPoint, myRect, searchPointType, True, -1, findPoint, findPointDistance) Then
                                If findPointDistance < foundPointDistance Then
                                    findPoint.Offset(-offsetX, -offsetY)

                                    foundShape = Nothing
                                    foundPointIndex = -1
                                    foundPoint = findPoint
                                    foundPointDistance = findPointDistance
                                    exist = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return exist
    End Function

    ''' <summary>
    ''' 直角ポリライン座標の子座標から検索点に対し最も接近している座標を検索。
    ''' </summary>
    ''' <param name="searchPoint">検索座標</param>
    ''' <param name="searchRect">検索範囲</param>
    ''' <param name="foundPoint">発見された検索座標から移動する座標</param>
    ''' <param name="foundPoints">発見された直角ポリライン座標群</param>
    ''' <returns>発見されたら殻</returns>
    ''' <remarks></remarks>
    Public Function SearchRightAngleNearConnectPoint(ByRef searchPoint As SdoPoint, ByRef searchRect As SdoRectRegion, ByRef foundPoint As SdoPoint, ByRef foundPoints As List(Of SdoPoint)) As Boolean
        ' Collects snap candidates: each shape reports a vertical and a horizontal point list with
        ' a distance, and per direction the lists at the smallest distance are kept, ties
        ' appended. distanceWidth holds the best distance for the vertical list and
        ' distanceVertical the one for the horizontal list.
        Dim distanceWidth As Double = Double.MaxValue
        Dim verticalFindPoints As List(Of SdoPoint) = New List(Of SdoPoint)
        Dim distanceVertical As Double = Double.MaxValue
        Dim horizontalFindPoints As List(Of SdoPoint) = New List(Of SdoPoint)

        '機能点を持つもの
        For i As Integer = 0 To _functionPointShapeKeys.Count - 1 Step 1
            Dim key As SdoShapeKeys = _functionPointShapeKeys.Item(i)
            If Me.Contains(key) Then
                Dim item As SdoShape
                item = Me.Item(key)
                Dim verticalFindPointsWork As List(Of SdoPoint) = New List(Of SdoPoint)
                Dim verticalFindPointdistanceWork As Double = 0
                Dim horizontalFindPointsWork As List(Of SdoPoint) = New List(Of SdoPoint)
                Dim horizontalFindPointdistanceWork As Double = 0

                If item.SearchRightAngleNearConnectPoint(searchPoint, searchRect, False, verticalFindPointsWork, verticalFindPointdistanceWork, horizontalFindPointsWork, horizontalFindPointdistanceWork) Then
                    If verticalFindPointdistanceWork < distanceWidth Then
                        verticalFindPoints.Clear()
                        verticalFindPoints.AddRange(verticalFindPointsWork)
                        distanceWidth = verticalFindPointdistanceWork
                    Else
                        If verticalFindPointdistanceWork = distanceWidth Then
                            verticalFindPoints.AddRange(verticalFindPointsWork)
                        End If
                    End If
                    If horizontalFindPointdistanceWork < distanceVertical Then
                        horizontalFindPoints.Clear()
                        horizontalFindPoints.AddRange(horizontalFindPointsWork)
                        distanceVertical = horizontalFindPointdistanceWork
                    Else
                        If horizontalFindPointdistanceWork = distanceVertical Then
                            horizontalFindPoints.AddRange(horizontalFindPointsWork)
                        End If
                    End If
                End If

            End If
        Next

        '諸シェイプの図面基準点を合わせる
        If Me._page IsNot Nothing Then
            '同じページコレクション内に存在する別ページを対象に設定
            Dim lastStp As SdoShape = Nothing
            If Me._startingPointShapeKeys.Count <> 0 Then
                lastStp = Me(Me._startingPointShapeKeys(0))
            End If
            For Each oPage As SdoPage In Me._page.OwnerCollection
                If oPage IsNot Me._page Then
                    Dim oShapes As SdoShapes
                    oShapes = oPage.Shapes

                    Dim oFunctionPointShapeKeys As SdoShapeKeyCollection
                    oFunctionPointShapeKeys = oShapes.FunctionPointShapeKeys

                    Dim offsetX As Double = 0.0#, offsetY As Double = 0.0#
                    If lastStp IsNot Nothing Then
                        If oShapes.StartingPointShapeKeys.Count <> 0 Then
                            Dim newStp As SdoShape
                            newStp = oShapes(oShapes.StartingPointShapeKeys(0))
                            If Not newStp.Center.Identical(lastStp.Center) Then
                                offsetX = newStp.Center.X - lastStp.Center.X
                                offsetY = newStp.Center.Y - lastStp.Center.Y
                            End If
                        End If
                    End If
                    Dim myPoint As SdoPoint, myRect As SdoRectRegion
                    myPoint = New SdoPoint(searchPoint.X + offsetX, searchPoint.Y + offsetY)
                    myRect = New SdoRectRegion(searchRect.X1 + offsetX, searchRect.Y1 + offsetY, searchRect.X2 + offsetX, searchRect.Y2 + offsetY)
                    For ii As Integer = 0 To oFunctionPointShapeKeys.Count - 1 Step 1
                        Dim key As SdoShapeKeys = oFunctionPointShapeKeys.Item(ii)
                        If oShapes.Contains(key) Then
                            Dim item As SdoShape
                            item = oShapes.Item(key)
                            Dim verticalFindPointsWork As List(Of SdoPoint) = New List(Of SdoPoint)
                            Dim verticalFindPointdistanceWork As Double = 0
                            Dim horizontalFindPointsWork As List(Of SdoPoint) = New List(Of SdoPoint)
                            Dim horizontalFindPointdistanceWork As Double = 0

                            If item.SearchRightAngleNearConnectPoint(myPoint, myRect, True, verticalFindPointsWork, verticalFindPointdistanceWork, horizontalFindPointsWork, horizontalFindPointdistanceWork) Then
                                ' Points found on another page are shifted back into this page's
                                ' coordinates before comparison, using the same starting-point
                                ' offset as SearchFunctionPoint.
                                For i2 As Integer = 0 To verticalFindPointsWork.Count - 1 Step 1
                                    Dim movePoint As SdoPoint = verticalFindPointsWork(i2)
                                    movePoint.Offset(-offsetX, -offsetY)
                                    verticalFindPointsWork(i2) = movePoint
                                Next
                                For i2 As Integer = 0 To horizontalFindPointsWork.Count - 1 Step 1
                                    Dim movePoint As SdoPoint = horizontalFindPointsWork(i2)
                                    movePoint.Offset(-offsetX, -offsetY)
                                    horizontalFindPointsWork(i2) = movePoint
                                Next
                                If verticalFindPointdistanceWork < distanceWidth Then
                                    verticalFindPoints.Clear()
                                    verticalFindPoints.AddRange(verticalFindPointsWork)
                                    distanceWidth = verticalFindPointdistanceWork
                                Else
                                    If verticalFindPointdistanceWork = distanceWidth Then
                                        verticalFindPoints.AddRange(verticalFindPointsWork)
                                    End If
                                End If
                                If horizontalFindPointdistanceWork < distanceVertical Then
                                    horizontalFindPoints.Clear()
                                    horizontalFindPoints.AddRange(horizontalFindPointsWork)
                                    distanceVertical = horizontalFindPointdistanceWork
                                Else
                                    If horizontalFindPointdistanceWork = distanceVertical Then
                                        horizontalFindPoints.AddRange(horizontalFindPointsWork)
                                    End If
                                End If
                            End If

                        End If
                    Next
                End If
            Next

        End If

        '検索座標初期化
        foundPoint = searchPoint
        '応答用リスト座標群クラスクリア
        If foundPoints Is Nothing Then
            ' foundPoint starts at the search point; the first vertical candidate supplies its X
            ' and the first horizontal one its Y, so a snap may move only one axis. Searching at
            ' (12, 7) with a vertical hit at X 10 and no horizontal hit gives (10, 7).
            foundPoints = New List(Of SdoPoint)
        Else
            foundPoints.Clear()
        End If
        '縦横の発見座標数が存在の場合
        If verticalFindPoints.Count <> 0 Then
            '発見されたX値を設定
            foundPoint.X = verticalFindPoints(0).X
            '発見された縦横座標を加える
            foundPoints.AddRange(verticalFindPoints)
        End If
        If horizontalFindPoints.Count <> 0 Then
            '発見されたY値を設定
            foundPoint.Y = horizontalFindPoints(0).Y
            '発見された縦横座標を加える
            foundPoints.AddRange(horizontalFindPoints)
        End If
        '発見された座標がなければならならないでよい
        If foundPoints.Count = 0 Then
            ' An empty result is returned as Nothing, and the return value is True exactly when at
            ' least one point was found.
            foundPoints = Nothing
        End If

        '返値応答
        If foundPoints Is Nothing Then
            Return False
        Else
            Return True
        End If

    End Function

#Region "[集合]"

    ''' <summary>
    ''' 要素数。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property

    ''' <summary>
    ''' 開始点のシェイプキー参照値。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StartingPointShapeKeys() As SdoShapeKeyCollection
        Get
            Return _startingPointShapeKeys
        End Get
    End Property

    ''' <summary>
    ''' 機能点を持つシェイプのキー参照値。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FunctionPointShapeKeys() As SdoShapeKeyCollection
        Get
            Return _functionPointShapeKeys
        End Get
    End Property

    ''' <summary>
    ''' 最下位のシェイプ取得。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function First() As SdoShape
        ' The first node is the bottom of the drawing order; Nothing when the collection is empty.
        Dim result As SdoShape = Nothing
        If _items.First IsNot Nothing Then
            result = _items.First.Value
        End If
        Return result
    End Function

    ''' <summary>
    ''' 最上位のシェイプ取得。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Last() As SdoShape
        ' The last node is the top of the drawing order; Nothing when empty.
        Dim result As SdoShape = Nothing
        If _items.Last IsNot Nothing Then
            result = _items.Last.Value
        End If
        Return result
    End Function

    ''' <summary>
    ''' 最上位に近いシェイプの取得。
    ''' </summary>
    ''' <param name="item">基点となるシェイプ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Next](ByVal item As SdoShape) As SdoShape
        ' One step toward the top; Nothing when item is topmost or not in this collection.
        Dim result As SdoShape = Nothing
        If _keyItems.ContainsKey(item.Key) Then
            If _keyItems(item.Key).Next IsNot Nothing Then
                result = _keyItems(item.Key).Next.Value
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 最下位に近いシェイプの取得。
    ''' </summary>
    ''' <param name="item">基点となるシェイプ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Previous(ByVal item As SdoShape) As SdoShape
        ' One step toward the bottom; Nothing when item is the bottom shape or not in this
        ' collection.
        Dim result As SdoShape = Nothing
        If _keyItems.ContainsKey(item.Key) Then
            If _keyItems(item.Key).Previous IsNot Nothing Then
                result = _keyItems(item.Key).Previous.Value
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 最下位に近いシェイプキーの取得。
    ''' </summary>
    ''' <param name="key">基点となるシェイプキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PreviousKey(ByVal key As SdoShapeKeys) As SdoShapeKeys
        ' Returns None both when the key is unknown and when it belongs to the bottom shape.
        Dim result As SdoShapeKeys = SdoShapeKeys.None
        If _keyItems.ContainsKey(key) Then
            If _keyItems(key).Previous IsNot Nothing Then
                result = _keyItems(key).Previous.Value.Key
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' シェイプ背面への移動。
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="backItem">移動先の背面となるシェイプ (Nothing の場合は最前面)</param>
    ''' <remarks></remarks>
    Public Sub SetOrderFront(ByVal item As SdoShape, ByVal backItem As SdoShape)
        ' With no backItem the node moves to the start of the list, where First finds it and
        ' drawing paints it first; otherwise it goes directly after backItem. The same node is
        ' removed and reinserted, so the dictionary entry stays valid.
        Dim node As LinkedListNode(Of SdoShape) = _keyItems(item.Key)
        If backItem Is Nothing Then
            If node IsNot _items.First Then
                _items.Remove(node)
                _items.AddFirst(node)
            End If
        Else
            If item IsNot backItem Then
                _items.Remove(node)
                _items.AddAfter(_keyItems(backItem.Key), node)
            End If
        End If
    End Sub

    ''' <summary>
    ''' シェイプ前面への移動。
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="frontItem">移動先の前面となるシェイプ (Nothing の場合は最背面)</param>
    ''' <remarks></remarks>
    Public Sub SetOrderBack(ByVal item As SdoShape, ByVal frontItem As SdoShape)
        ' With no frontItem the node moves to the end of the list, where Last finds it and drawing
        ' paints it last; otherwise it goes directly before frontItem, reusing the node as
        ' SetOrderFront does.
        Dim node As LinkedListNode(Of SdoShape) = _keyItems(item.Key)

        If frontItem Is Nothing Then
            If item IsNot _items.Last Then
                _items.Remove(node)
                _items.AddLast(node)
            End If
        Else
            If item IsNot frontItem Then
                _items.Remove(node)
                _items.AddBefore(_keyItems(frontItem.Key), node)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 指定された座標が含まれるシェイプの検索 (画面の最前面に近いシェイプから検索)。
    ''' </summary>
    ''' <param name="hitPoint">判定座標</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HitTest(ByRef hitPoint As SdoPoint) As SdoShape
        ' Topmost first; only shapes on editable layers can be hit, and the first whose own
        ' HitTest accepts the point is returned.
        Dim foundShape As SdoShape = Nothing

        If _items.Count > 0 Then
            Dim item As SdoShape = Last()
            While item IsNot Nothing
                If item.Layer.CanEdit AndAlso item.HitTest(hitPoint) Then
                    foundShape = item
                    Exit While
                End If
                item = Previous(item)
            End While
        End If
        Return foundShape
    End Function

    ''' <summary>
    ''' 指定された座標群を含むシェイプの検索 (画面の最前面に近いシェイプから検索)
    ''' なお、指定された座標群に含まれるシェイプの検索は行われない。
    ''' </summary>
    ''' <param name="hitRect">判定座標群</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HitTest(ByRef hitRect As SdoRectRegion) As SdoShape
        Dim hitShape As SdoShape = Nothing
        Dim hitShapes As SdoShapeCollection

        ' Stops at the first match, the topmost one, since HitTestShapes walks downward.
        hitShapes = HitTestShapes(hitRect, True)
        If hitShapes.Count > 0 Then
            hitShape = hitShapes(0)
        End If
        Return hitShape
    End Function

    ''' <summary>
    ''' 指定された座標群を含むシェイプの検索
    ''' (画面の最前面に近いシェイプから検索)。
    ''' </summary>
    ''' <param name="hitRect">判定座標群</param>
    ''' <param name="firstHitExit">最初に判定された場合に抜ける場合は真、すべてを検索する場合は偽</param>
    ''' <returns>指定された座標群を含むシェイプのコレクションクラスインスタンス参照値</returns>
    ''' <remarks></remarks>
    Public Function HitTestShapes(ByRef hitRect As SdoRectRegion, ByVal firstHitExit As Boolean) As SdoShapeCollection
        ' Walks top to bottom over shapes on enabled layers, so hits are listed topmost first;
        ' with firstHitExit the result holds at most one.
        Dim hitShapes As SdoShapeCollection = New SdoShapeCollection

        If _items.Count > 0 Then
            Dim item As SdoShape = Last()
            While item IsNot Nothing
                If item.Layer.Enabled AndAlso item.SearchOfVisible(hitRect) Then
                    hitShapes.Add(item)
                    If firstHitExit Then
                        Exit While
                    End If
                End If
                item = Previous(item)
            End While
        End If

        Return hitShapes
    End Function

    ''' <summary>
    ''' シェイプ算出。
    ''' 画面の最前面に近いシェイプから検索
    ''' </summary>
    ''' <param name="searchPoint">座標</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Search(ByRef searchPoint As SdoPoint) As SdoShape
        ' Default margin of 5 pixels, starting from the topmost shape.
        Return Search(searchPoint, Nothing, 5)
    End Function

    ''' <summary>
    ''' シェイプ算出。
    ''' 画面の最前面に近いシェイプから検索。
    ''' </summary>
    ''' <param name="searchPoint">座標</param>
    ''' <param name="startItem">ここで指定されたシェイプの背面を検索</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Search(ByRef searchPoint As SdoPoint, ByVal startItem As SdoShape) As SdoShape
        Return Search(searchPoint, startItem, 5)
    End Function

    ''' <summary>
    ''' シェイプ算出。
    ''' 画面の最前面に近いシェイプから検索。
    ''' </summary>
    ''' <param name="searchPoint">座標</param>
    ''' <param name="startItem">ここで指定されたシェイプの背面を検索</param>
    ''' <param name="marginPixel">マージンのピクセル数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Search(ByRef searchPoint As SdoPoint, ByVal startItem As SdoShape, ByVal marginPixel As Integer) As SdoShape
        ' Starts below startItem when given (Nothing if it is the bottom shape), else at the top.
        ' The pixel margin is converted to world units through the page's screen graphics, so page
        ' and graphics must be set.
        Dim searchShape As SdoShape = Nothing

        If _items.Count > 0 Then
            Dim item As SdoShape = Nothing
            If startItem Is Nothing Then
                item = Last()
            Else
                item = Previous(startItem)
            End If

            ' The search box is the point plus and minus the margins; margins of 0.5 around (10,
            ' 20) give (9.5, 19.5)-(10.5, 20.5).
            Dim marginX As Double = _page.ScreenGraphics.GetWorldWidth(marginPixel)
            Dim marginY As Double = _page.ScreenGraphics.GetWorldHeight(marginPixel)
            Dim searchRect As SdoRectRegion = New SdoRectRegion(searchPoint.X - marginX, _
                searchPoint.Y - marginY, searchPoint.X + marginX, searchPoint.Y + marginY)

            While item IsNot Nothing
                If item.Search(searchRect) Then
                    searchShape = item
                    Exit While
                End If
                item = Previous(item)
            End While
        End If

        Return searchShape
    End Function

    ''' <summary>
    ''' シェイプ算出。
    ''' 表示中のシェイプに限定し、画面の最前面に近いシェイプから検索。
    ''' </summary>
    ''' <param name="searchPoint">算出点</param>
    ''' <param name="startItem">ここで指定されたシェイプの背面を検索 (省略時は最前面)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SearchOfVisible(ByRef searchPoint As SdoPoint, Optional ByVal startItem As SdoShape = Nothing) As SdoShape
        ' Same walk as Search, but with a fixed 5-pixel margin and each shape's SearchOfVisible
        ' test.
        Dim searchItem As SdoShape = Nothing

        If _items.Count > 0 Then
            Dim item As SdoShape = Nothing
            If startItem Is Nothing Then
                item = Last()
            Else
                item = Previous(startItem)
            End If

            Dim marginX As Double = _page.ScreenGraphics.GetWorldWidth(5)
            Dim marginY As Double = _page.ScreenGraphics.GetWorldHeight(5)
            Dim searchRect As SdoRectRegion = New SdoRectRegion(searchPoint.X - marginX, _
                searchPoint.Y - marginY, searchPoint.X + marginX, searchPoint.Y + marginY)

            While item IsNot Nothing
                If item.SearchOfVisible(searchRect) Then
                    searchItem = item
                    Exit While
                End If
                item = Previous(item)
            End While
        End If

        Return searchItem
    End Function

    ''' <summary>
    ''' すべてのシェイプの描画。
    ''' </summary>
    ''' <param name="d">描画に使用する描画引数クラス</param>
    ''' <remarks></remarks>
    Public Sub Draw(ByVal d As SdoShapeDrawArgs)
        ' Paints forwards through the list so later shapes cover earlier ones. Background-layer
        ' shapes are left to DrawBackground, print mode also requires the layer's Printed flag,
        ' and shapes whose extent misses the optimized view area are skipped.
        If Not d.PrintMode Then
            For Each item As SdoShape In _items
                With item
                    With .Layer
                        '対象外レイヤーのシェイプは非描画
                        If Not .Background AndAlso .Visible AndAlso item.ContainsRectRegion(d.Graphics.ViewAreaOptimized) Then
                            item.Draw(d)
                        End If
                    End With
                End With
            Next
        Else
            For Each item As SdoShape In _items
                With item
                    With .Layer
                        '対象外レイヤーのシェイプは非描画
                        If Not .Background AndAlso .Visible AndAlso .Printed AndAlso item.ContainsRectRegion(d.Graphics.ViewAreaOptimized) Then
                            item.Draw(d)
                        End If
                    End With
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' 背景レイヤーに含まれるすべてのシェイプの描画。
    ''' </summary>
    ''' <param name="d">描画に使用する描画引数クラス</param>
    ''' <remarks></remarks>
    Public Sub DrawBackground(ByVal d As SdoShapeDrawArgs)
        ' Mirror of Draw restricted to background layers, so calling it before Draw puts
        ' background shapes underneath the rest.
        If Not d.PrintMode Then
            For Each item As SdoShape In _items
                With item
                    With .Layer
                        '対象外レイヤーのシェイプは非描画
                        If .Background AndAlso .Visible AndAlso item.ContainsRectRegion(d.Graphics.ViewAreaOptimized) Then
                            item.Draw(d)
                        End If
                    End With
                End With
            Next
        Else '印刷
            For Each item As SdoShape In _items
                With item
                    With .Layer
                        '対象外レイヤーのシェイプは非描画
                        If .Background AndAlso .Visible AndAlso .Printed AndAlso item.ContainsRectRegion(d.Graphics.ViewAreaOptimized) Then
                            item.Draw(d)
                        End If
                    End With
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' すべてのシェイプの機能点の描画。
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks></remarks>
    Public Sub DrawFunctionPoints(ByVal d As SdoShapeDrawArgs)
        ' Draws function points of listed shapes on visible layers, in list order, with zero
        ' offset.
        For i As Integer = 0 To _functionPointShapeKeys.Count - 1 Step 1
            Dim key As SdoShapeKeys = _functionPointShapeKeys.Item(i)
            If Me.Contains(key) Then
                Dim shape As SdoShape
                shape = Me.Item(key)
                If shape.Layer.Visible Then
                    shape.DrawFunctionPoints(d, 0, 0)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 表示中のレイヤーにある画面で見えるページリンクの機能点の描画。
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="shapeOnly"></param>
    ''' <remarks></remarks>
    Public Sub DrawPageLinkConnectPoints(ByVal d As SdoShapeDrawArgs, ByVal shapeOnly As Boolean)
        ' For each listed shape on a visible layer, finds function points flagged PageLink.
        ' Without shapeOnly each is drawn as a 5×5 magenta square outlined one pixel outside in
        ' the paper colour. With shapeOnly no squares are drawn, and a shape with a page link has
        ' its top-most ancestor and all descendants redrawn in dark grey.
        With d.Graphics
            Dim g As Graphics = .Device
            Dim pen As Pen, brush As SolidBrush
            '機能点描画
            pen = New Pen(_page.EnvironmentColors.Paper, 1)
            brush = New SolidBrush(Color.Magenta)
            ' Drawing arguments built from d with function points and fill turned off and dark
            ' grey as shape colour, used only for the shapeOnly redraw.
            Dim shapeDraw As SdoShapeDrawArgs = New SdoShapeDrawArgs(d)
            shapeDraw.FunctionPointsDraw = False
            shapeDraw.FillDraw = False
            shapeDraw.ShapeColor = Color.DarkGray

            For i As Integer = 0 To _functionPointShapeKeys.Count - 1 Step 1
                Dim key As SdoShapeKeys = _functionPointShapeKeys.Item(i)
                If Me.Contains(key) Then
                    Dim shape As SdoShape
                    shape = Me.Item(key)
                    If shape.FunctionPoints.Count > 0 AndAlso shape.Layer.Visible Then
                        Dim found As Boolean = False
                        For ii As Integer = 0 To shape.FunctionPoints.Count - 1 Step 1
                            With shape.FunctionPoints.Item(ii)
                                If .PageLink Then
                                    If Not shapeOnly Then
                                        Dim p1 As Point = d.Graphics.GetDevicePoint(.Location.X, .Location.Y)
                                        ' Left and top at p1 − 2 with size 5 centre the square on
                                        ' the point, covering p1.X − 2 to p1.X + 2.
                                        Dim r1 As Rectangle = New Rectangle(p1.X - 2, p1.Y - 2, 5, 5)
                                        g.FillRectangle(brush, r1)
                                        g.DrawRectangle(pen, r1.Left - 1, r1.Top - 1, r1.Width + 1, r1.Height + 1)
                                    End If
                                    found = True
                                End If
                            End With
                        Next
                        If shapeOnly Then
                            If found Then
                                Dim shapeTop As SdoShape = shape.TopMost
                                shapeTop.Draw(shapeDraw)
                                If shapeTop.ChildShapeKeys.Count <> 0 Then
                                    Dim shapeChildren As SdoShapeCollection = shapeTop.GetAllChildShapes()
                                    For Each shapeChild As SdoShape In shapeChildren
                                        shapeChild.Draw(shapeDraw)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Pen and brush are created per call and disposed after the loop.
            pen.Dispose()
            brush.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' シェイプの移動中描画
    ''' </summary>
    ''' <param name="d">(この引数変更されます)</param>
    ''' <param name="offsetX">X方向のシフト座標</param>
    ''' <param name="offsetY">Y方向のシフト座標</param>
    ''' <remarks></remarks>
    Public Sub DrawMoving(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' Draws the moving outline once per tree: a shape is drawn when it has no parent key, or
        ' when neither its parent nor its top-most ancestor is in this collection, so descendants
        ' of a listed root are not drawn here.
        For Each item As SdoShape In _items
            Dim topmost As Boolean = False
            With item
                If .ParentShapeKey = SdoShapeKeys.None Then
                    topmost = True
                Else
                    If Not _items.Contains(.ParentShape) AndAlso Not _items.Contains(.TopMost) Then
                        topmost = True
                    End If
                End If
                If topmost Then
                    .DrawMoving(d, offsetX, offsetY)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' すべてのシェイプのリフレッシュ。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshAll()
        For Each item As SdoShape In _items
            With item
                .Refresh()
            End With
        Next
    End Sub

    ''' <summary>
    ''' すべてのテキストシェイプのリフレッシュ。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshAllText()
        For Each item As SdoShape In _items
            With item
                If .ShapeType = SdoShapeTypes.テキスト Then
                    .Refresh()
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' 選択中のシェイプのレイヤーが参照されなくなった場合、選択クラスよりシェイプ削除。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshSelectionByLayerChanged()
        ' Shapes are collected first and removed afterwards so the selection is not changed while
        ' it is being enumerated; only shapes of this collection whose layer no longer allows
        ' editing are dropped.
        Dim removeShapes As List(Of SdoShape) = New List(Of SdoShape)
        For Each shape As SdoShape In Selection
            If Me.Contains(shape) AndAlso Not shape.Layer.CanEdit Then
                removeShapes.Add(shape)
            End If
        Next
        For Each shape As SdoShape In removeShapes
            Selection.Remove(shape)
        Next
    End Sub

    ''' <summary>
    ''' 指定シェイプのレイヤー設定。
    ''' 子シェイプも設定される。
    ''' </summary>
    ''' <param name="item">対象となるシェイプ</param>
    ''' <param name="layerKey">設定するレイヤーキー</param>
    ''' <remarks></remarks>
    Public Sub SetLayerKey(ByVal item As SdoShape, ByVal layerKey As Integer)
        ' Applies the layer key to item and recursively to every descendant by ChildShapeKeys;
        ' each child key must exist here, since the indexer throws otherwise.
        With item
            .LayerKey = layerKey
            For Each itemKey As SdoShapeKeys In .ChildShapeKeys
                SetLayerKey(Me.Item(itemKey), layerKey)
            Next
        End With
    End Sub

#End Region

#Region "Shape Tools"

#Region "距離取得"

    ''' <summary>
    ''' 移動ピクセル数から縮尺距離の長さを算出。
    ''' </summary>
    ''' <param name="Length">1020</param>
    ''' <param name="ScaleSize">10</param>
    ''' <returns>移動ピクセル数の無縮尺での大きさを返す　102 </returns>
    ''' <remarks></remarks>
    Public Function GetLengthToScaleLength(ByVal Length As Double, ByVal ScaleSize As Double) As Double
        ' Divides by the scale: 250 at scale 5 gives 50. A zero scale gives infinity, or NaN for
        ' 0/0, rather than an exception, as with any Double division.
        Dim Result As Double = Length / ScaleSize
        Return Result
    End Function

    ''' <summary>
    ''' 無縮尺の距離を縮尺の距離（ピクセル数）に変換
    ''' </summary>
    ''' <param name="ScaleLength"></param>
    ''' <param name="ScaleSize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScaleLengthToLength(ByVal ScaleLength As Double, ByVal ScaleSize As Double) As Double
        ' Inverse of GetLengthToScaleLength: 50 at scale 5 gives 250.
        Dim Result As Double = ScaleLength * ScaleSize
        Return Result
    End Function

    ''' <summary>
    ''' Moves and refreshes only shapes without a parent key; shapes that have a parent are not
    ''' moved by this loop.
    ''' </summary>
    Public Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double)
        For Each item As SdoShape In _items
            With item
                '親項目無し
                If .ParentShapeKey = SdoShapeKeys.None Then
                    .MoveOffset(offsetX, offsetY)
                    .Refresh()
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' 引数として渡されたシェイプキーに属する、わすべての機能点コレクションクラスインスタンスを取得する。
    ''' </summary>
    ''' <param name="key">機能点コレクションクラスインスタンスを取得するシェイプキー</param>
    ''' <returns>取得した機能点コレクションクラスインスタンス参照値</returns>
    ''' <remarks></remarks>
    Public Function GetFunctionPoints(ByVal key As SdoShapeKeys) As SdoFunctionPoints
        ' Gathers the shape's own function points, then those of each child, recursively and
        ' depth-first; the key and every descendant key must exist.
        Dim functionPoints As SdoFunctionPoints = New SdoFunctionPoints(0)
        functionPoints.Import(Me.Item(key).FunctionPoints)

        For Each childKey As SdoShapeKeys In Me.Item(key).ChildShapeKeys
            Dim points As SdoFunctionPoints = Me.GetFunctionPoints(childKey)
            functionPoints.Add(points)
        Next
        Return functionPoints
    End Function

    ''' <summary>
    ''' 引数として渡されたシェイプキーの位置を決定する座標を取得する。
    ''' </summary>
    ''' <param name="key">座標取得を行うシェイプキー</param>
    ''' <returns>取得した座標</returns>
    ''' <remarks></remarks>
    Public Function GetLocationPoint(ByVal key As SdoShapeKeys) As SdoPoint
        ' Returns the first LocationPoint-type function point of the shape and its descendants; if
        ' there is none, the centre of the shape's RectRegion, so box (0,0)-(10,4) gives (5,2).
        Dim newPoint As SdoPoint = New SdoPoint
        Dim functionPoints As SdoFunctionPoints
        Dim i As Integer

        functionPoints = Me.GetFunctionPoints(key)
        For i = 0 To functionPoints.Count - 1
            If functionPoints.Item(i).Type = SdoFunctionPointTypes.LocationPoint Then
                newPoint = functionPoints.Item(i).Location
                Exit For
            End If
        Next
        ' After Exit For, i is below Count; only a completed loop leaves i equal to Count, which
        ' means no location point exists.
        If i >= functionPoints.Count Then
            With Me.Item(key)
                newPoint.X = (.RectRegion.X1 + .RectRegion.X2) / 2
                newPoint.Y = (.RectRegion.Y1 + .RectRegion.Y2) / 2
            End With
        End If
        Return newPoint
    End Function

#End Region

    ''' <summary>
    ''' さまざまな寸法で使用するための追跡辺の算出
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllRangeRect() As SdoRectRegion
        Return Me.GetAllRangeRect(False)
    End Function

    ''' <summary>
    ''' さまざまな寸法で使用するための追跡辺の算出
    ''' </summary>
    ''' <param name="lineWithInclude"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllRangeRect(ByVal lineWithInclude As Boolean) As SdoRectRegion
        ' An empty collection returns the zero rectangle (0,0)-(0,0); otherwise the union of every
        ' shape's RectRegion, optimized at the end.
        Dim rect As SdoRectRegion = New SdoRectRegion(0, 0, 0, 0)
        Dim shapeRect As SdoRectRegion
        Dim lineWidth As Double

        '名取得中のシェイプ未設定
        If _items.Count > 0 Then
            rect.InitMaxMin()
            For Each item As SdoShape In _items
                With item
                    shapeRect = New SdoRectRegion(.RectRegion)
                    ' With lineWithInclude, shapes with a line colour and non-zero width grow by
                    ' half the width on each side; width 2 turns (0,0)-(10,10) into
                    ' (−1,−1)-(11,11).
                    If lineWithInclude AndAlso (Not item.LineColor.IsEmpty AndAlso item.LineWidth <> 0) Then
                        lineWidth = item.LineWidth / 2
                        shapeRect.X1 -= lineWidth
                        shapeRect.Y1 -= lineWidth
                        shapeRect.X2 += lineWidth
                        shapeRect.Y2 += lineWidth
                    End If
                    '四角に含まれてしまう場合用
                    If shapeRect.X1 < rect.X1 Then
                        rect.X1 = shapeRect.X1
                    End If
                    If shapeRect.Y1 < rect.Y1 Then
                        rect.Y1 = shapeRect.Y1
                    End If
                    If shapeRect.X2 > rect.X2 Then
                        rect.X2 = shapeRect.X2
                    End If
                    If shapeRect.Y2 > rect.Y2 Then
                        rect.Y2 = shapeRect.Y2
                    End If
                End With
            Next
            rect.Optimize()
        End If
        Return rect
    End Function

    ''' <summary>
    ''' 最下位に在るシェイプの取得。
    ''' </summary>
    ''' <param name="shapeType">取得するシェイプタイプ</param>
    ''' <returns>シェイプが無い場合は nothing を返す</returns>
    ''' <remarks></remarks>
    Public Function GetBottomMostDrawShape(ByVal shapeType As SdoShapeTypes) As SdoShape
        Return Me.GetBottomMostDrawShape(shapeType, Nothing)
    End Function

    ''' <summary>
    ''' 最下位に在るシェイプの取得。
    ''' </summary>
    ''' <param name="shapeType">取得するシェイプタイプ</param>
    ''' <param name="excludeShapes">除外シェイプ。無い場合は Nothing。</param>
    ''' <returns>シェイプが無い場合は nothing を返す</returns>
    ''' <remarks></remarks>
    Public Function GetBottomMostDrawShape(ByVal shapeType As SdoShapeTypes, ByVal excludeShapes As SdoShapeCollection) As SdoShape
        ' Scans from the bottom and returns the first shape of the type not in excludeShapes.
        Dim shape As SdoShape = Nothing

        For Each item As SdoShape In _items
            If excludeShapes Is Nothing OrElse excludeShapes.Contains(item) = False Then
                If item.ShapeType = shapeType Then
                    shape = item
                    Exit For
                End If
            End If
        Next
        Return shape
    End Function

    ''' <summary>
    ''' 最上位に在るシェイプの取得。
    ''' </summary>
    ''' <param name="shapeType">取得するシェイプタイプ</param>
    ''' <returns>シェイプが無い場合は nothing を返す</returns>
    ''' <remarks></remarks>
    Public Function GetTopMostDrawShape(ByVal shapeType As SdoShapeTypes) As SdoShape
        Return Me.GetTopMostDrawShape(shapeType, Nothing)
    End Function

    ''' <summary>
    ''' 最上位に在るシェイプの取得。
    ''' </summary>
    ''' <param name="shapeType">取得するシェイプタイプ</param>
    ''' <param name="excludeShapes">除外シェイプ。無い場合は Nothing。</param>
    ''' <returns>シェイプが無い場合は nothing を返す</returns>
    ''' <remarks></remarks>
    Public Function GetTopMostDrawShape(ByVal shapeType As SdoShapeTypes, ByVal excludeShapes As SdoShapeCollection) As SdoShape
        ' Scans from the top down; the counterpart of GetBottomMostDrawShape.
        Dim shape As SdoShape = Nothing
        Dim node As LinkedListNode(Of SdoShape) = Nothing

        node = _items.Last
        While node IsNot Nothing
            Dim item As SdoShape = node.Value
            If excludeShapes Is Nothing OrElse excludeShapes.Contains(item) = False Then
                If item.ShapeType = shapeType Then
                    shape = item
                    Exit While
                End If
            End If
            node = node.Previous
        End While

        Return shape
    End Function

    ''' <summary>
    ''' 指定された範囲に含まれ、表示されているシェイプ群に対しての子から親に直接属する シェイプの取得。
    ''' </summary>
    ''' <param name="rectRegion">検索範囲</param>
    ''' <returns>取得したシェイプコレクション参照値</returns>
    ''' <remarks></remarks>
    Public Function GetRectInVisibleShapes(ByRef rectRegion As SdoRectRegion) As SdoShapeCollection
        ' Tests every shape, bottom first, with SearchOfVisible; the result keeps bottom-to-top
        ' order.
        Dim shapeCollection As SdoShapeCollection = New SdoShapeCollection()
        For Each item As SdoShape In _items
            If item.SearchOfVisible(rectRegion) Then
                shapeCollection.Add(item)
            End If
        Next
        Return shapeCollection
    End Function

    ''' <summary>
    ''' シェイプコレクションのインポート 追加。
    ''' </summary>
    ''' <param name="sourceCollection"></param>
    ''' <remarks></remarks>
    Public Overridable Sub Import(ByVal sourceCollection As SdoShapes)
        ' Replaces this collection's content: each source shape is recreated with the same type,
        ' key and layer key, so keys read from the source stay valid here, and appending keeps the
        ' source order. Key lists are imported after all shapes exist, and everything is refreshed
        ' at the end.
        Me.Clear()
        With sourceCollection
            _disposed = ._disposed
            For Each item As SdoShape In ._items
                With item
                    Dim newShape As SdoShape
                    newShape = Me.Add(.ShapeType, .Key, .LayerKey)
                    'インポート
                    newShape.Import(item, False)
                End With
            Next
            _startingPointShapeKeys.Import(._startingPointShapeKeys)

            _functionPointShapeKeys.Import(._functionPointShapeKeys)
        End With
        Me.RefreshAll()
    End Sub

#End Region

#Region "[XML]"

    ''' <summary>
    ''' XML入力。
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Public Overridable Sub LoadXml(ByVal parent As XmlElement)
        Me.LoadXml(parent, Nothing)
    End Sub

    ''' <summary>
    ''' XML入力。
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="provider"></param>
    ''' <remarks></remarks>
    Public Overridable Sub LoadXml(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
        ' Clears first, resetting the key counter; each Add(XmlElement) then restores its saved
        ' key and moves the counter past it.
        Me.Clear()
        ' Only element children are read; text, comment and CDATA nodes are skipped.
        For Each childNode As XmlNode In parent.ChildNodes
            If TypeOf childNode Is XmlElement Then Me.Add(DirectCast(childNode, XmlElement), provider)
        Next
        ' Every shape is refreshed once more after all of them have been loaded.
        Me.RefreshAll()
    End Sub

    ''' <summary>
    ''' XML出力。
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Public Overridable Sub AppendXml(ByVal parent As XmlElement)
        ' Writes one Item element per shape, bottom first; LoadXml appends in document order, so
        ' drawing order survives a save and load.
        For Each item As SdoShape In Me
            Dim field1 As XmlElement
            field1 = XmlTools.AppendElement(parent, "Item")
            item.AppendXml(field1)
        Next
    End Sub

#End Region

#Region "[Region Work]"

    ''' <summary>
    ''' A segment used in region tracing: two endpoints plus a used flag per endpoint. In both
    ''' indexers any index other than 0 means endpoint 1.
    ''' </summary>
    Protected Structure RegionWorkLineType

        Private _point0 As SdoPoint
        Private _point1 As SdoPoint
        Private _invalid0 As Boolean
        Private _invalid1 As Boolean

        Default Public Property Point(ByVal Index As Integer) As SdoPoint
            Get
                Select Case Index
                    Case 0 : Return _point0
                    Case Else : Return _point1
                End Select
            End Get
            Set(ByVal value As SdoPoint)
                Select Case Index
                    Case 0 : _point0 = value
                    Case Else : _point1 = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Marks an endpoint that FindRegionVertexes has already walked through.
        ''' </summary>
        Public Property Invalid(ByVal Index As Integer) As Boolean
            Get
                Select Case Index
                    Case 0 : Return _invalid0
                    Case Else : Return _invalid1
                End Select
            End Get
            Set(ByVal value As Boolean)
                Select Case Index
                    Case 0 : _invalid0 = value
                    Case Else : _invalid1 = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Builds a key from both rounded endpoints with the smaller string first, so a segment and
        ''' its reverse give the same key and segments whose endpoints round alike collapse into
        ''' one.
        ''' </summary>
        Public Function GetPointKey() As String
            Dim p0, p1 As String, result As String = Nothing
            p0 = SdoPoint.GetRoundPoint(_point0).ToString
            p1 = SdoPoint.GetRoundPoint(_point1).ToString
            If p0 <= p1 Then
                result = p0 & ":" & p1
            Else
                result = p1 & ":" & p0
            End If
            Return result
        End Function

    End Structure

    ''' <summary>
    ''' Refers to one endpoint: the segment's index in the work array and which end, 0 or 1.
    ''' </summary>
    Protected Structure RegionSortLineIndexType
        Public LineIndex As Integer
        Public PointIndex As Integer
    End Structure

#End Region

End Class
