' Implements the shared behaviour of every drawing object. Its geometry is a pin with a pin type,
' a size, an angle, vertices, child rings, a center and a radius, and it also holds drawing
' attributes and lock flags; drawing, hit and snap searches, rotation, mirroring, moving, scaling,
' edit handles and XML and binary round trips are all built on that data. Shapes refer to parents,
' children and layers only by key, so nearly every operation resolves them through the owning
' SdoShapes collection, which therefore has to be set. Subclasses supply the type, the dimension,
' RefreshBefore and the handle-drag preview. Refresh runs RefreshBefore, rotates the work
' coordinates about the pin, and then rebuilds the bounding rectangle, the owner's key lists and
' the edit handles, in that order. Transforms visit the children before the shape itself and
' refresh each child, but they leave the shape's own work coordinates as they are.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
Imports Belsara.DrawingObjects.Utilitys

''' <summary>図面オブジェクトを実装する基底クラス。</summary>
<Serializable()> _
Public MustInherit Class SdoShape
    Implements IDisposable

#Region "メンバー"
    ''' <summary>図面オブジェクトトの種類を識別する種別コードの配列。</summary>
    <NonSerialized()> _
    Public Shared ReadOnly ShapeTypeItems As New SdoShapeTypeItems

    ''' <summary>インスタンスがすでに破棄されているかどうかを表す値。</summary>
    <NonSerialized()> Protected _disposed As Boolean
    ''' <summary>図面オブジェクト群オブジェクト。</summary>
    <NonSerialized()> Protected _ownerCollection As SdoShapes

    ''' <summary>図面オブジェクトコード。</summary>
    Public ReadOnly Key As SdoShapeKeys
    ''' <summary>属するレイヤー番号。</summary>
    Public LayerKey As Integer
    ''' <summary>親図面オブジェクトコード。</summary>
    Protected _parentShapeKey As SdoShapeKeys
    ''' <summary>子図面オブジェクトコードの一覧。</summary>
    Public ChildShapeKeys As SdoShapeKeyCollection
    ''' <summary>配置基準点。</summary>
    ''' <remarks>グループの場合は必ず原点とする。</remarks>
    Protected _pin As SdoPoint
    ''' <summary>配置方法。</summary>
    Protected _pinType As SdoShapePinTypes
    ''' <summary>頂点座標配列。</summary>
    Public Vertexes As SdoPoints
    ''' <summary>頂点の角タイプ。</summary>
    Public VertexCornerType As SdoVertexCornerTypes
    ''' <summary>頂点の角の半径。</summary>
    Public VertexCornerRadius As Single
    ''' <summary>図面オブジェクト子要素頂点座標配列。</summary>
    Public VertexesChilds() As SdoPoints
    ''' <summary>図面オブジェクト子要素頂点座標配列の有効インデックス+1の数。</summary>
    ''' <remarks>VertexesChilds配列には使用していなくても値の入るインデックスも存在する。</remarks>
    Public VertexesChildCount As Integer
    ''' <summary>床線。</summary>
    Public FloorLine As Double
    ''' <summary>幅。</summary>
    Public Width As Double
    ''' <summary>高さ。</summary>
    Public Height As Double
    ''' <summary>円中心点。</summary>
    Public Center As SdoPoint
    ''' <summary>円半径。</summary>
    Public Radius As Double
    ''' <summary>現在の回転角度（度）。</summary>
    Protected _angle As Double
    ''' <summary>現在の回転角度（ラジアン）。</summary>
    Protected _angleRadians As Double
    ''' <summary>閉じている否か。</summary>
    Public Closed As Boolean
    ''' <summary>機能点の配列。</summary>
    Public FunctionPoints As SdoFunctionPoints

    ''' <summary>線色。</summary>
    Public LineColor As Color
    ''' <summary>線種。</summary>
    Public LineStyle As DashStyle
    ''' <summary>線幅。</summary>
    Public LineWidth As Single
    ''' <summary>塗り潰し色。</summary>
    Public FillColor As Color
    ''' <summary>塗り潰し種別。</summary>
    Public FillType As SdoFillTypes
    ''' <summary>塗り潰しハッチングスタイル。</summary>
    Public FillHatchStyle As HatchStyle
    ''' <summary>寸法変更ロック。</summary>
    Public SizeLocked As Boolean
    ''' <summary>移動ロック。</summary>
    Public MoveLocked As Boolean
    ''' <summary>グループ化ロック。</summary>
    Public GroupLocked As Boolean
    ''' <summary>設定されたロック種類を親の影響下から外すかを表す値。</summary>
    Public ParentAsync As Boolean
    ''' <summary>スナップしない点の。</summary>
    Public NonSnapFlags As SdoShapeNonSnapFlags
    ''' <summary>アプリケーションが使用できるオブジェクト変数。</summary>
    Public Tag As Object

    ''' <summary>図形オブジェクトの矩形物理（ワールド）座標。（上: 大きな値、下: 小さな値）</summary>
    ''' <remarks>線などはy2 &lt; y1の状態だがこれは物理座標になる。論理座標はy1 &lt; y2</remarks>
    <NonSerialized()> _
    Public RectRegion As SdoRectRegion
    ''' <summary>最も外側にある物理（ワールド）座標の配列。</summary>
    <NonSerialized()> _
    Public WorkDatas As SdoPoints
    ''' <summary>子座標庭列の配列。</summary>
    <NonSerialized()> _
    Public WorkDataChilds() As SdoPoints
    ''' <summary>子座標庭列の配列の有効要素数。</summary>
    <NonSerialized()> _
    Public WorkDataChildCount As Integer
    ''' <summary>編集ハンドル配列。</summary>
    <NonSerialized()> _
    Protected _editHandles As SdoShapeEditHandles

#End Region 'メンバー

#Region "コンストラクタ"

    ''' <summary>図面オブジェクトを作成する。</summary>
    ''' <param name="ownerCollection">所属する図面オブジェクト群（Nothing可）。</param>
    ''' <param name="key">図面オブジェクトコード。</param>
    ''' <param name="layerKey">レイヤー番号。-1 なら非表示レイヤーでない最初のレイヤー。</param>
    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        ' Picks the layer first and then gives every collection field an empty instance, so later
        ' code can add to Vertexes, ChildShapeKeys, WorkDatas or FunctionPoints without null
        ' checks. The pin, RectRegion and the edit handle list stay at their defaults here; the
        ' edit handle list stays Nothing until CreateEditHandles runs.
        MyBase.New()
        Me.Key = key
        Me._ownerCollection = ownerCollection
        ' When the caller passes SdoLayers.NoneKey, the shape goes on the first layer in the
        ' owner's layer list whose Visible is set. With no owner, no layer list or no visible
        ' layer, it falls back to SdoLayers.GeneralKey. Any other value is stored exactly as
        ' given, without checking that such a layer exists.
        If layerKey = SdoLayers.NoneKey Then
            layerKey = SdoLayers.GeneralKey
            If ownerCollection IsNot Nothing AndAlso ownerCollection.Layers IsNot Nothing Then
                For Each layer As SdoLayer In ownerCollection.Layers
                    If layer.Visible Then
                        layerKey = layer.Key
                        ' Leaving at the first match keeps the earliest visible layer in
                        ' enumeration order, not the last one, so adding visible layers later in
                        ' the list does not change where new shapes land.
                        Exit For
                    End If
                Next
            End If
        End If
        Me.LayerKey = layerKey
        ' A new shape starts as a root: its parent key is None and its child key list is empty. It
        ' joins a hierarchy only through the ParentShape setter, ParentShapeKey, Import or
        ' LoadXml.
        Me._parentShapeKey = SdoShapeKeys.None
        Me.ChildShapeKeys = New SdoShapeKeyCollection
        ' The default pin type is LeftBottom, so a 2D shape's pin starts out as the unrotated
        ' lower-left corner of its box (see GetLeftBottomPoint and GetPinOffset).
        Me._pinType = SdoShapePinTypes.LeftBottom
        Me.Vertexes = New SdoPoints
        ' The child ring arrays start with length zero and their counts at zero, so every loop
        ' bounded by VertexesChildCount or WorkDataChildCount does nothing until rings are added.
        Me.VertexesChilds = New SdoPoints() {}
        Me.WorkDatas = New SdoPoints
        Me.WorkDataChilds = New SdoPoints() {}
        Me.FunctionPoints = New SdoFunctionPoints(0)
        Me.LineColor = Color.Black
        Me.LineStyle = DashStyle.Solid
        ' A LineWidth of 0 makes CreateDrawPen build a pen of the Pen constructor's default width,
        ' whatever LineWidthDraw says.
        Me.LineWidth = 0
        ' An Empty fill color makes Draw skip filling and makes SearchOfVisible treat the shape as
        ' outline-only, even when Closed is set.
        Me.FillColor = Color.Empty
        Me.FillType = SdoFillTypes.Solid
        Me.FillHatchStyle = HatchStyle.Horizontal
    End Sub

#End Region 'コンストラクタ

#Region "プロパティ"

    ''' <summary>図面オブジェクトの種類。</summary>
    Public MustOverride ReadOnly Property ShapeType() As SdoShapeTypes

    ''' <summary>この図面オブジェクトの次元数を取得する。</summary>
    Public MustOverride ReadOnly Property ShapeDimension() As SdoShapeDimensions

#End Region 'プロパティ

#Region "基底クラスメソッドのオーバーライド"

    ''' <summary>移動編集ハンドルをドラッグしているときのチップを描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="editHandle">移動の編集ハンドル。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Public MustOverride Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                                 ByRef editHandle As SdoShapeEditHandle, _
                                                 ByVal offsetX As Double, ByVal offsetY As Double)

    ''' <summary>図面オブジェクトの内容を更新する前処理。</summary>
    Protected MustOverride Sub RefreshBefore()

#End Region '基底クラスメソッドのオーバーライド

#Region "IDisposable"

    ''' <summary>リソースを解放する。</summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' このオブジェクトを解放する。
        Me.Dispose(True)
        ' GC にこのオブジェクトへのファイナライザを呼び出さないように要求し、パフォーマンスを向上させる。
        System.GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>リソースを解放する。</summary>
    ''' <param name="disposing">すべてのリソース（マネージとアンマネージ）を解放する場合 true。false の場合、アンマネージリソースだけを解放する。</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The _disposed flag turns repeated calls into no-ops. Only references are dropped here;
        ' nothing is disposed in turn, and the disposing argument is not read, so overrides that
        ' own drawing resources release them themselves before or after calling this base. Once
        ' the owner reference is Nothing, every property and method that reads through it can no
        ' longer resolve layers, parents or children.
        If Not _disposed Then
            ' アプリケーションが使用できるオブジェクト変数を開放する。
            Me.Tag = Nothing
            ' 編集ハンドル配列を解放する。
            _editHandles = Nothing
            ' 図面オブジェクト群オブジェクト。は解放し親オブジェクトの参照を無くす。
            _ownerCollection = Nothing
            ' すでに破棄されたものとする。
            _disposed = True
        End If
    End Sub ' Dispose

#End Region 'IDisposable

#Region "基本クラスで定義したプロパティ"

    ''' <summary>図面オブジェクト群オブジェクト。</summary>
    Public Overridable ReadOnly Property OwnerCollection() As SdoShapes
        Get
            ' Returns Nothing for a shape built without an owner, for a DeepClone copy and after
            ' Dispose. Root, Page, Layers, Layer and Selection below read through this reference
            ' without checking it.
            Return _ownerCollection
        End Get
    End Property
    ''' <summary>図面オブジェクトの親図面オブジェクトコード。</summary>
    ''' <remarks>WriteはSetParentShapeを使用するプロパティ。</remarks>
    Public Property ParentShapeKey() As SdoShapeKeys
        Get
            ' The raw parent key; None marks a root. TopParent, TopMost, IsGroup and AbsoluteAngle
            ' walk the parent chain by repeatedly resolving this key in the owner collection.
            Return _parentShapeKey
        End Get
        Set(ByVal value As SdoShapeKeys)
            ' Setting the key here only stores it. Unlike the ParentShape setter, neither parent's
            ' ChildShapeKeys list is updated, so the two sides of the relationship stay consistent
            ' only if the caller maintains the child lists separately.
            _parentShapeKey = value
        End Set
    End Property
    ''' <summary>図面オブジェクトの親図面オブジェクト。</summary>
    Public Property ParentShape() As SdoShape
        Get
            ' Resolves the stored key through the owner collection on every read; a key of None
            ' yields Nothing rather than a lookup.
            If Me._parentShapeKey <> SdoShapeKeys.None Then
                Return Me._ownerCollection.Item(Me._parentShapeKey)
            End If
            Return Nothing
        End Get
        Set(ByVal value As SdoShape)
            ' A Nothing value always runs the update, even when the shape already has no parent,
            ' while a shape whose key equals the current parent key is ignored. The old parent
            ' must be read before the key is overwritten, because the ParentShape getter resolves
            ' the stored key.
            If value Is Nothing OrElse value.Key <> Me._parentShapeKey Then
                Dim oldParentShape As SdoShape = Me.ParentShape
                Me._parentShapeKey = If(value Is Nothing, SdoShapeKeys.None, value.Key)
                ' SetParentShape takes this key off the old parent's child list and adds it to the
                ' new one, refreshing each parent it changes, so the child lists match the new
                ' key.
                Me.SetParentShape(oldParentShape, value)
            End If
        End Set
    End Property
    ''' <summary>属する図面オブジェクト群オブジェクト。</summary>
    Protected Overridable ReadOnly Property Root() As SdoRoot
        Get
            ' Resolved through the owner collection each time; nothing is cached on the shape.
            Return Me._ownerCollection.Root
        End Get
    End Property
    ''' <summary>属する図面ページオブジェクト。</summary>
    Protected Overridable ReadOnly Property Page() As SdoPage
        Get
            ' The page gives access to the screen graphics, which the snap searches use to turn
            ' pixel tolerances into world units, and to the scroll helpers used by EnsureVisible
            ' and CenterVisible.
            Return Me._ownerCollection.Page
        End Get
    End Property
    ''' <summary>属するレイヤー群オブジェクト。</summary>
    Protected Overridable ReadOnly Property Layers() As SdoLayers
        Get
            ' Returns the owner's layer collection; DrawFunctionPoints checks it for Nothing
            ' before use, while the Layer property does not.
            Return Me._ownerCollection.Layers
        End Get
    End Property
    ''' <summary>属するレイヤーオブジェクト。</summary>
    Public Overridable ReadOnly Property Layer() As SdoLayer
        Get
            ' Looks the layer up by LayerKey on every access. Drawing colors, function point
            ' visibility, visibility in SearchOfVisible and the searchability checks of every
            ' search method all depend on this lookup.
            Return Me._ownerCollection.Layers.Item(Me.LayerKey)
        End Get
    End Property
    ''' <summary>属するページの選択図面オブジェクト群。</summary>
    Protected Overridable ReadOnly Property Selection() As SdoShapeSelection
        Get
            ' Shared selection of the owner; SelectSub adds shapes to it.
            Return Me._ownerCollection.Selection
        End Get
    End Property
    ''' <summary>編集ハンドル配列</summary>
    ''' <remarks>基本クラスではコンストラクタで初期化しないため読み込み専用であるがサブクラスでは書込み可能で管理する。</remarks>
    Public Overridable ReadOnly Property EditHandles() As SdoShapeEditHandles
        Get
            ' Stays Nothing until CreateEditHandles first runs, which RefreshAfter calls. The arc
            ' branches of SearchPointMiddle and SearchLineMiddle read the handle at index 2, and
            ' MoveHandleOffset reads the first three handles for arcs.
            Return Me._editHandles
        End Get
    End Property
    ''' <summary>種類情報。</summary>
    Public Overridable ReadOnly Property ShapeTypeItem() As SdoShapeTypeItem
        Get
            ' Looked up by ShapeType in the shared table on every access.
            Return ShapeTypeItems.Item(Me.ShapeType)
        End Get
    End Property
    ''' <summary>配置基準点。</summary>
    ''' <remarks>変更すると図面オブジェクトを移動する。</remarks>
    Public Overridable Property Pin() As SdoPoint
        Get
            ' Returns the stored pin. For 2D shapes it is the anchor that Width, Height, PinType
            ' and the angle are measured from; for other shapes it is moved and rotated along with
            ' the vertices.
            Return Me._pin
        End Get
        Set(ByVal value As SdoPoint)
            ' Moving the pin moves the whole shape by the difference through MoveOffset. For
            ' example, changing the pin from (10, 10) to (15, 12) moves the geometry, the children
            ' and the function points by (5, 2). Equal coordinates skip the move entirely.
            If value.X <> Me._pin.X OrElse value.Y <> Me._pin.Y Then
                Me.MoveOffset(value.X - Me._pin.X, value.Y - Me._pin.Y)
                ' For 2D shapes and regions, MoveOffset has already shifted _pin by the same
                ' difference; other shapes do not move their pin there, so the value is stored
                ' explicitly afterwards in every case.
                Me._pin = value
            End If
        End Set
    End Property
    ''' <summary>配置基準点（図面オブジェクトを移動せずに直接設定する）。</summary>
    Public Overridable Property PinDirect() As SdoPoint
        Get
            ' Same stored value as Pin; only the setters differ.
            Return Me._pin
        End Get
        Set(ByVal value As SdoPoint)
            ' Stores the pin without touching the vertices, the children or the function points,
            ' so the reference point changes while the geometry keeps its coordinates. For a 2D
            ' shape this does shift its box, because the box is derived from the pin.
            Me._pin = value
        End Set
    End Property
    ''' <summary>配置方法。</summary>
    ''' <remarks>設定しても配置基準点は動かさない（動かすのは SetPinAndPinType）。</remarks>
    Public Overridable Property PinType() As SdoShapePinTypes
        Get
            ' Returns the stored pin type; GetPinOffset, GetLeftBottomPoint and the rectangle
            ' handle code all branch on it.
            Return Me._pinType
        End Get
        Set(ByVal value As SdoShapePinTypes)
            ' Changing only the pin type reinterprets the same pin as a different anchor, so a 2D
            ' box shifts. For example, going from LeftBottom to CenterMiddle with the pin
            ' unchanged moves GetLeftBottomPoint by half the width and half the height.
            Me._pinType = value
        End Set
    End Property
    ''' <summary>回転角度（度）。</summary>
    Public Overridable Property Angle() As Double
        Get
            ' Angle in degrees as last stored; _angleRadians is kept in step by the setter,
            ' RotationRelative, the mirroring methods, Import and LoadXml.
            Return Me._angle
        End Get
        Set(ByVal value As Double)
            ' Normalises the requested degrees, then rotates by the difference about the pin after
            ' converting it to radians; for example, going from 30° to 120° rotates by π/2. A
            ' value equal to the current angle does nothing.
            If value <> Me._angle Then
                Dim newAngle As Double = SdoMath.RepairDegrees(value)
                Me.RotationRelative(Me._pin, SdoMath.Radians(newAngle - Me._angle))
                ' RotationRelative has already advanced a 2D angle unless ParentAsync is set or
                ' the box has zero size; this assignment makes the stored angle exactly the
                ' normalised request in all those cases. For 0D and 1D shapes the rotation ends up
                ' in the points, and the angle fields are left unchanged.
                If Me.ShapeDimension = SdoShapeDimensions.次元2 Then
                    Me._angle = newAngle
                    Me._angleRadians = SdoMath.Radians(newAngle)
                End If
            End If
        End Set
    End Property
    ''' <summary>親図面オブジェクトの回転角度を含めた回転角度（度）。</summary>
    Public Overridable ReadOnly Property AbsoluteAngle() As Double
        Get
            ' Adds each ancestor's own _angle, walking the parent chain through the owner
            ' collection, and normalises only once at the end. For example, 30° under a 350°
            ' parent sums to 380 before RepairDegrees is applied. ParentAsync is not consulted, so
            ' detached children still add their ancestors' angles.
            Dim ret As Double
            Dim parentKey As SdoShapeKeys = Me._parentShapeKey
            ret = Me._angle
            Do While parentKey <> SdoShapeKeys.None
                ret += Me._ownerCollection.Item(parentKey)._angle
                parentKey = Me._ownerCollection.Item(parentKey)._parentShapeKey
            Loop
            ret = SdoMath.RepairDegrees(ret)
            Return ret
        End Get
    End Property
    ''' <summary>円弧の開始角度（ラジアン）。</summary>
    Public Overridable Property ArcStartAngle() As Double
        Get
            ' Angle in radians from Center to vertex 0. Any shape that is not an arc, and an arc
            ' that has no vertex yet, reads 0.
            Dim ret As Double = 0
            With Me
                If .ShapeType = SdoShapeTypes.円弧 AndAlso .Vertexes.Count >= 1 Then
                    ret = SdoTools.GetLineAngle(.Center, .Vertexes.Item(0))
                End If
            End With
            Return ret
        End Get
        Set(ByVal value As Double)
            With Me
                If .ShapeType = SdoShapeTypes.円弧 AndAlso .Vertexes.Count >= 1 Then
                    ' Moves vertex 0 onto the circle of the current Center and Radius at the given
                    ' angle. The end vertex, the work coordinates and the handles are not rebuilt
                    ' here.
                    .Vertexes.Item(0) = SdoTools.GetCircleOnPoint(.Center, .Radius, value)
                End If
            End With
        End Set
    End Property
    ''' <summary>円弧の終了角度（ラジアン）。</summary>
    Public Overridable Property ArcEndAngle() As Double
        Get
            ' Same as ArcStartAngle, but measured to vertex 1, so at least two vertices are
            ' required before anything other than 0 is returned.
            Dim ret As Double = 0
            With Me
                If .ShapeType = SdoShapeTypes.円弧 AndAlso .Vertexes.Count >= 2 Then
                    ret = SdoTools.GetLineAngle(.Center, .Vertexes.Item(1))
                End If
            End With
            Return ret
        End Get
        Set(ByVal value As Double)
            With Me
                If .ShapeType = SdoShapeTypes.円弧 AndAlso .Vertexes.Count >= 2 Then
                    ' Moves vertex 1 only. CreateEditHandles adds 2π to the end angle when it is
                    ' smaller than the start, so setting an end angle below the start gives an arc
                    ' that crosses angle zero.
                    .Vertexes.Item(1) = SdoTools.GetCircleOnPoint(.Center, .Radius, value)
                End If
            End With
        End Set
    End Property

#Region "設定属性の公開"

    ''' <summary>円分割最小個数。</summary>
    Public ReadOnly Property CircleDivMinCount() As Integer
        Get
            ' Falls back to the SdoConstants default when the root is Nothing; otherwise the
            ' root's setting is used. Draw uses this value to tessellate thick outlines.
            If Me.Root Is Nothing Then
                Return SdoConstants.CircleDivMinCount
            End If
            Return Me.Root.CircleDivMinCount
        End Get
    End Property
    ''' <summary>円分割最大円弧長。</summary>
    Public ReadOnly Property CircleDivMaxLineLength() As Integer
        Get
            ' Same fallback rule as CircleDivMinCount, applied to the maximum arc segment length
            ' passed to SdoTools.GetRegionOfLines.
            If Me.Root Is Nothing Then
                Return SdoConstants.CircleDivMaxLineLength
            End If
            Return Me.Root.CircleDivMaxLineLength
        End Get
    End Property

#End Region '設定属性の公開

#End Region '基本クラスで定義したプロパティ

#Region "基本クラスで定義したメソッドの基本クラスでの実装"

#Region "描画"

    ''' <summary>図面オブジェクトを描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    Public Overridable Sub Draw(ByVal d As SdoShapeDrawArgs)
        ' Fills first and then draws the outline, so the outline is painted over the fill edge.
        ' Both steps read the current WorkDatas, so the shape has to have been refreshed after its
        ' last geometry change.
        Dim g As SdoGraphics = d.Graphics
        Dim fillBrush As Brush
        Dim deviceRegion As Region
        Dim drawPen As Pen
        Dim edgeDraw As Boolean
        Dim i As Integer
        With Me
            ' Fills only when the shape is closed, the caller asked for fills and a fill color is
            ' set. The brush color itself may still be replaced by the draw-args color or the
            ' layer color in CreateFillBrush.
            If .Closed AndAlso d.FillDraw AndAlso .FillColor <> Color.Empty Then
                fillBrush = .CreateFillBrush(d)
                ' The region is built in device coordinates and can be Nothing, in which case
                ' nothing is filled; the brush is disposed either way.
                deviceRegion = .CreateDeviceRegion(g)
                If deviceRegion IsNot Nothing Then
                    g.Device.FillRegion(fillBrush, deviceRegion)
                    deviceRegion.Dispose()
                    deviceRegion = Nothing
                End If
                fillBrush.Dispose()
            End If
            ' An Empty line color skips the outline entirely, including every child ring.
            If .LineColor <> Color.Empty Then
                drawPen = .CreateDrawPen(d)
                If .WorkDatas.Count > 0 Then
                    edgeDraw = False
                    ' A pen that comes out 3 or more wide after scaling is replaced, when
                    ' LineWidthEdgeDraw is on, by a width-0 pen tracing the boundary of the
                    ' stroke's region. For example, a pen 5 wide is not drawn as a solid 5-wide
                    ' band; its two sides are drawn as hairlines.
                    If drawPen.Width >= 3 AndAlso d.LineWidthEdgeDraw Then
                        drawPen.Width = 0
                        edgeDraw = True
                    End If
                    If Not .Closed Then
                        If edgeDraw Then
                            ' The False argument builds the stroke region of an open run of
                            ' points; the circle division settings control how finely the round
                            ' parts of that region are generated.
                            Dim lineRegion As SdoRegion = SdoTools.GetRegionOfLines(.WorkDatas, False, Me.LineWidth, Me.CircleDivMinCount, Me.CircleDivMaxLineLength)
                            g.DrawLines(drawPen, lineRegion.Points)
                        Else
                            ' Thin open outlines are passed to SdoGraphics as they are, with no
                            ' closing segment.
                            g.DrawLines(drawPen, .WorkDatas)
                        End If
                    ElseIf edgeDraw Then
                        ' Closed outlines in edge mode build the region with True, so the stroke
                        ' continues from the last point back to the first.
                        Dim polygonRegion As SdoRegion = SdoTools.GetRegionOfLines(.WorkDatas, True, Me.LineWidth, Me.CircleDivMinCount, Me.CircleDivMaxLineLength)
                        g.DrawPolygon(drawPen, polygonRegion)
                    Else
                        ' Closed outlines are drawn as a polyline with the first point appended
                        ' again; a ring A, B, C, D is drawn as A, B, C, D, A. The appended copy
                        ' goes into a new list, so WorkDatas itself keeps its point count.
                        Dim closedPoints As New SdoPoints(.WorkDatas)
                        closedPoints.Add(.WorkDatas.Item(0))
                        g.DrawLines(drawPen, closedPoints)
                    End If
                    ' Only the first WorkDataChildCount rings are drawn. Each is drawn closed
                    ' whatever Closed says, and empty rings are skipped, so Item(0) is never read
                    ' from an empty ring.
                    For i = 0 To .WorkDataChildCount - 1
                        If .WorkDataChilds(i).Count > 0 Then
                            If edgeDraw Then
                                Dim childRegion As SdoRegion = SdoTools.GetRegionOfLines(.WorkDataChilds(i), True, Me.LineWidth, Me.CircleDivMinCount, Me.CircleDivMaxLineLength)
                                g.DrawPolygon(drawPen, childRegion)
                            Else
                                Dim childPoints As New SdoPoints(.WorkDataChilds(i))
                                childPoints.Add(.WorkDataChilds(i).Item(0))
                                g.DrawLines(drawPen, childPoints)
                            End If
                        End If
                    Next i
                End If
                ' The pen is created per call and disposed here whether or not any points were
                ' drawn.
                drawPen.Dispose()
            End If
        End With
    End Sub

    ''' <summary>塗り潰しブラシを作成する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <returns>塗り潰しブラシ。</returns>
    Protected Overridable Function CreateFillBrush(ByVal d As SdoShapeDrawArgs) As Brush
        ' Color priority is the draw-args ShapeColor first, then the layer's DrawColor, then the
        ' shape's own FillColor. Monochrome output then maps whichever color was chosen to gray.
        Dim ret As Brush = Nothing
        Dim brushColor As Color
        With Me
            brushColor = .FillColor
            If d.ShapeColor <> Color.Empty Then
                brushColor = d.ShapeColor
            ElseIf Me.Layer.DrawColor <> Color.Empty Then
                brushColor = Me.Layer.DrawColor
            End If
            If d.Monochrome Then
                brushColor = SdoTools.ConvGrayScaleColor(brushColor)
            End If
            ' Every fill type other than Solid produces a hatch brush in FillHatchStyle with an
            ' Empty background color, so only the hatch lines are painted.
            If .FillType = SdoFillTypes.Solid Then
                ret = New SolidBrush(brushColor)
            Else
                ret = New HatchBrush(.FillHatchStyle, brushColor, Color.Empty)
            End If
        End With
        Return ret
    End Function

    ''' <summary>線描画用のペンを作成する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <returns>線描画用のペン。</returns>
    Protected Overridable Function CreateDrawPen(ByVal d As SdoShapeDrawArgs) As Pen
        ' Uses the shape's own line settings; the overload below applies the color and width
        ' rules.
        Return Me.CreateDrawPen(d, Me.LineColor, Me.LineStyle, Me.LineWidth)
    End Function
    ''' <summary>線描画用のペンを作成する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="lineColor">線色。</param>
    ''' <param name="lineStyle">線種。</param>
    ''' <param name="lineWidth">線幅。</param>
    ''' <returns>線描画用のペン。</returns>
    Protected Overridable Function CreateDrawPen(ByVal d As SdoShapeDrawArgs, _
                                                 ByVal lineColor As Color, _
                                                 ByVal lineStyle As DashStyle, _
                                                 ByVal lineWidth As Single) As Pen
        ' Uses the same color priority as CreateFillBrush, with the lineColor argument as the last
        ' resort, followed by the same monochrome conversion.
        Dim ret As Pen
        Dim penColor As Color = lineColor
        If d.ShapeColor <> Color.Empty Then
            penColor = d.ShapeColor
        ElseIf Me.Layer.DrawColor <> Color.Empty Then
            penColor = Me.Layer.DrawColor
        End If
        If d.Monochrome Then
            penColor = SdoTools.ConvGrayScaleColor(penColor)
        End If
        ' 用紙色に対して見えない黒・白は反転する。
        Dim argb As Integer = penColor.ToArgb
        If argb = Color.Black.ToArgb Then
            If d.PaperColorRightDarkMode = SdoColorRightDarkModes.Dark Then
                penColor = Color.White
            End If
        ElseIf argb = Color.White.ToArgb AndAlso d.PaperColorRightDarkMode = SdoColorRightDarkModes.Light Then
            penColor = Color.Black
        End If
        ret = Nothing
        ' The scaled width is used only when line widths are drawn and this line width is nonzero;
        ' otherwise the Pen constructor's default width is used, and Draw's edge mode is never
        ' entered for that pen.
        If d.LineWidthDraw AndAlso lineWidth <> 0 Then
            ret = New Pen(penColor, Me.GetDrawPenWidth(d, lineWidth))
        Else
            ret = New Pen(penColor)
        End If
        ret.DashStyle = lineStyle
        ' Rectangle, image, text and group outlines get square caps; every other type gets round
        ' caps at both ends.
        Select Case Me.ShapeType
            Case SdoShapeTypes.長方形, SdoShapeTypes.イメージ, SdoShapeTypes.テキスト, SdoShapeTypes.グループ
                ret.StartCap = LineCap.Square
                ret.EndCap = LineCap.Square
            Case Else
                ret.StartCap = LineCap.Round
                ret.EndCap = LineCap.Round
        End Select
        Return ret
    End Function

    ''' <summary>描画するペンの幅を取得する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <returns>ペンの幅。</returns>
    Protected Overridable Function GetDrawPenWidth(ByVal d As SdoShapeDrawArgs) As Single
        ' Overload that uses the shape's own LineWidth.
        Return Me.GetDrawPenWidth(d, Me.LineWidth)
    End Function
    ''' <summary>描画するペンの幅を取得する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="lineWidth">線幅。</param>
    ''' <returns>ペンの幅。</returns>
    Protected Overridable Function GetDrawPenWidth(ByVal d As SdoShapeDrawArgs, ByVal lineWidth As Single) As Single
        ' Returns 0 when widths are not drawn. Otherwise the width is multiplied by the graphics'
        ' ViewWorldPerDeviceX factor; for example, width 2 at a factor of 1.5 gives 3, which is
        ' already enough to trigger Draw's edge mode.
        If Not d.LineWidthDraw Then
            Return 0
        End If
        Return CSng(lineWidth * d.Graphics.ViewWorldPerDeviceX)
    End Function

    ''' <summary>選択状態を描画する。</summary>
    ''' <param name="d">選択描画引数オブジェクト。</param>
    Public Overridable Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)
        ' Each ring is drawn twice, first with the base pen and then with the selection pen over
        ' it, so the second pen's pattern lies on top of the first.
        Dim g As SdoGraphics = d.Graphics
        Dim closedPoints As SdoPoints
        Dim i As Integer
        Dim childPoints As SdoPoints
        With Me
            If .WorkDatas.Count > 0 Then
                If Not .Closed Then
                    ' Open outlines get no closing segment, matching the shape's own drawing in
                    ' Draw.
                    g.DrawLines(d.DrawPenOfBase, .WorkDatas)
                    g.DrawLines(d.DrawPen, .WorkDatas)
                Else
                    ' Closed outlines repeat the first point in a new list, so WorkDatas is left
                    ' unchanged.
                    closedPoints = New SdoPoints(.WorkDatas)
                    closedPoints.Add(.WorkDatas.Item(0))
                    g.DrawLines(d.DrawPenOfBase, closedPoints)
                    g.DrawLines(d.DrawPen, closedPoints)
                End If
            End If
            For i = 0 To .WorkDataChildCount - 1
                If .WorkDataChilds(i).Count > 0 Then
                    ' Counted child rings that are not empty are always drawn closed, as in Draw.
                    childPoints = New SdoPoints(.WorkDataChilds(i))
                    childPoints.Add(.WorkDataChilds(i).Item(0))
                    g.DrawLines(d.DrawPenOfBase, childPoints)
                    g.DrawLines(d.DrawPen, childPoints)
                End If
            Next i
        End With
    End Sub

    ''' <summary>機能点を描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Public Overridable Sub DrawFunctionPoints(ByVal d As SdoDrawArgs, _
                                              Optional ByVal offsetX As Double = 0, _
                                              Optional ByVal offsetY As Double = 0)
        ' Function points are hidden only when the owner has a layer list that contains LayerKey
        ' and that layer has them switched off. A missing layer list or an unknown layer key still
        ' draws them.
        If Me._ownerCollection.Layers IsNot Nothing Then
            If Me._ownerCollection.Layers.Contains(Me.LayerKey) Then
                If Not Me.Layer.FunctionPointsVisible Then
                    Exit Sub
                End If
            End If
        End If
        Dim g As SdoGraphics = d.Graphics
        Dim fp As SdoFunctionPoint
        Dim i As Integer
        Dim location As SdoPoint
        ' The drag offset is added to each location before drawing, so a moving preview shows the
        ' points where they will land; connect points get the cross marker and every other type
        ' gets the circle marker.
        For i = 0 To Me.FunctionPoints.Count - 1
            fp = Me.FunctionPoints.Item(i)
            location = fp.Location
            location.Offset(offsetX, offsetY)
            If fp.Type = SdoFunctionPointTypes.ConnectPoint Then
                Me.DrawConnectPoint(g, d.ConnectPointClearBrash, d.ConnectPointDrawPen, location)
            Else
                Me.DrawLocationPoint(g, d.LocationPointDrawPen, d.LocationPointFillBrash, location)
            End If
        Next i
    End Sub

    ''' <summary>接続点を描画する。</summary>
    ''' <param name="g">描画先。</param>
    ''' <param name="clearFillBrash">背景を消去するブラシ。</param>
    ''' <param name="connectPointDrawPen">接続点を描画するペン。</param>
    ''' <param name="location">接続点の座標。</param>
    Protected Overridable Sub DrawConnectPoint(ByVal g As SdoGraphics, _
                                               ByVal clearFillBrash As Brush, _
                                               ByVal connectPointDrawPen As Pen, _
                                               ByVal location As SdoPoint)
        Dim device As Graphics
        ' The marker is measured in device pixels: a 5-by-5 square spanning p−2 to p+2 is cleared
        ' with the background brush, then an X is drawn along its two diagonals, so the marker
        ' stays the same size at any zoom.
        Dim p As Point = g.GetDevicePoint(location)
        Dim x1 As Integer = p.X - 2
        Dim x2 As Integer
        Dim y1 As Integer = p.Y - 2
        x2 = p.X + 2
        Dim y2 As Integer = p.Y + 2
        Dim rect As New Rectangle(x1, y1, 5, 5)
        device = g.Device
        device.FillRectangle(clearFillBrash, rect)
        device.DrawLine(connectPointDrawPen, x1, y1, x2, y2)
        device.DrawLine(connectPointDrawPen, x1, y2, x2, y1)
    End Sub

    ''' <summary>位置点を描画する。</summary>
    ''' <param name="g">描画先。</param>
    ''' <param name="locationPointDrawPen">位置点を描画するペン。</param>
    ''' <param name="locationPointFillBrash">位置点を塗り潰すブラシ。</param>
    ''' <param name="location">位置点の座標。</param>
    Protected Overridable Sub DrawLocationPoint(ByVal g As SdoGraphics, _
                                                ByVal locationPointDrawPen As Pen, _
                                                ByVal locationPointFillBrash As Brush, _
                                                ByVal location As SdoPoint)
        ' The location marker is filled before it is outlined, so the outline stays visible; the
        ' 10 is handed to SdoGraphics, which decides its unit.
        g.FillCircle(locationPointFillBrash, location, 10)
        g.DrawCircle(locationPointDrawPen, location, 10)
    End Sub

    ''' <summary>移動中の図面オブジェクトを子要素も含めて描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Public Overridable Sub DrawMoving(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' Draws this shape's own outline shifted by the offset, then recurses through every child
        ' so the whole subtree moves together, and draws function points with the same offset.
        Dim keyi As SdoShapeKeys
        With Me
            .DrawMovingMe(d, offsetX, offsetY)
            For Each keyi In .ChildShapeKeys
                Me._ownerCollection.Item(keyi).DrawMoving(d, offsetX, offsetY)
                .DrawFunctionPoints(d, offsetX, offsetY)
            Next
            .DrawFunctionPoints(d, offsetX, offsetY)
        End With
    End Sub

    ''' <summary>移動中の図面オブジェクト自身を描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Protected Overridable Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' Each segment is drawn separately with the offset added to both of its ends, so no
        ' shifted point list is built. The outer ring gets its closing segment only when Closed,
        ' while each non-empty counted child ring is always closed.
        Dim g As SdoGraphics = d.Graphics
        Dim i, j, k As Integer
        With Me
            If .WorkDatas.Count > 0 Then
                With .WorkDatas
                    For i = 0 To .Count - 2
                        g.DrawLine(d.DrawPen, .Item(i).X + offsetX, .Item(i).Y + offsetY, .Item(i + 1).X + offsetX, .Item(i + 1).Y + offsetY)
                    Next i
                End With
                If .Closed Then
                    With .WorkDatas
                        g.DrawLine(d.DrawPen, .Item(.Count - 1).X + offsetX, .Item(.Count - 1).Y + offsetY, .Item(0).X + offsetX, .Item(0).Y + offsetY)
                    End With
                End If
            End If
            For j = 0 To .WorkDataChildCount - 1
                If .WorkDataChilds(j).Count > 0 Then
                    With .WorkDataChilds(j)
                        For k = 0 To .Count - 2
                            g.DrawLine(d.DrawPen, .Item(k).X + offsetX, .Item(k).Y + offsetY, .Item(k + 1).X + offsetX, .Item(k + 1).Y + offsetY)
                        Next k
                        g.DrawLine(d.DrawPen, .Item(.Count - 1).X + offsetX, .Item(.Count - 1).Y + offsetY, .Item(0).X + offsetX, .Item(0).Y + offsetY)
                    End With
                End If
            Next j
        End With
    End Sub

    ''' <summary>移動中の矩形種の図面オブジェクトを描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Protected Overridable Sub DrawMovingRectType(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' An unrotated shape is drawn as an axis-aligned rectangle from its left-bottom point
        ' spanning Width by Height, plus the offset. A rotated shape uses its current WorkDatas
        ' corners instead, offset and closed.
        Dim g As SdoGraphics = d.Graphics
        Dim leftBottomPoint, p1, p2 As SdoPoint
        Dim points As SdoPoints
        Dim i As Integer
        With Me
            If ._angleRadians = 0 Then
                leftBottomPoint = Me.GetLeftBottomPoint
                p1 = New SdoPoint(leftBottomPoint.X + offsetX, leftBottomPoint.Y + offsetY)
                p2 = New SdoPoint(leftBottomPoint.X + .Width + offsetX, leftBottomPoint.Y + .Height + offsetY)
                g.DrawRectangle(d.DrawPen, p1, p2)
            Else
                ' Works on a clone so that the shape's own WorkDatas stays at its real position
                ' while the preview is offset.
                points = .WorkDatas.Clone
                For i = 0 To points.Count - 1
                    points.Item(i).Offset(offsetX, offsetY)
                Next i
                points.Add(points.Item(0))
                g.DrawLines(d.DrawPen, points)
            End If
        End With
    End Sub

    ''' <summary>塗り潰し用のデバイス座標の領域を作成する。</summary>
    ''' <param name="g">描画先。</param>
    ''' <returns>領域。閉じていなければNothing。</returns>
    Protected Overridable Function CreateDeviceRegion(ByVal g As SdoGraphics) As Region
        ' Returns Nothing for open shapes and when the device conversion gives no points; the
        ' caller then skips the fill.
        Dim ret As Region = Nothing
        If Me.Closed Then
            Dim devicePoints As Point() = g.GetDevicePoints(Me.WorkDatas)
            If devicePoints IsNot Nothing Then
                Dim path As New GraphicsPath
                path.AddPolygon(devicePoints)
                ret = New Region(path)
                path.Dispose()
                Dim i As Integer
                Dim childPath As GraphicsPath
                Dim childPoints As Point()
                For i = 0 To Me.WorkDataChildCount - 1
                    childPath = New GraphicsPath
                    childPoints = g.GetDevicePoints(Me.WorkDataChilds(i))
                    childPath.AddPolygon(childPoints)
                    ' Xor combines each counted child ring with the region so far. A ring lying
                    ' inside the outline is cut out as a hole and a ring lying outside is added;
                    ' for example, an outer square with one inner square ring fills only the frame
                    ' between them.
                    ret.Xor(childPath)
                    childPath.Dispose()
                Next i
            End If
        End If
        Return ret
    End Function

#End Region '描画

#Region "配置基準点"

    ''' <summary>現在の配置基準点から指定された配置方法の位置までの移動量を取得する。</summary>
    ''' <param name="pinType">配置方法。</param>
    ''' <returns>移動量。</returns>
    Public Overridable Function GetPinOffset(ByVal pinType As SdoShapePinTypes) As SdoPoint
        ' Returns the vector from the current pin to where the pin would be under pinType,
        ' computed on the unrotated box and then rotated by the shape's angle. For example, with
        ' pin type LeftBottom, Width 100 and Height 40, a target of CenterMiddle gives (50, 20)
        ' before rotation.
        Dim ret As New SdoPoint(0, 0)
        ' 0D shapes, lines and arcs have no box, so they always get (0, 0).
        If Me.ShapeDimension <> SdoShapeDimensions.次元0 Then
            Select Case Me.ShapeType
                Case SdoShapeTypes.線分, SdoShapeTypes.円弧
                    Return ret
            End Select
            ' X and Y are chosen independently. This first Select compares the columns of the
            ' current and target pin types (left, center, right); the next compares the rows (top,
            ' middle, bottom). For example, RightTop to LeftMiddle gives X −Width and Y −Height/2.
            Select Case Me._pinType
                Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                    Select Case pinType
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            ret.X = 0
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            ret.X = -Me.Width / 2
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            ret.X = -Me.Width
                    End Select
                Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                    Select Case pinType
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            ret.X = Me.Width / 2
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            ret.X = 0
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            ret.X = -Me.Width / 2
                    End Select
                Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                    Select Case pinType
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            ret.X = Me.Width
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            ret.X = Me.Width / 2
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            ret.X = 0
                    End Select
            End Select
            Select Case Me._pinType
                Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                    Select Case pinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            ret.Y = 0
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            ret.Y = -Me.Height / 2
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            ret.Y = -Me.Height
                    End Select
                Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                    Select Case pinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            ret.Y = Me.Height / 2
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            ret.Y = 0
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            ret.Y = -Me.Height / 2
                    End Select
                Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                    Select Case pinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            ret.Y = Me.Height
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            ret.Y = Me.Height / 2
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            ret.Y = 0
                    End Select
            End Select
            ' Only the offset vector is rotated, about the origin, because it is meant to be added
            ' to a pin that already sits in rotated space.
            If Me._angleRadians <> 0 Then
                Dim origin As New SdoPoint(0, 0)
                ret = SdoTools.GetRotationPoint(ret, origin, Me._angleRadians)
            End If
        End If
        Return ret
    End Function

    ''' <summary>配置方法を変更し、配置基準点をその位置へ移す。</summary>
    ''' <param name="pinType">配置方法。</param>
    Public Overridable Sub SetPinAndPinType(ByVal pinType As SdoShapePinTypes)
        ' The pin type changes only when the pin actually moves. For example, with Width 0, going
        ' from LeftBottom to CenterBottom gives an offset of (0, 0), so the pin type stays
        ' LeftBottom. The geometry does not move: the same box is now described from the new
        ' anchor.
        Dim offsetP As SdoPoint = Me.GetPinOffset(pinType)
        If Not offsetP.Identical(0, 0) Then
            Me._pinType = pinType
            Me._pin.Offset(offsetP.X, offsetP.Y)
        End If
    End Sub

    ''' <summary>図面オブジェクトの左下点を取得する。</summary>
    ''' <returns>左下点の座標。</returns>
    Public Overridable Function GetLeftBottomPoint() As SdoPoint
        ' For 2D shapes, the corner comes from the pin and the pin type before rotation; for
        ' example, pin (50, 50) with CenterMiddle, Width 100 and Height 40 gives (0, 30). 1D
        ' shapes use their first vertex and 0D shapes their center; a 1D shape without vertices
        ' returns the default point.
        Dim ret As SdoPoint = Nothing
        With Me
            Select Case .ShapeDimension
                Case SdoShapeDimensions.次元2
                    Select Case ._pinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            ret.X = ._pin.X
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            ret.X = ._pin.X - .Width / 2
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            ret.X = ._pin.X - .Width
                    End Select
                    Select Case ._pinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            ret.Y = ._pin.Y - .Height
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            ret.Y = ._pin.Y - .Height / 2
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            ret.Y = ._pin.Y
                    End Select
                Case SdoShapeDimensions.次元1
                    If .Vertexes.Count > 0 Then
                        ret = .Vertexes.Item(0)
                    End If
                Case SdoShapeDimensions.次元0
                    ret = .Center
            End Select
        End With
        Return ret
    End Function

#End Region '配置基準点

#Region "計測"

    ''' <summary>図面オブジェクトの線の長さを取得する。</summary>
    ''' <returns>線の長さ。</returns>
    Public Overridable Function Length() As Double
        ' A circle uses 2πr, and an ellipse uses 2π·√((a²+b²)/2) with half-axes a and b; for
        ' example, Width 100 and Height 60 give 2π·√1700 ≈ 259.1. Group, text and image report 0,
        ' and every other type sums its WorkDatas segments.
        Dim ret As Double = 0
        Dim i As Integer
        With Me
            Select Case .ShapeType
                Case SdoShapeTypes.円
                    ret = 2 * Math.PI * .Radius
                Case SdoShapeTypes.楕円
                    ret = 2 * Math.PI * Math.Sqrt((Math.Pow(.Width / 2, 2) + Math.Pow(.Height / 2, 2)) / 2)
                Case SdoShapeTypes.グループ, SdoShapeTypes.テキスト, SdoShapeTypes.イメージ
                Case Else
                    ' 0D shapes stay at 0. The closing segment from the last point back to the
                    ' first is added only for closed shapes; for example, the corners of a unit
                    ' square give 4 when closed and 3 when open.
                    If .ShapeDimension <> SdoShapeDimensions.次元0 Then
                        With .WorkDatas
                            If .Count > 0 Then
                                For i = 0 To .Count - 2
                                    ret += SdoTools.GetPointDistance(.Item(i).X, .Item(i).Y, .Item(i + 1).X, .Item(i + 1).Y)
                                Next i
                                If Me.Closed Then
                                    ret += SdoTools.GetPointDistance(.Item(.Count - 1).X, .Item(.Count - 1).Y, .Item(0).X, .Item(0).Y)
                                End If
                            End If
                        End With
                    End If
            End Select
        End With
        Return ret
    End Function

    ''' <summary>図面オブジェクトの面積を子要素も含めて取得する。</summary>
    ''' <returns>面積。</returns>
    Public Overridable Function Area() As Double
        ' The shape's own area is computed by type and then divided by 1,000,000; for example, a
        ' 2000 by 3000 rectangle contributes 6. The children's Area results, each already divided,
        ' are added afterwards, so the subtree total uses a single scale.
        Dim ret As Double = 0
        Dim i As Integer
        Dim keyi As SdoShapeKeys
        With Me
            Select Case .ShapeType
                Case SdoShapeTypes.長方形, SdoShapeTypes.イメージ
                    ret = .Width * .Height
                Case SdoShapeTypes.円
                    ret = Math.Pow(.Radius, 2) * Math.PI
                Case SdoShapeTypes.楕円
                    ret = .Width / 2 * (.Height / 2) * Math.PI
                ' For a region, the GetPolygonArea result of the outer work ring and that of each
                ' counted child ring are all added together.
                Case SdoShapeTypes.領域
                    ret = SdoTools.GetPolygonArea(.WorkDatas)
                    For i = 0 To .WorkDataChildCount - 1
                        ret += SdoTools.GetPolygonArea(.WorkDataChilds(i))
                    Next i
                Case Else
                    ret = 0
            End Select
            ret /= 1000000
        End With
        For Each keyi In Me.ChildShapeKeys
            ret += Me._ownerCollection.Item(keyi).Area
        Next
        Return ret
    End Function

#End Region '計測

#Region "機能点"

    ''' <summary>指定された種類の最初の機能点のインデックスを取得する。</summary>
    ''' <param name="type">機能点の種類。</param>
    ''' <returns>インデックス。見つからなければ-1。</returns>
    Public Overridable Function FunctionPointFirstIndex(ByVal [type] As SdoFunctionPointTypes) As Integer
        ' A linear scan that stops at the first match, so later points of the same type are never
        ' reported; it returns −1 when there is none.
        Dim ret As Integer = -1
        Dim i As Integer
        For i = 0 To Me.FunctionPoints.Count - 1
            If Me.FunctionPoints.Item(i).Type = [type] Then
                ret = i
                Exit For
            End If
        Next i
        Return ret
    End Function

    ''' <summary>最初の位置点を子要素も含めて取得する。</summary>
    ''' <param name="result">見つかった位置点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Function FirstLocationPoint(ByRef result As SdoPoint) As Boolean
        ' The shape's own function points are checked first. Only if none qualifies are the
        ' descendants checked, in GetAllChildShapes order, stopping at the first one with a
        ' location point.
        Dim ret As Boolean = Me.FunctionPoints.FirstLocationPoint(result)
        If Not ret Then
            Dim childShapes As SdoShapeCollection = Me.GetAllChildShapes
            For Each childShape As SdoShape In childShapes
                If childShape.FunctionPoints.FirstLocationPoint(result) Then
                    ret = True
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function

    ''' <summary>すべての子孫図面オブジェクトを取得する。</summary>
    ''' <returns>子孫図面オブジェクトの一覧。</returns>
    Public Overridable Function GetAllChildShapes() As SdoShapeCollection
        ' Depth-first pre-order: each child is added before its own descendants, so children A
        ' (with child A1) and B give A, A1, B. Every key in the lists has to resolve in the owner
        ' collection.
        Dim ret As New SdoShapeCollection
        Dim childShape As SdoShape
        Dim keyi As SdoShapeKeys
        For Each keyi In Me.ChildShapeKeys
            childShape = Me._ownerCollection.Item(keyi)
            ret.Add(childShape)
            ret.AddRange(childShape.GetAllChildShapes)
        Next
        Return ret
    End Function

    ''' <summary>子孫図面オブジェクトも含めたすべての機能点を取得する。</summary>
    ''' <returns>機能点の一覧。</returns>
    Public Overridable Function GetAllFunctionPoints() As List(Of SdoFunctionPoint)
        ' The shape's own points come first, then each child's full recursive list in
        ' ChildShapeKeys order, so a parent's points always come before its descendants' points.
        Dim ret As New List(Of SdoFunctionPoint)
        Dim i As Integer
        Dim childShape As SdoShape
        Dim keyi As SdoShapeKeys
        For i = 0 To Me.FunctionPoints.Count - 1
            ret.Add(Me.FunctionPoints.Item(i))
        Next i
        For Each keyi In Me.ChildShapeKeys
            childShape = Me._ownerCollection.Item(keyi)
            ret.AddRange(childShape.GetAllFunctionPoints)
        Next
        Return ret
    End Function

#End Region '機能点

#Region "子要素頂点"

    ''' <summary>子要素頂点座標配列をクリアする。</summary>
    ''' <param name="index">クリアする子要素のインデックス。負の値ならすべて削除する。</param>
    Public Overridable Sub VertexesChildsClear(Optional ByVal index As Integer = -1)
        ' A negative index drops every ring and resets the count. A non-negative index only
        ' empties that ring's points, and the ring stays counted, so VertexesChildCount does not
        ' change.
        With Me
            If index < 0 Then
                .VertexesChildCount = 0
                Array.Resize(.VertexesChilds, 0)
            Else
                .VertexesChilds(index).Clear()
            End If
        End With
    End Sub

    ''' <summary>子要素頂点座標配列に頂点を追加する。</summary>
    ''' <param name="index">子要素のインデックス。</param>
    ''' <param name="x">X座標。</param>
    ''' <param name="y">Y座標。</param>
    Public Overridable Sub VertexesChildAdd(ByVal index As Integer, ByVal x As Double, ByVal y As Double)
        With Me
            ' Only an index at or beyond the count grows the array. It is resized to index + 1, a
            ' fresh point list is placed at index, and the count is set to index + 1; for example,
            ' adding to index 0 on an empty shape gives one ring and a count of 1.
            If index >= .VertexesChildCount Then
                Array.Resize(.VertexesChilds, index + 1)
                .VertexesChilds(index) = New SdoPoints
                .VertexesChildCount = index + 1
            End If
            With .VertexesChilds(index)
                .Add(x, y)
            End With
        End With
    End Sub

#End Region '子要素頂点

#Region "複製と比較"

    ''' <summary>簡易コピーを作成する。</summary>
    ''' <returns>コピー。</returns>
    Public Overridable Function Clone() As SdoShape
        ' MemberwiseClone copies field values only, so reference-type fields such as Vertexes,
        ' ChildShapeKeys, FunctionPoints, WorkDatas and the owner are shared with the original;
        ' DeepClone builds separate lists.
        Return DirectCast(Me.MemberwiseClone, SdoShape)
    End Function

    ''' <summary>詳細コピーを作成する。</summary>
    ''' <returns>コピー。</returns>
    Public Overridable Function DeepClone() As SdoShape
        ' Builds a new instance of the runtime type through reflection, passing an owner of
        ' Nothing, the same Key and layer 0, so every subclass needs a constructor taking those
        ' three arguments. Import then copies the content, including the real LayerKey.
        Dim objType As Type = Me.GetType
        Dim ret As SdoShape
        Dim obj As Object
        Dim args(2) As Object
        args(0) = Nothing
        args(1) = Me.Key
        args(2) = 0
        obj = objType.InvokeMember(Nothing, System.Reflection.BindingFlags.CreateInstance, Nothing, Nothing, args)
        ret = DirectCast(obj, SdoShape)
        ' Passing False copies Tag unconditionally. Import does not carry the owner over, so the
        ' copy is left with no owner collection.
        ret.Import(Me, False)
        Return ret
    End Function

    ''' <summary>指定された図面オブジェクトと内容が等しいかを比較する。</summary>
    ''' <param name="item">比較する図面オブジェクト。</param>
    ''' <returns>等しければTrue。</returns>
    Public Overridable Function Compare(ByVal item As SdoShape) As Boolean
        ' Equality means identical XML from AppendXml, so every written attribute counts,
        ' including Key and ShapeType: two shapes with the same geometry but different keys
        ' compare unequal. Fields that AppendXml does not write, such as Tag, the work coordinates
        ' and RectRegion, play no part.
        Dim ret As Boolean = False
        Dim myDoc As XmlDocument = XmlTools.CreateXmlDocument
        Dim itemDoc As XmlDocument
        Dim myElm As XmlElement = myDoc.CreateElement("item")
        myDoc.AppendChild(myElm)
        Me.AppendXml(myElm)
        itemDoc = XmlTools.CreateXmlDocument
        Dim itemElm As XmlElement = itemDoc.CreateElement("item")
        itemDoc.AppendChild(itemElm)
        item.AppendXml(itemElm)
        If myDoc.InnerXml = itemDoc.InnerXml Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>指定された図面オブジェクトの内容を取り込む。</summary>
    ''' <param name="sourceItem">取り込み元の図面オブジェクト。</param>
    ''' <param name="deserialized">逆シリアル化されたものから取り込むかを表す値。</param>
    Public Overridable Sub Import(ByVal sourceItem As SdoShape, Optional ByVal deserialized As Boolean = False)
        ' Copies every persisted field, plus the work coordinates and the bounding rectangle, but
        ' not Key, the owner, the edit handles or the disposed flag. Lists are filled through
        ' their own Import methods, so this shape keeps its own list instances.
        Dim i, j As Integer
        With sourceItem
            Me.LayerKey = .LayerKey
            Me._parentShapeKey = ._parentShapeKey
            Me.ChildShapeKeys.Import(.ChildShapeKeys)
            Me._pin = ._pin
            Me._pinType = ._pinType
            Me.Vertexes.Import(.Vertexes)
            ' The child ring array is sized to the source's full array length, not just its
            ' VertexesChildCount, and any empty slot gets a new point list before importing into
            ' it.
            Array.Resize(Me.VertexesChilds, .VertexesChilds.Length)
            For i = 0 To Me.VertexesChilds.Length - 1
                If Me.VertexesChilds(i) Is Nothing Then
                    Me.VertexesChilds(i) = New SdoPoints
                End If
                Me.VertexesChilds(i).Import(.VertexesChilds(i))
            Next i
            Me.VertexesChildCount = .VertexesChildCount
            Me.VertexCornerType = .VertexCornerType
            Me.VertexCornerRadius = .VertexCornerRadius
            Me.FloorLine = .FloorLine
            Me.Width = .Width
            Me.Height = .Height
            Me.Center = .Center
            Me.Radius = .Radius
            Me._angle = ._angle
            Me._angleRadians = ._angleRadians
            Me.Closed = .Closed
            Me.FunctionPoints.Import(.FunctionPoints)
            Me.LineColor = .LineColor
            Me.LineStyle = .LineStyle
            Me.LineWidth = .LineWidth
            Me.FillColor = .FillColor
            Me.FillType = .FillType
            Me.FillHatchStyle = .FillHatchStyle
            Me.SizeLocked = .SizeLocked
            Me.MoveLocked = .MoveLocked
            Me.GroupLocked = .GroupLocked
            Me.ParentAsync = .ParentAsync
            Me.NonSnapFlags = .NonSnapFlags
            ' After deserialization, a Tag already present on this shape is kept and is filled
            ' only when empty. A normal import always replaces it with the source's Tag, even when
            ' that is Nothing.
            If deserialized Then
                If Me.Tag Is Nothing AndAlso .Tag IsNot Nothing Then
                    Me.Tag = .Tag
                End If
            Else
                Me.Tag = .Tag
            End If
            ' RectRegion is copied as it stands, so the copy's hit tests match the source without
            ' a Refresh.
            Me.RectRegion = .RectRegion
            Me.WorkDatas.Import(.WorkDatas)
            ' The source's WorkDataChilds can be Nothing, for example on a shape built by
            ' deserialization, since the field is NonSerialized; in that case the work rings here
            ' are emptied.
            If .WorkDataChilds Is Nothing Then
                Array.Resize(Me.WorkDataChilds, 0)
            Else
                Array.Resize(Me.WorkDataChilds, .WorkDataChilds.Length)
                For j = 0 To Me.WorkDataChilds.Length - 1
                    If Me.WorkDataChilds(j) Is Nothing Then
                        Me.WorkDataChilds(j) = New SdoPoints
                    End If
                    Me.WorkDataChilds(j).Import(.WorkDataChilds(j))
                Next j
            End If
            ' The count is copied after the array so that it matches the source, which can be
            ' lower than the array length.
            Me.WorkDataChildCount = .WorkDataChildCount
        End With
    End Sub

    ''' <summary>図面オブジェクトをシリアル化する。</summary>
    ''' <returns>シリアル化したバイト配列。</returns>
    Public Overridable Function Serialize() As Byte()
        ' Hands the whole object graph to SerializeTools. The NonSerialized attributes keep the
        ' owner, the disposed flag, RectRegion, the work coordinates and the edit handles out of
        ' it.
        Return SerializeTools.Serialize(Me)
    End Function

    ''' <summary>バイト配列から図面オブジェクトを逆シリアル化する。</summary>
    ''' <param name="objBytes">シリアル化されたバイト配列。</param>
    ''' <returns>図面オブジェクト。</returns>
    Public Shared Function Deserialize(ByVal objBytes As Byte()) As SdoShape
        ' A shape returned here can be passed to Import with deserialized True, which then keeps
        ' any Tag the receiving shape already has.
        Return DirectCast(SerializeTools.Deserialize(objBytes), SdoShape)
    End Function

#End Region '複製と比較

#Region "座標検索"

    ''' <summary> 検索矩形で含まれるか検査する。</summary>
    ''' <param name="rectRegionOptimized">検索四角エリア。位置最適済み物理座標。</param>
    ''' <returns>True=矩形に含まれる、False=含まれない。</returns>
    Public Overridable Function ContainsRectRegion(ByVal rectRegionOptimized As SdoRectRegion) As Boolean
        ' An overlap test on the bounding rectangle: the shape is rejected when it lies wholly to
        ' the left of, below, to the right of or above the search rectangle, and touching edges
        ' count as overlap. For example, a shape spanning X 0 to 10 misses a search from X 11. 0D
        ' shapes always pass.
        ContainsRectRegion = True
        With Me
            If .ShapeDimension <> SdoShapeDimensions.次元0 Then
                If .RectRegion.X2 < rectRegionOptimized.X1 Then
                    ContainsRectRegion = False
                ElseIf .RectRegion.Y2 < rectRegionOptimized.Y1 Then
                    ContainsRectRegion = False
                ElseIf .RectRegion.X1 > rectRegionOptimized.X2 Then
                    ContainsRectRegion = False
                ElseIf .RectRegion.Y1 > rectRegionOptimized.Y2 Then
                    ContainsRectRegion = False
                End If
            End If
        End With
    End Function

    ''' <summary>点がオブジェクトのヒットエリアを示す矩形に含まれるかを調べる。</summary>
    ''' <param name="hitPoint">含まれるか調べたい点。</param>
    ''' <returns>含まれるならtrue。</returns>
    Public Overridable Function HitTest(ByVal hitPoint As SdoPoint) As Boolean
        ' Tests only the cached bounding rectangle, so its result reflects the last Refresh rather
        ' than the shape's exact outline.
        Return SdoTools.PointInRect(Me.RectRegion, hitPoint)
    End Function

    ''' <summary>検索矩形に掛かるかを子要素も含めて検査する。</summary>
    ''' <param name="searchRectOptimize">検索矩形。位置最適済み物理座標。</param>
    ''' <param name="childSearch">子要素も検索するかを表す値。</param>
    ''' <returns>掛かればTrue。</returns>
    Public Overridable Function Search(ByRef searchRectOptimize As SdoRectRegion, ByVal childSearch As Boolean) As Boolean
        ' Tests this shape first, then, when asked, each child recursively with childSearch True,
        ' stopping at the first child that hits.
        Dim ret As Boolean = False
        Dim keyi As SdoShapeKeys
        If Me.Search(searchRectOptimize) Then
            ret = True
        ElseIf childSearch Then
            For Each keyi In Me.ChildShapeKeys
                If Me._ownerCollection.Item(keyi).Search(searchRectOptimize, True) Then
                    ret = True
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function
    ''' <summary>検索矩形に掛かるかを検査する。</summary>
    ''' <param name="searchRectOptimize">検索矩形。位置最適済み物理座標。</param>
    ''' <returns>掛かればTrue。</returns>
    Public Overridable Function Search(ByRef searchRectOptimize As SdoRectRegion) As Boolean
        ' Shapes on layers with PointSearch off never hit; otherwise SearchOfVisible does the
        ' geometry test.
        Dim ret As Boolean = False
        If Me.Layer.PointSearch Then
            ret = Me.SearchOfVisible(searchRectOptimize)
        End If
        Return ret
    End Function

    ''' <summary>表示されている図面オブジェクトが検索矩形に掛かるかを検査する。</summary>
    ''' <param name="searchRectOptimize">検索矩形。位置最適済み物理座標。</param>
    ''' <returns>掛かればTrue。</returns>
    Public Overridable Function SearchOfVisible(ByRef searchRectOptimize As SdoRectRegion) As Boolean
        ' Hidden layers and shapes whose bounding rectangle misses the search rectangle are
        ' rejected cheaply before any per-type geometry test.
        Dim ret As Boolean = False
        Dim pointRect As SdoRectRegion
        Dim lenW As Double
        Dim i As Integer
        Dim p1, p2 As SdoPoint
        With Me
            If .Layer.Visible AndAlso .ContainsRectRegion(searchRectOptimize) Then
                Select Case .ShapeType
                    Case SdoShapeTypes.線分
                        ' A line segment is tested as its first two work points; it hits when
                        ' LineInRect reports that the segment and the rectangle meet.
                        If SdoTools.LineInRect(searchRectOptimize, .WorkDatas.Item(0), .WorkDatas.Item(1)) Then
                            ret = True
                        End If
                    ' Regions are always tested as areas, so a rectangle anywhere inside the
                    ' outline can hit, subject to RectInRegion's handling of child rings.
                    Case SdoShapeTypes.領域
                        If Me.RectInRegion(searchRectOptimize) Then
                            ret = True
                        End If
                    Case SdoShapeTypes.図面基準点
                        If SdoTools.PointInRect(searchRectOptimize, .Center.X, .Center.Y) Then
                            ret = True
                        End If
                    Case SdoShapeTypes.点
                        ' A point shape is given a square of half-side GetWorldWidth(4) around its
                        ' center, so the pickable area follows the screen zoom rather than the
                        ' drawing's units.
                        lenW = Me.Page.ScreenGraphics.GetWorldWidth(4)
                        pointRect = New SdoRectRegion(.Center.X - lenW, .Center.Y - lenW, .Center.X + lenW, .Center.Y + lenW)
                        If SdoTools.ContactFillShape(searchRectOptimize, pointRect) Then
                            ret = True
                        End If
                    ' A group never hits by itself; Search with childSearch True reaches its
                    ' children.
                    Case SdoShapeTypes.グループ
                    Case SdoShapeTypes.イメージ
                        ' An image hits when the search rectangle meets the polygon of its rotated
                        ' corner points.
                        If SdoTools.RectInPolygon(.WorkDatas, searchRectOptimize) Then
                            ret = True
                        End If
                    Case Else
                        ' Filled closed shapes hit anywhere inside their area, while outline-only
                        ' shapes hit only on an edge.
                        If .FillColor <> Color.Empty AndAlso .Closed Then
                            If Me.RectInRegion(searchRectOptimize) Then
                                ret = True
                            End If
                        Else
                            ' The upper bound drops the last index for open shapes, so they test
                            ' 0–1 up to (n−2)–(n−1), while closed shapes add (n−1)–0; for example,
                            ' a closed four-point ring tests 0–1, 1–2, 2–3 and 3–0.
                            For i = 0 To .WorkDatas.Count - 1 - If(.Closed, 0, 1)
                                p1 = .WorkDatas.Item(i)
                                p2 = Nothing
                                If i = .WorkDatas.Count - 1 Then
                                    p2 = .WorkDatas.Item(0)
                                Else
                                    p2 = .WorkDatas.Item(i + 1)
                                End If
                                If SdoTools.LineInRect(searchRectOptimize, p1, p2) Then
                                    ret = True
                                    Exit For
                                End If
                            Next i
                        End If
                        ' A circle also hits when the search rectangle contains its center, even
                        ' without touching the outline.
                        If Not ret _
                        AndAlso .ShapeType = SdoShapeTypes.円 _
                        AndAlso SdoTools.PointInRect(searchRectOptimize, .Center.X, .Center.Y) Then
                            ret = True
                        End If
                End Select
            End If
        End With
        Return ret
    End Function

    ''' <summary>指定された点の近傍にある機能点を検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="searchPointType">検索する機能点の種類。</param>
    ''' <param name="searchPageLink">ページリンクの機能点だけを検索するかを表す値。</param>
    ''' <param name="foundPointIndex">見つかった機能点のインデックス。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchFunctionPoint(ByRef searchPoint As SdoPoint, _
                                                    Optional ByVal searchPointType As SdoFunctionPointTypes = SdoFunctionPointTypes.ConnectPoint, _
                                                    Optional ByVal searchPageLink As Boolean = False, _
                                                    Optional ByRef foundPointIndex As Integer = -1, _
                                                    Optional ByRef foundPoint As SdoPoint = Nothing) As Boolean
        ' Builds a box around the search point whose half-sizes come from separate width and
        ' height conversions of 10, then delegates to the nearest-point overload.
        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim searchRect As New SdoRectRegion( _
            searchPoint.X - lenL, _
            searchPoint.Y - lenH, _
            searchPoint.X + lenL, _
            searchPoint.Y + lenH _
            )
        Return Me.SearchFunctionPoint(searchPoint, searchRect, searchPointType, searchPageLink, foundPointIndex, foundPoint)
    End Function
    ''' <summary>指定された検索矩形内で検索点に最も近い機能点を検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="searchRect">検索矩形。</param>
    ''' <param name="searchPointType">検索する機能点の種類。</param>
    ''' <param name="searchPageLink">ページリンクの機能点だけを検索するかを表す値。</param>
    ''' <param name="foundPointIndex">見つかった機能点のインデックス。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <param name="distance">見つかった点までの距離。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchFunctionPoint(ByRef searchPoint As SdoPoint, _
                                                    ByRef searchRect As SdoRectRegion, _
                                                    ByVal searchPointType As SdoFunctionPointTypes, _
                                                    ByVal searchPageLink As Boolean, _
                                                    ByRef foundPointIndex As Integer, _
                                                    ByRef foundPoint As SdoPoint, _
                                                    Optional ByRef distance As Double = 0) As Boolean
        ' The outputs are reset first, so a miss leaves the index at −1, the point at Nothing and
        ' the distance at Double.MaxValue.
        foundPoint = Nothing
        foundPointIndex = -1
        distance = Double.MaxValue
        If Me.Layer.CanPointSearch Then
            Dim fp As SdoFunctionPoint
            Dim i As Integer
            Dim d As Double
            For i = 0 To Me.FunctionPoints.Count - 1
                fp = Me.FunctionPoints.Item(i)
                If fp.Type = searchPointType Then
                    ' With searchPageLink set, only page-link points qualify; otherwise any point
                    ' of the requested type does.
                    If Not searchPageLink OrElse searchPageLink AndAlso fp.PageLink Then
                        If SdoTools.PointInRect(searchRect, fp.Location) Then
                            d = SdoTools.GetPointDistance(fp.Location, searchPoint)
                            ' Strict less-than keeps the earliest point among equal distances, so
                            ' among candidates at the same distance the first in the list is
                            ' chosen.
                            If d < distance Then
                                foundPoint = fp.Location
                                foundPointIndex = i
                                distance = d
                            End If
                        End If
                    End If
                End If
            Next i
        End If
        If foundPointIndex < 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>検索点から垂直・水平方向で最も近い接続点を検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="searchRect">検索矩形。</param>
    ''' <param name="searchPageLink">ページリンクの機能点だけを検索するかを表す値。</param>
    ''' <param name="foundXPoints">X方向で見つかった点の一覧。</param>
    ''' <param name="foundXDistance">X方向の距離。</param>
    ''' <param name="foundYPoints">Y方向で見つかった点の一覧。</param>
    ''' <param name="foundYDistance">Y方向の距離。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchRightAngleNearConnectPoint(ByRef searchPoint As SdoPoint, _
                                                                 ByRef searchRect As SdoRectRegion, _
                                                                 ByVal searchPageLink As Boolean, _
                                                                 ByRef foundXPoints As List(Of SdoPoint), _
                                                                 ByRef foundXDistance As Double, _
                                                                 ByRef foundYPoints As List(Of SdoPoint), _
                                                                 ByRef foundYDistance As Double) As Boolean
        ' X and Y are searched independently. A connect point is an X candidate when its X lies
        ' within the rectangle's X range, whatever its Y, and likewise for Y, so the lists hold
        ' the points whose X or Y is nearest to the search point's.
        If foundXPoints Is Nothing Then
            foundXPoints = New List(Of SdoPoint)
        Else
            foundXPoints.Clear()
        End If
        foundXDistance = Double.MaxValue
        If foundYPoints Is Nothing Then
            foundYPoints = New List(Of SdoPoint)
        Else
            foundYPoints.Clear()
        End If
        foundYDistance = Double.MaxValue
        Dim ret As Boolean
        If Me.Layer.CanPointSearch Then
            Dim fp As SdoFunctionPoint
            Dim i As Integer
            Dim distanceX, distanceY As Double
            For i = 0 To Me.FunctionPoints.Count - 1
                fp = Me.FunctionPoints.Item(i)
                If fp.Type = SdoFunctionPointTypes.ConnectPoint Then
                    If Not searchPageLink OrElse searchPageLink AndAlso fp.PageLink Then
                        If searchRect.InPointX(fp.Location.X) Then
                            ' Distances are rounded with GetRoundPointValue before comparing, so
                            ' near-equal distances can tie. A smaller distance restarts the list
                            ' and an equal one is appended; for example, points at X distances 3,
                            ' 1 and 1 end with the last two.
                            distanceX = SdoPoint.GetRoundPointValue(Math.Abs(searchPoint.X - fp.Location.X))
                            If distanceX < foundXDistance Then
                                foundXPoints.Clear()
                                foundXPoints.Add(fp.Location)
                                foundXDistance = distanceX
                            ElseIf distanceX = foundXDistance Then
                                foundXPoints.Add(fp.Location)
                            End If
                        End If
                        If searchRect.InPointY(fp.Location.Y) Then
                            distanceY = SdoPoint.GetRoundPointValue(Math.Abs(searchPoint.Y - fp.Location.Y))
                            If distanceY < foundYDistance Then
                                foundYPoints.Clear()
                                foundYPoints.Add(fp.Location)
                                foundYDistance = distanceY
                            ElseIf distanceY = foundYDistance Then
                                foundYPoints.Add(fp.Location)
                            End If
                        End If
                    End If
                End If
            Next i
        End If
        ' The result is True when either axis found something, and the two lists can differ in
        ' length.
        ret = False
        If foundXPoints.Count <> 0 Then
            ret = True
        End If
        If foundYPoints.Count <> 0 Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>指定された点を端点、中間点、中心点に含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchPointTip(ByRef searchPoint As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        ' foundPoint defaults to the search point itself, so on a miss the caller gets its own
        ' point back.
        Dim ret As Boolean = False
        foundPoint = searchPoint
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If
        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim searchRect As New SdoRectRegion( _
            searchPoint.X - lenL, _
            searchPoint.Y - lenH, _
            searchPoint.X + lenL, _
            searchPoint.Y + lenH _
            )
        Dim i, j, k As Integer
        Select Case Me.ShapeType
            Case SdoShapeTypes.線分, _
            SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.長方形, _
            SdoShapeTypes.イメージ, SdoShapeTypes.領域, SdoShapeTypes.グループ
                ' Every outer work point is a candidate, followed by every point of the counted
                ' child rings. The first one inside the box wins, not the nearest.
                With Me.WorkDatas
                    For i = 0 To .Count - 1
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            foundPoint = .Item(i)
                            ret = True
                            Exit For
                        End If
                    Next i
                End With
                If ret Then
                    Return ret
                End If
                For j = 0 To Me.WorkDataChildCount - 1
                    With Me.WorkDataChilds(j)
                        For k = 0 To .Count - 1
                            If SdoTools.PointInRect(searchRect, .Item(k).X, .Item(k).Y) Then
                                foundPoint = .Item(k)
                                ret = True
                                ' Pushing j past the end makes the outer loop finish once Exit For
                                ' has left the inner loop.
                                j = Me.WorkDataChildCount
                                Exit For
                            End If
                        Next k
                    End With
                Next j
            Case SdoShapeTypes.円, SdoShapeTypes.楕円
                With Me.WorkDatas
                    ' Only the quadrant points are tested: stepping by Count\4 over 64 work points
                    ' visits indices 0, 16, 32 and 48.
                    For i = 0 To .Count - 1 Step .Count \ 4
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            foundPoint = .Item(i)
                            ret = True
                            Exit For
                        End If
                    Next i
                End With
            Case SdoShapeTypes.スプライン, SdoShapeTypes.円弧
                With Me.WorkDatas
                    ' Only the two ends are tested: a step of Count−1 visits index 0 and the last
                    ' index, for example 0 and 9 for 10 points. Max(1, …) keeps the step positive
                    ' when there is a single point.
                    For i = 0 To .Count - 1 Step Math.Max(1, .Count - 1)
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            foundPoint = .Item(i)
                            ret = True
                            Exit For
                        End If
                    Next i
                End With
        End Select
        Return ret
    End Function

    ''' <summary>指定された点を端点、中間点、中心点であれば中点に含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchPointMiddle(ByRef searchPoint As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        Dim ret As Boolean = False
        foundPoint = searchPoint
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If
        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim searchRect As New SdoRectRegion( _
            searchPoint.X - lenL, _
            searchPoint.Y - lenH, _
            searchPoint.X + lenL, _
            searchPoint.Y + lenH _
            )
        Dim i, j, k As Integer
        Dim midP, midPD As SdoPoint
        Select Case Me.ShapeType
            Case SdoShapeTypes.線分, SdoShapeTypes.長方形, SdoShapeTypes.テキスト, _
            SdoShapeTypes.イメージ, SdoShapeTypes.領域, SdoShapeTypes.グループ
                ' Midpoints of consecutive outer work points come first, then the closing edge's
                ' midpoint when closed, then each counted child ring's edges including its closing
                ' edge.
                For i = 0 To Me.WorkDatas.Count - 2
                    midP = SdoTools.GetMiddlePoint(Me.WorkDatas.Item(i), Me.WorkDatas.Item(i + 1))
                    If SdoTools.PointInRect(searchRect, midP.X, midP.Y) Then
                        foundPoint = midP
                        ret = True
                        Exit For
                    End If
                Next i
                If Not ret Then
                    If Me.Closed Then
                        midPD = SdoTools.GetMiddlePoint(Me.WorkDatas.Item(Me.WorkDatas.Count - 1), Me.WorkDatas.Item(0))
                        If SdoTools.PointInRect(searchRect, midPD.X, midPD.Y) Then
                            foundPoint = midPD
                            ret = True
                        End If
                    End If
                End If
                If ret Then
                    Return ret
                End If
                For j = 0 To Me.WorkDataChildCount - 1
                    With Me.WorkDataChilds(j)
                        For k = 0 To .Count - 2
                            midP = SdoTools.GetMiddlePoint(.Item(k), .Item(k + 1))
                            If SdoTools.PointInRect(searchRect, midP.X, midP.Y) Then
                                foundPoint = midP
                                ret = True
                                j = Me.WorkDataChildCount
                                Exit For
                            End If
                        Next k
                        If Not ret Then
                            midPD = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
                            If SdoTools.PointInRect(searchRect, midPD.X, midPD.Y) Then
                                foundPoint = midPD
                                ret = True
                                j = Me.WorkDataChildCount
                            End If
                        End If
                    End With
                Next j
            Case SdoShapeTypes.円弧
                Dim oMiddlePoint As SdoPoint
                ' The arc's middle is taken from the third edit handle, which CreateEditHandles
                ' places halfway along the arc, so the arc must have its handles built.
                If Me._editHandles.Count >= 3 Then
                    oMiddlePoint = Me._editHandles.Item(2).Point
                    If SdoTools.PointInRect(searchRect, oMiddlePoint.X, oMiddlePoint.Y) Then
                        foundPoint = oMiddlePoint
                        ret = True
                    End If
                End If
            Case SdoShapeTypes.円, SdoShapeTypes.楕円
                With Me.WorkDatas
                    ' Starting at Count\8 and stepping by Count\4 picks the points halfway between
                    ' the quadrant points, for example 8, 24, 40 and 56 out of 64.
                    For i = .Count \ 8 To .Count - 1 Step .Count \ 4
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            foundPoint = .Item(i)
                            ret = True
                            Exit For
                        End If
                    Next i
                End With
            Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                ' Polylines use Vertexes rather than WorkDatas, so the midpoints are taken between
                ' the stored vertices.
                With Me.Vertexes
                    For i = 0 To .Count - 2
                        midP = SdoTools.GetMiddlePoint(.Item(i), .Item(i + 1))
                        If SdoTools.PointInRect(searchRect, midP.X, midP.Y) Then
                            foundPoint = midP
                            ret = True
                            Exit For
                        End If
                    Next i
                    If Not ret Then
                        If Me.Closed Then
                            midPD = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
                            If SdoTools.PointInRect(searchRect, midPD.X, midPD.Y) Then
                                foundPoint = midPD
                                ret = True
                            End If
                        End If
                    End If
                End With
        End Select
        Return ret
    End Function

    ''' <summary>指定された点を端点、中間点、中心点であれば中心点に含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchPointCenter(ByRef searchPoint As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        Dim ret As Boolean = False
        foundPoint = searchPoint
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If
        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim searchRect As New SdoRectRegion( _
            searchPoint.X - lenL, _
            searchPoint.Y - lenH, _
            searchPoint.X + lenL, _
            searchPoint.Y + lenH _
            )
        Dim centerP As SdoPoint
        Select Case Me.ShapeType
            Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, _
            SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
                ' Box centers are the pin plus the offset to CenterMiddle. GetPinOffset already
                ' includes the rotation, so the center is correct for rotated shapes too.
                centerP = Me._pin
                centerP.Offset(Me.GetPinOffset(SdoShapePinTypes.CenterMiddle))
                If SdoTools.PointInRect(searchRect, centerP.X, centerP.Y) Then
                    foundPoint = centerP
                    ret = True
                End If
            ' Arcs, circles, reference points and points use their stored Center directly.
            Case SdoShapeTypes.円弧, SdoShapeTypes.円, SdoShapeTypes.図面基準点, SdoShapeTypes.点
                If SdoTools.PointInRect(searchRect, Me.Center.X, Me.Center.Y) Then
                    foundPoint = Me.Center
                    ret = True
                End If
        End Select
        Return ret
    End Function

    ''' <summary>直線状の１点を含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchPointOnLine(ByRef searchPoint As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        ' Overload that discards the segment ends.
        Return Me.SearchPointOnLine(searchPoint, foundPoint, New SdoPoint(0, 0), New SdoPoint(0, 0))
    End Function
    ''' <summary>直線状の１点を含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchPoint">検索点座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <param name="foundLinePoint1">近傍直線の始点。</param>
    ''' <param name="foundLinePoint2">近傍直線の終点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchPointOnLine(ByRef searchPoint As SdoPoint, _
                                      ByRef foundPoint As SdoPoint, _
                                      ByRef foundLinePoint1 As SdoPoint, _
                                      ByRef foundLinePoint2 As SdoPoint) As Boolean
        Dim ret As Boolean = False
        foundPoint = searchPoint
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If

        ' The tolerance box here is built from 8 rather than the 10 used by the point snaps.
        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(8)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(8)
        Dim searchRectOptimize As New SdoRectRegion( _
            searchPoint.X - lenL, _
            searchPoint.Y - lenH, _
            searchPoint.X + lenL, _
            searchPoint.Y + lenH _
            )

        Dim i, ii, iii, j, jj, jjj, k As Integer
        With Me.WorkDatas
            i = 0
            ii = 0
            ' Segment walk with i trailing iii. Closed shapes start with the closing edge (last,
            ' 0) and continue with 0–1, 1–2 and so on; open shapes start at 0–1. For example,
            ' closed points A, B, C are tested as CA, AB, BC.
            If Me.Closed Then
                i = .Count - 1
                ii = 0
            Else
                i = 0
                ii = 1
            End If
            For iii = ii To .Count - 1
                If SdoTools.LineInRect(searchRectOptimize, .Item(i), .Item(iii)) Then
                    ' The reported point is the point on that segment nearest to the search point,
                    ' and the segment's two ends are returned with it.
                    foundPoint = SdoTools.GetPointNearDistanceLine( _
                                searchPoint.X, _
                                searchPoint.Y, _
                                .Item(i), _
                                .Item(iii) _
                                )
                    foundLinePoint1 = .Item(i)
                    foundLinePoint2 = .Item(iii)
                    ret = True
                    Exit For
                End If
                i = iii
            Next iii
        End With
        If Not ret Then
            For j = 0 To Me.WorkDataChildCount - 1
                With Me.WorkDataChilds(j)
                    jj = 0
                    jjj = 0
                    ' Child rings are always walked as closed, starting with their closing edge,
                    ' whatever Closed says.
                    jj = .Count - 1
                    jjj = 0
                    For k = jjj To .Count - 1
                        If SdoTools.LineInRect(searchRectOptimize, .Item(jj), .Item(k)) Then
                            foundPoint = SdoTools.GetPointNearDistanceLine( _
                                        searchPoint.X, _
                                        searchPoint.Y, _
                                        .Item(jj), _
                                        .Item(k) _
                                        )
                            foundLinePoint1 = .Item(jj)
                            foundLinePoint2 = .Item(k)
                            ret = True
                            j = Me.WorkDataChildCount
                            Exit For
                        End If
                        jj = k
                    Next k
                End With
            Next j
        End If
        Return ret
    End Function

    ''' <summary>指定された点を直線の先端に含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchStartP">検索線始点座標（論理座標）。</param>
    ''' <param name="searchEndP">検索線先端座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchLineTip(ByRef searchStartP As SdoPoint, _
                                      ByRef searchEndP As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        ' Snaps along a guide line: a candidate has to lie both in the box around the guide's end
        ' point and on the line from the guide's start to extendP, the point GetLineExtend derives
        ' from the guide and lenL.
        Dim ret As Boolean = False
        foundPoint = searchEndP
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If

        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchStartP, searchEndP, lenL)
        Dim searchRect As New SdoRectRegion( _
            searchEndP.X - lenL, _
            searchEndP.Y - lenH, _
            searchEndP.X + lenL, _
            searchEndP.Y + lenH _
            )
        Dim i, j, k, ii As Integer
        ' The candidate sets are the same as in SearchPointTip, except that text shapes also
        ' belong to the polygonal group here.
        Select Case Me.ShapeType
            Case SdoShapeTypes.線分, _
                SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.長方形, _
                SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.領域, SdoShapeTypes.グループ
                With Me.WorkDatas
                    For i = 0 To .Count - 1
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            If SdoTools.PointOnLine(.Item(i), searchStartP, extendP) Then
                                foundPoint = .Item(i)
                                ret = True
                                Exit For
                            End If
                        End If
                    Next i
                End With
                If ret Then
                    Return ret
                End If
                For j = 0 To Me.WorkDataChildCount - 1
                    With Me.WorkDataChilds(j)
                        For k = 0 To .Count - 1
                            If SdoTools.PointInRect(searchRect, .Item(k).X, .Item(k).Y) Then
                                If SdoTools.PointOnLine(.Item(k), searchStartP, extendP) Then
                                    foundPoint = .Item(k)
                                    ret = True
                                    j = Me.WorkDataChildCount
                                    Exit For
                                End If
                            End If
                        Next k
                    End With
                Next j
            Case SdoShapeTypes.円, SdoShapeTypes.楕円
                With Me.WorkDatas
                    For i = 0 To .Count - 1 Step .Count \ 4
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            If SdoTools.PointOnLine(.Item(i), searchStartP, extendP) Then
                                foundPoint = .Item(i)
                                ret = True
                                Exit For
                            End If
                        End If
                    Next i
                End With
            Case SdoShapeTypes.スプライン, SdoShapeTypes.円弧
                With Me.WorkDatas
                    For ii = 0 To .Count - 1 Step Math.Max(1, .Count - 1)
                        If SdoTools.PointInRect(searchRect, .Item(ii).X, .Item(ii).Y) Then
                            If SdoTools.PointOnLine(.Item(ii), searchStartP, extendP) Then
                                foundPoint = .Item(ii)
                                ret = True
                                Exit For
                            End If
                        End If
                    Next ii
                End With
        End Select
        Return ret
    End Function

    ''' <summary>指定された点を中間点に含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchStartP">検索線始点座標（論理座標）。</param>
    ''' <param name="searchEndP">検索線先端座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchLineMiddle(ByRef searchStartP As SdoPoint, _
                                      ByRef searchEndP As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        ' Midpoint variant of SearchLineTip: the candidates are the same midpoints as in
        ' SearchPointMiddle, and each also has to lie on the guide line.
        Dim ret As Boolean = False
        foundPoint = searchEndP
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If

        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchStartP, searchEndP, lenL)
        Dim searchRect As New SdoRectRegion( _
            searchEndP.X - lenL, _
            searchEndP.Y - lenH, _
            searchEndP.X + lenL, _
            searchEndP.Y + lenH _
            )
        Dim i, j, k As Integer
        Dim midP, midPD As SdoPoint
        Select Case Me.ShapeType
            Case SdoShapeTypes.線分, SdoShapeTypes.長方形, SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.領域, SdoShapeTypes.グループ
                With Me.WorkDatas
                    For i = 0 To .Count - 2
                        midP = SdoTools.GetMiddlePoint(.Item(i), .Item(i + 1))
                        If SdoTools.PointInRect(searchRect, midP.X, midP.Y) Then
                            If SdoTools.PointOnLine(midP, searchStartP, extendP) Then
                                foundPoint = midP
                                ret = True
                                Exit For
                            End If
                        End If
                    Next i
                    If Not ret Then
                        If Me.Closed Then
                            midPD = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
                            If SdoTools.PointInRect(searchRect, midPD.X, midPD.Y) Then
                                If SdoTools.PointOnLine(midPD, searchStartP, extendP) Then
                                    foundPoint = midPD
                                    ret = True
                                End If
                            End If
                        End If
                    End If
                End With
                If ret Then
                    Return ret
                End If
                For j = 0 To Me.WorkDataChildCount - 1
                    With Me.WorkDataChilds(j)
                        For k = 0 To .Count - 2
                            midP = SdoTools.GetMiddlePoint(.Item(k), .Item(k + 1))
                            If SdoTools.PointInRect(searchRect, midP.X, midP.Y) Then
                                If SdoTools.PointOnLine(midP, searchStartP, extendP) Then
                                    foundPoint = midP
                                    ret = True
                                    j = Me.WorkDataChildCount
                                    Exit For
                                End If
                            End If
                        Next k
                        If Not ret Then
                            midPD = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
                            If SdoTools.PointInRect(searchRect, midPD.X, midPD.Y) Then
                                If SdoTools.PointOnLine(midPD, searchStartP, extendP) Then
                                    foundPoint = midPD
                                    ret = True
                                    j = Me.WorkDataChildCount
                                End If
                            End If
                        End If
                    End With
                Next j
            ' The arc's middle again comes from the third edit handle, so an arc without built
            ' handles cannot snap here.
            Case SdoShapeTypes.円弧
                Dim oMiddlePoint As SdoPoint
                If Me._editHandles.Count >= 3 Then
                    oMiddlePoint = Me._editHandles.Item(2).Point
                    If SdoTools.PointInRect(searchRect, oMiddlePoint.X, oMiddlePoint.Y) Then
                        If SdoTools.PointOnLine(oMiddlePoint, searchStartP, extendP) Then
                            foundPoint = oMiddlePoint
                            ret = True
                        End If
                    End If
                End If
            Case SdoShapeTypes.円, SdoShapeTypes.楕円
                With Me.WorkDatas
                    For i = .Count \ 8 To .Count - 1 Step .Count \ 4
                        If SdoTools.PointInRect(searchRect, .Item(i).X, .Item(i).Y) Then
                            If SdoTools.PointOnLine(.Item(i), searchStartP, extendP) Then
                                foundPoint = .Item(i)
                                ret = True
                                Exit For
                            End If
                        End If
                    Next i
                End With
            Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                With Me.Vertexes
                    For i = 0 To .Count - 2
                        midP = SdoTools.GetMiddlePoint(.Item(i), .Item(i + 1))
                        If SdoTools.PointInRect(searchRect, midP.X, midP.Y) Then
                            If SdoTools.PointOnLine(midP, searchStartP, extendP) Then
                                foundPoint = midP
                                ret = True
                                Exit For
                            End If
                        End If
                    Next i
                    If Not ret Then
                        If Me.Closed Then
                            midPD = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
                            If SdoTools.PointInRect(searchRect, midPD.X, midPD.Y) Then
                                If SdoTools.PointOnLine(midPD, searchStartP, extendP) Then
                                    foundPoint = midPD
                                    ret = True
                                End If
                            End If
                        End If
                    End If
                End With
        End Select
        Return ret
    End Function

    ''' <summary>直線上の点であれば中心点に含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchStartP">検索線始点座標（論理座標）。</param>
    ''' <param name="searchEndP">検索線先端座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchLineCenter(ByRef searchStartP As SdoPoint, _
                                      ByRef searchEndP As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        ' Center variant of SearchLineTip: the candidates are the same centers as in
        ' SearchPointCenter, and each also has to lie on the guide line.
        Dim ret As Boolean = False
        foundPoint = searchEndP
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If

        Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(10)
        Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(10)
        Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchStartP, searchEndP, lenL)
        Dim searchRect As New SdoRectRegion( _
            searchEndP.X - lenL, _
            searchEndP.Y - lenH, _
            searchEndP.X + lenL, _
            searchEndP.Y + lenH _
            )

        Dim centerP As SdoPoint
        Select Case Me.ShapeType
            Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, _
                SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
                centerP = Me._pin
                centerP.Offset(Me.GetPinOffset(SdoShapePinTypes.CenterMiddle))
                If SdoTools.PointInRect(searchRect, centerP.X, centerP.Y) Then
                    If SdoTools.PointOnLine(centerP, searchStartP, extendP) Then
                        foundPoint = centerP
                        ret = True
                    End If
                End If
            Case SdoShapeTypes.円弧, SdoShapeTypes.円, SdoShapeTypes.図面基準点, SdoShapeTypes.点
                If SdoTools.PointInRect(searchRect, Me.Center.X, Me.Center.Y) Then
                    If SdoTools.PointOnLine(Me.Center, searchStartP, extendP) Then
                        foundPoint = Me.Center
                        ret = True
                    End If
                End If
        End Select
        Return ret
    End Function

    ''' <summary>線状の検索線の１点との交点を含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchStartP">検索線始点座標（論理座標）。</param>
    ''' <param name="searchEndP">検索線先端座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchLineOnLine(ByRef searchStartP As SdoPoint, _
                                      ByRef searchEndP As SdoPoint, _
                                      ByRef foundPoint As SdoPoint) As Boolean
        ' Overload that discards the segment ends.
        Return Me.SearchLineOnLine(searchStartP, searchEndP, foundPoint, New SdoPoint(0, 0), New SdoPoint(0, 0))
    End Function
    ''' <summary>線状の検索線の１点との交点を含む図面オブジェクトコードを検索する。</summary>
    ''' <param name="searchStartP">検索線始点座標（論理座標）。</param>
    ''' <param name="searchEndP">検索線先端座標（論理座標）。</param>
    ''' <param name="foundPoint">見つかった点。</param>
    ''' <param name="foundLinePoint1">交点を含む線分始点座標。</param>
    ''' <param name="foundLinePoint2">交点を含む線分終点座標。</param>
    ''' <returns>見つかればTrue。</returns>
    Public Overridable Function SearchLineOnLine(ByRef searchStartP As SdoPoint, _
                                      ByRef searchEndP As SdoPoint, _
                                      ByRef foundPoint As SdoPoint, _
                                      ByRef foundLinePoint1 As SdoPoint, _
                                      ByRef foundLinePoint2 As SdoPoint) As Boolean
        ' Groups are excluded first. Of the remaining types, text, reference points and points
        ' fall through the Select below and never match.
        Dim ret As Boolean = False
        foundPoint = searchEndP
        If Me.ShapeType = SdoShapeTypes.グループ Then
            Return ret
        End If
        If Not Me.Layer.CanPointSearch Then
            Return ret
        End If

        Dim i, ii, iii, j, jj, jjj, jjjj As Integer
        Dim intersectP As SdoPoint
        With Me
            Select Case .ShapeType
                Case SdoShapeTypes.線分, SdoShapeTypes.円弧, SdoShapeTypes.スプライン, _
                SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.長方形, _
                SdoShapeTypes.円, SdoShapeTypes.楕円, SdoShapeTypes.領域, SdoShapeTypes.イメージ
                    Dim lenL As Double = Me.Page.ScreenGraphics.GetWorldWidth(8)
                    Dim lenH As Double = Me.Page.ScreenGraphics.GetWorldHeight(8)
                    Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchStartP, searchEndP, lenL)
                    Dim searchRect As New SdoRectRegion( _
                        searchEndP.X - lenL, _
                        searchEndP.Y - lenH, _
                        searchEndP.X + lenL, _
                        searchEndP.Y + lenH _
                        )
                    With .WorkDatas
                        i = 0
                        ii = 0
                        If Me.Closed Then
                            i = .Count - 1
                            ii = 0
                        Else
                            i = 0
                            ii = 1
                        End If
                        For iii = ii To .Count - 1
                            ' If the guide's end point already lies on the segment, that point is
                            ' the answer. Otherwise the segment is intersected with the guide from
                            ' its start to extendP, and the intersection has to fall inside the
                            ' box around the end point.
                            If SdoTools.PointOnLine(searchEndP, .Item(i), .Item(iii)) Then
                                If SdoTools.PointInRect(searchRect, searchEndP) Then
                                    foundPoint = searchEndP
                                    foundLinePoint1 = .Item(i)
                                    foundLinePoint2 = .Item(iii)
                                    ret = True
                                    Exit For
                                End If
                            Else
                                intersectP = New SdoPoint
                                If SdoTools.GetLineIntersectPoint(.Item(i), .Item(iii), searchStartP, extendP, intersectP) Then
                                    If SdoTools.PointInRect(searchRect, intersectP) Then
                                        foundPoint = intersectP
                                        foundLinePoint1 = .Item(i)
                                        foundLinePoint2 = .Item(iii)
                                        ret = True
                                        Exit For
                                    End If
                                End If
                            End If
                            ' The segment walk follows SearchPointOnLine: closed shapes start with
                            ' the closing edge and child rings are always treated as closed.
                            i = iii
                        Next iii
                    End With

                    If Not ret Then
                        For j = 0 To .WorkDataChildCount - 1
                            With .WorkDataChilds(j)
                                jj = 0
                                jjj = 0
                                jj = .Count - 1
                                jjj = 0
                                For jjjj = jjj To .Count - 1
                                    If SdoTools.PointOnLine(searchEndP, .Item(jj), .Item(jjjj)) Then
                                        If SdoTools.PointInRect(searchRect, searchEndP) Then
                                            foundPoint = searchEndP
                                            foundLinePoint1 = .Item(jj)
                                            foundLinePoint2 = .Item(jjjj)
                                            ret = True
                                            j = Me.WorkDataChildCount
                                            Exit For
                                        End If
                                    Else
                                        intersectP = New SdoPoint
                                        If SdoTools.GetLineIntersectPoint(.Item(jj), .Item(jjjj), searchStartP, extendP, intersectP) Then
                                            If SdoTools.PointInRect(searchRect, intersectP) Then
                                                foundPoint = intersectP
                                                foundLinePoint1 = .Item(jj)
                                                foundLinePoint2 = .Item(jjjj)
                                                ret = True
                                                j = Me.WorkDataChildCount
                                                Exit For
                                            End If
                                        End If
                                    End If
                                    jj = jjjj
                                Next jjjj
                            End With
                        Next j
                    End If
            End Select
        End With
        Return ret
    End Function

    ''' <summary>指定された座標点がこの図面の領域内かを調べる。</summary>
    ''' <param name="point">点座標（論理座標）。</param>
    ''' <returns>領域内ならTrue。</returns>
    Public Overridable Function PointInRegion(ByRef point As SdoPoint) As Boolean
        ' Regions treat child rings as holes: a point inside any non-empty counted child ring is
        ' outside the shape even when it is inside the outer ring. Other closed shapes test only
        ' the outer ring, and open shapes or shapes with no work points return False.
        Dim pointed As Boolean = False
        Dim j As Integer
        With Me
            If .WorkDatas.Count = 0 Then
                GoTo Exit_Proc
            End If
            If .ShapeType = SdoShapeTypes.領域 Then
                Dim holePointed As Boolean = False
                For j = 0 To .WorkDataChildCount - 1
                    If .WorkDataChilds(j).Count = 0 Then
                        Continue For
                    End If
                    If SdoTools.PointInPolygon(.WorkDataChilds(j), _
                            point.X, point.Y) Then
                        holePointed = True
                        Exit For
                    End If
                Next j
                If Not holePointed Then
                    If SdoTools.PointInPolygon(.WorkDatas, _
                            point.X, point.Y) Then
                        pointed = True
                    End If
                End If
            ElseIf .Closed Then
                If SdoTools.PointInPolygon(.WorkDatas, _
                            point.X, point.Y) Then
                    pointed = True
                End If
            End If
        End With
Exit_Proc:
        Return pointed
    End Function

    ''' <summary>指定された矩形との関係が領域内かを調べる。</summary>
    ''' <param name="rect">矩形座標（論理座標）。</param>
    ''' <returns>領域内の一部ならTrue。</returns>
    Public Overridable Function RectInRegion(ByRef rect As SdoRectRegion) As Boolean
        ' Non-region shapes are true when RectInPolygon reports that the rectangle meets the outer
        ' polygon. For regions, the outer test is skipped when a child ring reports hohRet 1.
        Dim pointed As Boolean = False
        Dim j As Integer
        With Me
            If .WorkDatas.Count = 0 Then
                GoTo Exit_Proc
            End If
            If .ShapeType = SdoShapeTypes.領域 Then
                Dim hohRet As Integer = 0
                For j = 0 To .WorkDataChildCount - 1
                    If .WorkDataChilds(j).Count = 0 Then
                        Continue For
                    End If
                    If SdoTools.RectInPolygon(.WorkDataChilds(j), rect, hohRet) Then
                        If hohRet = 1 Then
                            ' 全部内側なら穴では無い可能性が高い
                            Exit For
                        End If
                    End If
                Next j
                If hohRet <> 1 Then
                    ' 穴（では無い可能性の方が高い）なら
                    If SdoTools.RectInPolygon(.WorkDatas, rect) Then
                        pointed = True
                    End If
                End If
            Else
                If SdoTools.RectInPolygon(.WorkDatas, rect) Then
                    pointed = True
                End If
            End If
        End With
Exit_Proc:
        Return pointed
    End Function

    ''' <summary>指定された位置に頂点を離散挿入する。</summary>
    ''' <param name="p">挿入する頂点の座標（論理座標）。</param>
    ''' <returns>挿入した頂点のindex番号。</returns>
    Public Overridable Function VertexPointNearInsert(ByVal p As SdoPoint) As Integer
        ' Finds the vertex segment whose nearest point to p is closest. For vertices (0,0),
        ' (10,0), (10,10) and p at (9,5), the distances are 5 and 1, so p is inserted at index 2.
        ' The first segment wins ties. The return value is the segment's start index, 1 in this
        ' example, and −1 with fewer than two vertices.
        Dim ret As Integer = -1
        With Me
            Dim distance As Double = 0
            Dim i As Integer
            Dim d As Double
            For i = 0 To .Vertexes.Count - 2
                Dim nearP As SdoPoint = SdoTools.GetPointNearDistanceLine(p.X, p.Y, _
                    .Vertexes.Item(i), .Vertexes.Item(i + 1))
                d = SdoTools.GetPointDistance(nearP.X, nearP.Y, p.X, p.Y)
                If i = 0 _
                OrElse d < distance Then
                    distance = d
                    ret = i
                End If
            Next i
            If ret >= 0 Then
                .Vertexes.Insert(ret + 1, p.X, p.Y)
                ' Refresh runs so that the derived data reflects the inserted vertex.
                .Refresh()
            End If
        End With
        Return ret
    End Function

#End Region '座標検索

#Region "回転と移動"

    ''' <summary>指定された中心点を基準に相対角度だけ回転する。</summary>
    ''' <param name="center">回転の中心点。</param>
    ''' <param name="relativeAngleRadians">相対回転角度（ラジアン）。</param>
    Public Overridable Sub RotationRelative(ByRef center As SdoPoint, ByVal relativeAngleRadians As Double)
        ' Children rotate first, about the same absolute center, and each is refreshed. This
        ' shape's own Refresh is not called here.
        Dim childShape As SdoShape
        Dim keyi As SdoShapeKeys
        Dim i, j, k, l As Integer
        With Me
            For Each keyi In .ChildShapeKeys
                childShape = Me._ownerCollection.Item(keyi)
                childShape.RotationRelative(center, relativeAngleRadians)
                childShape.Refresh()
            Next
            Select Case .ShapeDimension
                Case SdoShapeDimensions.次元2
                    ' A 2D shape with zero width and height is left in place, pin included.
                    ' Otherwise the pin orbits the center, and the shape's own angle advances only
                    ' when ParentAsync is off, so a detached child keeps its orientation while its
                    ' pin still moves.
                    If .Width <> 0 OrElse .Height <> 0 Then
                        ._pin = SdoTools.GetRotationPoint(._pin, center, relativeAngleRadians)
                        If Not .ParentAsync Then
                            ' Normalised in radians first, with degrees derived from that, so both
                            ' fields describe the same angle.
                            ._angleRadians = SdoMath.RepairRadians(._angleRadians + relativeAngleRadians)
                            ._angle = SdoMath.Degrees(._angleRadians)
                        End If
                    End If
                Case SdoShapeDimensions.次元0
                    ._pin = SdoTools.GetRotationPoint(._pin, center, relativeAngleRadians)
                    .Center = SdoTools.GetRotationPoint(.Center, center, relativeAngleRadians)
                ' 1D shapes put the rotation into their vertices and child-ring vertices and leave
                ' their angle fields unchanged. Arcs and circles also move their center;
                ' ArcStartAngle and ArcEndAngle follow because they are read from the rotated
                ' vertices.
                Case Else
                    ._pin = SdoTools.GetRotationPoint(._pin, center, relativeAngleRadians)
                    For j = 0 To .Vertexes.Count - 1
                        .Vertexes.Item(j) = SdoTools.GetRotationPoint(.Vertexes.Item(j), center, relativeAngleRadians)
                    Next j
                    For k = 0 To .VertexesChildCount - 1
                        For l = 0 To .VertexesChilds(k).Count - 1
                            .VertexesChilds(k).Item(l) = SdoTools.GetRotationPoint(.VertexesChilds(k).Item(l), center, relativeAngleRadians)
                        Next l
                    Next k
                    If .ShapeType = SdoShapeTypes.円弧 OrElse .ShapeType = SdoShapeTypes.円 Then
                        .Center = SdoTools.GetRotationPoint(.Center, center, relativeAngleRadians)
                    End If
            End Select
            ' Function points are rotated for every dimension, including 2D shapes whose box did
            ' not move.
            For i = 0 To .FunctionPoints.Count - 1
                .FunctionPoints.Item(i).Location = SdoTools.GetRotationPoint(.FunctionPoints.Item(i).Location, center, relativeAngleRadians)
            Next i
        End With
    End Sub

    ''' <summary>指定されたX座標を軸に左右反転する。</summary>
    ''' <param name="pinX">反転軸のX座標。</param>
    ''' <param name="ignoreSync">親の影響下から外れていても回転を反転するかを表す値。</param>
    Public Overridable Sub ReverseHorizon(ByVal pinX As Double, Optional ByVal ignoreSync As Boolean = False)
        ' Mirroring uses x′ = 2·pinX − x; for example, an axis at 10 maps x 3 to 17. Children are
        ' mirrored first, with ignoreSync False, and refreshed.
        Dim keyi As SdoShapeKeys
        Dim childShape As SdoShape
        Dim i, j, k As Integer
        Dim swapP As SdoPoint
        With Me
            For Each keyi In .ChildShapeKeys
                childShape = Me._ownerCollection.Item(keyi)
                childShape.ReverseHorizon(pinX, False)
                childShape.Refresh()
            Next
            Select Case .ShapeDimension
                Case SdoShapeDimensions.次元0
                    .Center.X = pinX * 2 - .Center.X
                Case SdoShapeDimensions.次元1
                    For i = 0 To .Vertexes.Count - 1
                        .Vertexes.Item(i).X = pinX * 2 - .Vertexes.Item(i).X
                    Next i
                    For j = 0 To .VertexesChildCount - 1
                        For k = 0 To .VertexesChilds(j).Count - 1
                            .VertexesChilds(j).Item(k).X = pinX * 2 - .VertexesChilds(j).Item(k).X
                        Next k
                    Next j
                    Select Case .ShapeType
                        ' Mirroring reverses the arc's direction, so the start and end vertices
                        ' are swapped to describe the same curve; the center is mirrored with
                        ' them.
                        Case SdoShapeTypes.円弧
                            .Center.X = pinX * 2 - .Center.X
                            swapP = .Vertexes.Item(0)
                            .Vertexes.Item(0) = .Vertexes.Item(1)
                            .Vertexes.Item(1) = swapP
                        Case SdoShapeTypes.円
                            .Center.X = pinX * 2 - .Center.X
                    End Select
                Case SdoShapeDimensions.次元2
                    ' A 2D shape mirrors only its pin. Its box is flipped by negating the angle
                    ' and swapping left and right pin types, so RightBottom becomes LeftBottom;
                    ' center pin types need no swap.
                    ._pin.X = pinX * 2 - ._pin.X
                    ' The angle and pin type are flipped for root shapes, for shapes that follow
                    ' their parent, or when ignoreSync forces it; a detached child only has its
                    ' pin mirrored.
                    If ._parentShapeKey = SdoShapeKeys.None _
                    OrElse Not .ParentAsync _
                    OrElse ignoreSync Then
                        ._angleRadians = -._angleRadians
                        ._angle = SdoMath.RepairDegrees(-._angle)
                        Select Case ._pinType
                            Case SdoShapePinTypes.LeftTop
                                ._pinType = SdoShapePinTypes.RightTop
                            Case SdoShapePinTypes.LeftMiddle
                                ._pinType = SdoShapePinTypes.RightMiddle
                            Case SdoShapePinTypes.LeftBottom
                                ._pinType = SdoShapePinTypes.RightBottom
                            Case SdoShapePinTypes.RightTop
                                ._pinType = SdoShapePinTypes.LeftTop
                            Case SdoShapePinTypes.RightMiddle
                                ._pinType = SdoShapePinTypes.LeftMiddle
                            Case SdoShapePinTypes.RightBottom
                                ._pinType = SdoShapePinTypes.LeftBottom
                        End Select
                    End If
            End Select
            For i = 0 To .FunctionPoints.Count - 1
                .FunctionPoints.Item(i).Location.X = pinX * 2 - .FunctionPoints.Item(i).Location.X
            Next i
        End With
    End Sub

    ''' <summary>指定されたY座標を軸に上下反転する。</summary>
    ''' <param name="pinY">反転軸のY座標。</param>
    ''' <param name="ignoreSync">親の影響下から外れていても回転を反転するかを表す値。</param>
    Public Overridable Sub ReverseVertical(ByVal pinY As Double, Optional ByVal ignoreSync As Boolean = False)
        ' Mirrors on Y with y′ = 2·pinY − y, following the same steps as ReverseHorizon; 2D pin
        ' types swap top and bottom, and the middle row stays as it is.
        Dim keyi As SdoShapeKeys
        Dim childShape As SdoShape
        Dim i, j, k As Integer
        Dim swapP As SdoPoint
        With Me
            For Each keyi In .ChildShapeKeys
                childShape = Me._ownerCollection.Item(keyi)
                childShape.ReverseVertical(pinY, False)
                childShape.Refresh()
            Next
            Select Case .ShapeDimension
                Case SdoShapeDimensions.次元0
                    .Center.Y = pinY * 2 - .Center.Y
                Case SdoShapeDimensions.次元1
                    For i = 0 To .Vertexes.Count - 1
                        .Vertexes.Item(i).Y = pinY * 2 - .Vertexes.Item(i).Y
                    Next i
                    For j = 0 To .VertexesChildCount - 1
                        For k = 0 To .VertexesChilds(j).Count - 1
                            .VertexesChilds(j).Item(k).Y = pinY * 2 - .VertexesChilds(j).Item(k).Y
                        Next k
                    Next j
                    Select Case .ShapeType
                        Case SdoShapeTypes.円弧
                            .Center.Y = pinY * 2 - .Center.Y
                            swapP = .Vertexes.Item(0)
                            .Vertexes.Item(0) = .Vertexes.Item(1)
                            .Vertexes.Item(1) = swapP
                        Case SdoShapeTypes.円
                            .Center.Y = pinY * 2 - .Center.Y
                    End Select
                Case SdoShapeDimensions.次元2
                    ._pin.Y = pinY * 2 - ._pin.Y
                    If ._parentShapeKey = SdoShapeKeys.None _
                    OrElse Not .ParentAsync _
                    OrElse ignoreSync Then
                        ' The angle is negated here as well, because a vertical mirror also
                        ' reverses the sense of rotation.
                        ._angleRadians = -._angleRadians
                        ._angle = SdoMath.RepairDegrees(-._angle)
                        Select Case ._pinType
                            Case SdoShapePinTypes.LeftTop
                                ._pinType = SdoShapePinTypes.LeftBottom
                            Case SdoShapePinTypes.LeftBottom
                                ._pinType = SdoShapePinTypes.LeftTop
                            Case SdoShapePinTypes.CenterTop
                                ._pinType = SdoShapePinTypes.CenterBottom
                            Case SdoShapePinTypes.CenterBottom
                                ._pinType = SdoShapePinTypes.CenterTop
                            Case SdoShapePinTypes.RightTop
                                ._pinType = SdoShapePinTypes.RightBottom
                            Case SdoShapePinTypes.RightBottom
                                ._pinType = SdoShapePinTypes.RightTop
                        End Select
                    End If
            End Select
            For i = 0 To .FunctionPoints.Count - 1
                .FunctionPoints.Item(i).Location.Y = pinY * 2 - .FunctionPoints.Item(i).Location.Y
            Next i
        End With
    End Sub

    ''' <summary>図面オブジェクトを子要素も含めて移動する。</summary>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Public Overridable Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double)
        ' Children move first and each is refreshed. 2D shapes move only their pin, 0D shapes only
        ' their center, and the others all their vertices, with regions also moving their pin and
        ' arcs and circles their center; function points always move. This shape's WorkDatas and
        ' RectRegion are not updated here.
        Dim keyi As SdoShapeKeys
        Dim childShape As SdoShape
        Dim i, j, k As Integer
        With Me
            For Each keyi In .ChildShapeKeys
                childShape = Me._ownerCollection.Item(keyi)
                childShape.MoveOffset(offsetX, offsetY)
                childShape.Refresh()
            Next
            Select Case .ShapeDimension
                Case SdoShapeDimensions.次元2
                    ._pin.X += offsetX
                    ._pin.Y += offsetY
                Case SdoShapeDimensions.次元0
                    .Center.X += offsetX
                    .Center.Y += offsetY
                Case Else
                    If .ShapeType = SdoShapeTypes.領域 Then
                        ._pin.X += offsetX
                        ._pin.Y += offsetY
                    End If
                    For i = 0 To .Vertexes.Count - 1
                        .Vertexes.Item(i).X += offsetX
                        .Vertexes.Item(i).Y += offsetY
                    Next i
                    For j = 0 To .VertexesChildCount - 1
                        For k = 0 To .VertexesChilds(j).Count - 1
                            .VertexesChilds(j).Item(k).X += offsetX
                            .VertexesChilds(j).Item(k).Y += offsetY
                        Next k
                    Next j
                    If .ShapeType = SdoShapeTypes.円弧 OrElse .ShapeType = SdoShapeTypes.円 Then
                        .Center.X += offsetX
                        .Center.Y += offsetY
                    End If
            End Select
            For i = 0 To .FunctionPoints.Count - 1
                .FunctionPoints.Item(i).Location.X += offsetX
                .FunctionPoints.Item(i).Location.Y += offsetY
            Next i
        End With
    End Sub

    ''' <summary>指定された中心点を基準に拡大縮小する。</summary>
    ''' <param name="pin">拡大縮小の基点座標。</param>
    ''' <param name="scaleXValue">x方向拡大率。</param>
    ''' <param name="scaleYValue">y方向拡大率。</param>
    Public Overridable Sub ChangeScale(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)
        ' Each coordinate is scaled about pin as x′ = pin.X + (x − pin.X)·sx; for example, pin 0,
        ' x 10 and sx 2 give 20. Children are scaled and refreshed first.
        Dim keyi As SdoShapeKeys
        Dim childShape As SdoShape
        With Me
            For Each keyi In .ChildShapeKeys
                childShape = Me._ownerCollection.Item(keyi)
                childShape.ChangeScale(pin, scaleXValue, scaleYValue)
                childShape.Refresh()
            Next
            Select Case .ShapeDimension
                Case SdoShapeDimensions.次元0
                    .Center.X = pin.X + (.Center.X - pin.X) * scaleXValue
                    .Center.Y = pin.Y + (.Center.Y - pin.Y) * scaleYValue
                Case SdoShapeDimensions.次元1
                    Dim i, ii, iii As Integer
                    For i = 0 To .Vertexes.Count - 1
                        .Vertexes.Item(i).X = pin.X + (.Vertexes.Item(i).X - pin.X) * scaleXValue
                        .Vertexes.Item(i).Y = pin.Y + (.Vertexes.Item(i).Y - pin.Y) * scaleYValue
                    Next i
                    For ii = 0 To .VertexesChildCount - 1
                        For iii = 0 To .VertexesChilds(ii).Count - 1
                            .VertexesChilds(ii).Item(iii).X = pin.X + (.VertexesChilds(ii).Item(iii).X - pin.X) * scaleXValue
                            .VertexesChilds(ii).Item(iii).Y = pin.Y + (.VertexesChilds(ii).Item(iii).Y - pin.Y) * scaleYValue
                        Next iii
                    Next ii
                    Select Case .ShapeType
                        Case SdoShapeTypes.円弧, SdoShapeTypes.円
                            .Center.X = pin.X + (.Center.X - pin.X) * scaleXValue
                            .Center.Y = pin.Y + (.Center.Y - pin.Y) * scaleYValue
                            ' The radius uses the X factor only, so a circle stays round under
                            ' unequal factors, while its center still uses both factors.
                            .Radius = .Radius * scaleXValue
                    End Select
                Case SdoShapeDimensions.次元2
                    ' 2D shapes scale their pin, Width and Height, while the angle stays
                    ' unchanged; Width and Height are multiplied directly, so a negative factor
                    ' makes them negative.
                    ._pin.X = pin.X + (._pin.X - pin.X) * scaleXValue
                    ._pin.Y = pin.Y + (._pin.Y - pin.Y) * scaleYValue
                    .Width = .Width * scaleXValue
                    .Height = .Height * scaleYValue
            End Select
            Dim k As Integer
            For k = 0 To .FunctionPoints.Count - 1
                .FunctionPoints.Item(k).Location.X = pin.X + (.FunctionPoints.Item(k).Location.X - pin.X) * scaleXValue
                .FunctionPoints.Item(k).Location.Y = pin.Y + (.FunctionPoints.Item(k).Location.Y - pin.Y) * scaleYValue
            Next
        End With
    End Sub

#End Region '回転と移動

#Region "親子構造プロパティメソッド"

    ''' <summary>親図面オブジェクトの子図面オブジェクトコードの一覧を更新する。</summary>
    ''' <param name="oldParentShape">変更前の親図面オブジェクト。</param>
    ''' <param name="newParentShape">変更後の親図面オブジェクト。</param>
    Protected Sub SetParentShape(ByVal oldParentShape As SdoShape, ByVal newParentShape As SdoShape)
        ' Keeps both parents' child lists consistent. The key is removed only if the old parent is
        ' still in the owner and lists this key, and added only if the new parent is in the owner
        ' and does not list it yet, so repeated calls never duplicate a key.
        If oldParentShape IsNot Nothing _
        AndAlso Me._ownerCollection.Contains(oldParentShape.Key) _
        AndAlso oldParentShape.ChildShapeKeys.Contains(Me.Key) Then
            oldParentShape.ChildShapeKeys.Remove(Me.Key)
            oldParentShape.Refresh()
        End If
        If newParentShape IsNot Nothing _
        AndAlso Me._ownerCollection.Contains(newParentShape.Key) _
        AndAlso Not newParentShape.ChildShapeKeys.Contains(Me.Key) Then
            newParentShape.ChildShapeKeys.Add(Me.Key)
            newParentShape.Refresh()
        End If
    End Sub

    ''' <summary>親の影響下にある最上位の親図面オブジェクトを取得する。</summary>
    ''' <returns>最上位の親図面オブジェクト。</returns>
    Public Overridable Function TopParent() As SdoShape
        ' Climbs while the current shape follows its parent and stops at the first ParentAsync
        ' shape or at a root. For example, with C under B under A and B marked ParentAsync, C
        ' returns B.
        Dim ret As SdoShape = Me
        Do While Not ret.ParentAsync AndAlso ret.ParentShapeKey <> SdoShapeKeys.None
            ret = Me._ownerCollection.Item(ret._parentShapeKey)
        Loop
        Return ret
    End Function

    ''' <summary>親の影響下にある最上位の親図面オブジェクトコードを取得する。</summary>
    ''' <returns>最上位の親図面オブジェクトコード。</returns>
    Public Overridable Function TopParentKey() As SdoShapeKeys
        Return Me.TopParent.Key
    End Function

    ''' <summary>最上位の親図面オブジェクトを取得する。</summary>
    ''' <returns>最上位の親図面オブジェクト。</returns>
    Public Overridable Function TopMost() As SdoShape
        ' Ignores ParentAsync and always climbs to the root; in the same example, C returns A.
        Dim ret As SdoShape = Me
        Do While ret._parentShapeKey <> SdoShapeKeys.None
            ret = Me._ownerCollection.Item(ret._parentShapeKey)
        Loop
        Return ret
    End Function

    ''' <summary>最上位の親図面オブジェクトコードを取得する。</summary>
    ''' <returns>最上位の親図面オブジェクトコード。</returns>
    Public Overridable Function TopMostKey() As SdoShapeKeys
        Return Me.TopMost.Key
    End Function

    ''' <summary>グループに属しているかを取得する。</summary>
    ''' <returns>グループに属していればTrue。</returns>
    Public Overridable Function IsGroup() As Boolean
        ' A group counts only when it has a parent itself. Any other shape counts when some
        ' ancestor is a group, and root shapes always return False.
        Dim ret As Boolean = False
        If Me._parentShapeKey <> SdoShapeKeys.None Then
            If Me.ShapeType = SdoShapeTypes.グループ Then
                ret = True
            Else
                Dim parentKey As SdoShapeKeys = Me._parentShapeKey
                Do
                    If Me._ownerCollection.Item(parentKey).ShapeType = SdoShapeTypes.グループ Then
                        ret = True
                        Exit Do
                    End If
                    If Me._ownerCollection.Item(parentKey)._parentShapeKey = SdoShapeKeys.None Then
                        Exit Do
                    End If
                    parentKey = Me._ownerCollection.Item(parentKey)._parentShapeKey
                Loop
            End If
        End If
        Return ret
    End Function

    ''' <summary>指定された図面オブジェクトコードを子要素として含んでいるかを取得する。</summary>
    ''' <param name="childShapeKey">トップ親チェインに含まれているか調べる図面オブジェクトコード。</param>
    ''' <returns>含まれているならTrue。</returns>
    ''' <remarks>自分自身の図面オブジェクトコードを指定した場合も含んでいるとTrueを返す。</remarks>
    Public Overridable Function ContainsChildShape(ByVal childShapeKey As SdoShapeKeys) As Boolean
        ' Walks up from the shape with childShapeKey through its parents and is True when this
        ' shape's key is met. For example, with A over B over C, A.ContainsChildShape(C) is True
        ' and C.ContainsChildShape(A) is False.
        Dim ret As Boolean = False
        If Me.Key = childShapeKey Then
            ret = True
        Else
            Dim oChildShape As SdoShape = Me._ownerCollection.Item(childShapeKey)
            If oChildShape._parentShapeKey <> SdoShapeKeys.None Then
                ret = Me.ContainsChildShape(oChildShape._parentShapeKey)
            Else
                ret = False
            End If
        End If
        Return ret
    End Function

    ''' <summary>表示順序のオブジェクト器内での入れ替え。</summary>
    ''' <param name="position">次の値のいずれか - 0=全面へ、n=n層前へ。</param>
    Public Overridable Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Position 0 calls SetOrderBack for this shape and then for each child in list order. Any
        ' other value first recurses into the children in reverse order and then calls
        ' SetOrderFront for this shape. Only zero versus nonzero matters here, and the value is
        ' passed down unchanged.
        Dim i, ii As Integer
        If position = 0 Then
            Me._ownerCollection.SetOrderBack(Me, Nothing)
            For i = 0 To Me.ChildShapeKeys.Count - 1
                Me._ownerCollection.Item(Me.ChildShapeKeys.Item(i)).ZOrder(position)
            Next i
        Else
            For ii = Me.ChildShapeKeys.Count - 1 To 0 Step -1
                Me._ownerCollection.Item(Me.ChildShapeKeys.Item(ii)).ZOrder(position)
            Next ii
            Me._ownerCollection.SetOrderFront(Me, Nothing)
        End If
    End Sub

#End Region '親子構造プロパティメソッド

#Region "選択"

    ''' <summary>図面オブジェクトを選択する。</summary>
    ''' <remarks>親の影響下にある場合は最上位の親図面オブジェクトから選択する。</remarks>
    Public Overridable Sub [Select]()
        ' A shape that follows its parent selects the whole tree starting from TopMost, the root,
        ' not from TopParent.
        If Me._parentShapeKey = SdoShapeKeys.None OrElse Me.ParentAsync Then
            Me.SelectSub(Me)
        Else
            Me.SelectSub(Me.TopMost)
        End If
    End Sub

    ''' <summary>指定された図面オブジェクトと子要素を選択する。</summary>
    ''' <param name="shape">選択する図面オブジェクト。</param>
    Protected Overridable Sub SelectSub(ByVal shape As SdoShape)
        ' Only roots and ParentAsync shapes are added, and only once; following descendants are
        ' visited but never added themselves.
        Dim i As Integer
        If Not shape.Selection.Contains(shape) Then
            If shape._parentShapeKey = SdoShapeKeys.None OrElse shape.ParentAsync Then
                shape.Selection.Add(shape)
            End If
        End If
        For i = 0 To shape.ChildShapeKeys.Count - 1
            shape.SelectSub(Me._ownerCollection.Item(shape.ChildShapeKeys.Item(i)))
        Next i
    End Sub

#End Region '選択

#Region "内部処理メソッド"

    ''' <summary>図面オブジェクトの内容を更新する。</summary>
    Public Overridable Sub Refresh()
        ' Order matters here. RefreshBefore runs first, then WorkDatas and every counted child
        ' ring are rotated about the pin by the current angle, and then RefreshAfter rebuilds the
        ' derived data. When WorkDatas is Nothing, the rotation and RefreshAfter are both skipped.
        Me.RefreshBefore()
        If Me.WorkDatas IsNot Nothing Then
            With Me
                Dim i As Integer
                .WorkDatas.Rotation(._pin, ._angleRadians)
                For i = 0 To .WorkDataChildCount - 1
                    .WorkDataChilds(i).Rotation(._pin, ._angleRadians)
                Next i
                Me.RefreshAfter()
            End With
        End If
    End Sub

    ''' <summary>図面オブジェクトの内容を更新した後の処理を行う。</summary>
    Protected Overridable Sub RefreshAfter()
        With Me
            ' Keeps the owner's index lists in step with this shape: its key is in
            ' StartingPointShapeKeys exactly when it is a drawing reference point, and in
            ' FunctionPointShapeKeys exactly when it has function points. After that the rectangle
            ' is rebuilt, then the edit handles.
            If .ShapeType = SdoShapeTypes.図面基準点 Then
                If Not Me._ownerCollection.StartingPointShapeKeys.Contains(Me.Key) Then
                    Me._ownerCollection.StartingPointShapeKeys.Add(Me.Key)
                End If
            ElseIf Me._ownerCollection.StartingPointShapeKeys.Contains(Me.Key) Then
                Me._ownerCollection.StartingPointShapeKeys.Remove(Me.Key)
            End If
            If .FunctionPoints.Count <> 0 Then
                If Not Me._ownerCollection.FunctionPointShapeKeys.Contains(Me.Key) Then
                    Me._ownerCollection.FunctionPointShapeKeys.Add(Me.Key)
                End If
            ElseIf Me._ownerCollection.FunctionPointShapeKeys.Contains(Me.Key) Then
                Me._ownerCollection.FunctionPointShapeKeys.Remove(Me.Key)
            End If
            Me.RefreshRangeRect()
            Me.CreateEditHandles()
        End With
    End Sub
    ''' <summary>図面オブジェクトの矩形範囲座標を更新する。</summary>
    Protected Overridable Sub RefreshRangeRect()
        With Me
            ' 0D shapes get a zero-size rectangle at their center, and shapes without work points
            ' get one at the origin. Optimize is applied in every case, which ContainsRectRegion's
            ' comparisons depend on.
            If .ShapeDimension = SdoShapeDimensions.次元0 Then
                .RectRegion.X1 = .Center.X
                .RectRegion.Y1 = .Center.Y
                .RectRegion.X2 = .Center.X
                .RectRegion.Y2 = .Center.Y
            ElseIf .WorkDatas.Count > 0 Then
                .RectRegion = .WorkDatas.GetRectRegion
            Else
                .RectRegion.X1 = 0
                .RectRegion.Y1 = 0
                .RectRegion.X2 = 0
                .RectRegion.Y2 = 0
            End If
            .RectRegion.Optimize()
        End With
    End Sub

    ''' <summary>作業用座標配列をクリアする。</summary>
    Protected Overridable Sub ClearWorkDatas()
        ' Empties the outer work list and drops every work ring, setting the count back to 0 so
        ' drawing and searching skip the rings.
        Me.WorkDatas.Clear()
        Array.Resize(Me.WorkDataChilds, 0)
        Me.WorkDataChildCount = 0
    End Sub

#End Region '内部処理メソッド

#Region "編集ハンドル"

    ''' <summary>図面オブジェクトの編集ハンドルを作成する。</summary>
    ''' <remarks>子要素の編集ハンドルも作成する。</remarks>
    Public Overridable Sub CreateEditHandles()
        ' The handle list is created once and then cleared and refilled on each call; what it
        ' holds depends on the shape type.
        If Me._editHandles Is Nothing Then
            Me._editHandles = New SdoShapeEditHandles
        End If
        With Me
            Select Case .ShapeType
                Case SdoShapeTypes.線分
                    Me._editHandles.Clear()
                    ' A line gets a start handle, an end handle and a move handle at the pin.
                    Me._editHandles.Add(SdoShapeEditHandleTypes.始点, .Vertexes.Item(0), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    Me._editHandles.Add(SdoShapeEditHandleTypes.終点, .Vertexes.Item(1), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    Me._editHandles.Add(SdoShapeEditHandleTypes.移動, ._pin, .MoveLocked, .SizeLocked, False, -1, False, Nothing)

                Case SdoShapeTypes.円弧 ' 円弧。
                    ' The middle handle sits at the mean of the start and end angles. When the end
                    ' is smaller than the start, 2π is added so the arc runs through angle zero;
                    ' for example, start 350° and end 10° give a middle of 360°, that is, the
                    ' point (Center.X + Radius, Center.Y).
                    Dim startAngle As Double = .ArcStartAngle
                    Dim endAngle As Double = .ArcEndAngle
                    If endAngle < startAngle Then
                        endAngle += (2 * Math.PI)
                    End If
                    Dim middleAngle As Double = (startAngle + endAngle) / 2
                    Dim middlePointW As New SdoPoint( _
                        .Center.X + .Radius, _
                        .Center.Y _
                        )
                    ' The middle point is found by rotating the angle-zero point on the circle
                    ' about the center by the middle angle.
                    Dim middlePoint As SdoPoint = SdoTools.GetRotationPoint(middlePointW, .Center, middleAngle)
                    Me._editHandles.Clear()
                    Me._editHandles.Add(SdoShapeEditHandleTypes.始点, .Vertexes.Item(0), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    Me._editHandles.Add(SdoShapeEditHandleTypes.終点, .Vertexes.Item(1), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    Me._editHandles.Add(SdoShapeEditHandleTypes.中心点, middlePoint, .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    Me._editHandles.Add(SdoShapeEditHandleTypes.移動, ._pin, .MoveLocked, .SizeLocked, False, -1, False, Nothing)

                Case SdoShapeTypes.楕円, SdoShapeTypes.長方形, SdoShapeTypes.イメージ
                    Me.CreateEditHandlesOfRectType(False)

                Case SdoShapeTypes.円
                    Dim startP As New SdoPoint(.Center.X + .Radius, .Center.Y) ' 円の配置基準点はright-middle位置で考える。
                    ' The point on the circle at angle zero is the only resize handle, and
                    ' MoveHandleOffset sets the radius to that handle's distance from Center; the
                    ' center handle moves the shape.
                    Me._editHandles.Clear()
                    Me._editHandles.Add(SdoShapeEditHandleTypes.始点, startP, .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    Me._editHandles.Add(SdoShapeEditHandleTypes.移動, .Center, .MoveLocked, .SizeLocked, True, -1, False, Nothing)

                Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.スプライン
                    Dim i As Integer
                    Me._editHandles.Clear()
                    ' Shapes with fewer than two vertices get no handles of their own. Inner
                    ' vertices get joint handles carrying their vertex index, which
                    ' MoveHandleOffset uses; for example, four vertices give start, joints 1 and
                    ' 2, and end.
                    If .Vertexes.Count >= 2 Then
                        Me._editHandles.Add(SdoShapeEditHandleTypes.始点, .Vertexes.Item(0), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                        For i = 1 To .Vertexes.Count - 2
                            Me._editHandles.Add(SdoShapeEditHandleTypes.結合点, .Vertexes.Item(i), .MoveLocked, .SizeLocked, False, i, False, Nothing)
                        Next i
                        Me._editHandles.Add(SdoShapeEditHandleTypes.終点, .Vertexes.Item(.Vertexes.Count - 1), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
                    End If

                Case SdoShapeTypes.グループ
                    ' Groups use the rectangle handles with allMove True, so every handle moves
                    ' the group and none resizes it.
                    Me.CreateEditHandlesOfRectType(True)

                Case SdoShapeTypes.領域
                    Dim i, ii, iii As Integer
                    Dim pointP As SdoPoint
                    Dim myIdenticalPin As Boolean
                    Dim isPin As Boolean
                    Me._editHandles.Clear()
                    ' A locked region gets no handles of its own. Otherwise every outer and
                    ' child-ring work point becomes a move handle, with the one at the pin
                    ' flagged, and the pin gets a separate handle only when no point coincides
                    ' with it.
                    If .MoveLocked Then
                        Exit Select
                    End If
                    myIdenticalPin = False
                    For i = 0 To .WorkDatas.Count - 1
                        pointP = .WorkDatas.Item(i)
                        isPin = pointP.Identical(._pin)
                        If isPin Then
                            myIdenticalPin = True
                        End If
                        Me._editHandles.Add( _
                            SdoShapeEditHandleTypes.移動, _
                            pointP, _
                            .MoveLocked, .SizeLocked, _
                            isPin, _
                            -1, _
                            False, Nothing)
                    Next i
                    For ii = 0 To .WorkDataChildCount - 1
                        For iii = 0 To .WorkDataChilds(ii).Count - 1
                            pointP = .WorkDataChilds(ii).Item(iii)
                            isPin = pointP.Identical(._pin)
                            If isPin Then
                                myIdenticalPin = True
                            End If
                            Me._editHandles.Add( _
                                SdoShapeEditHandleTypes.移動, _
                                pointP, _
                                .MoveLocked, .SizeLocked, _
                                isPin, _
                                -1, _
                                False, Nothing)
                        Next iii
                    Next ii
                    If Not myIdenticalPin Then
                        Me._editHandles.Add( _
                            SdoShapeEditHandleTypes.移動, _
                            ._pin, _
                            .MoveLocked, .SizeLocked, _
                            True, _
                            -1, _
                            False, Nothing)
                    End If

                Case Else ' 文字列・図面基準点・点
                    Me._editHandles.Clear()
                    ' 0D shapes place their single move handle at the center, and other shapes at
                    ' the pin.
                    If .ShapeDimension = SdoShapeDimensions.次元0 Then
                        Me._editHandles.Add(SdoShapeEditHandleTypes.移動, .Center, .MoveLocked, .SizeLocked, True, -1, False, Nothing)
                    Else
                        Me._editHandles.Add(SdoShapeEditHandleTypes.移動, ._pin, .MoveLocked, .SizeLocked, True, -1, False, Nothing)
                    End If
            End Select
            ' Only roots and ParentAsync shapes add connect-point handles, and
            ' AddConnectPointEditHandle gathers those of their following descendants into the same
            ' list.
            If ._parentShapeKey = SdoShapeKeys.None _
            OrElse .ParentAsync Then
                .AddConnectPointEditHandle(Me._editHandles)
            End If
            Dim childKey As SdoShapeKeys
            ' Each child that is still in the owner rebuilds its own handles; keys that no longer
            ' resolve are skipped.
            For Each childKey In .ChildShapeKeys
                If Me._ownerCollection.Contains(childKey) Then
                    Dim childShape As SdoShape = Me._ownerCollection.Item(childKey)
                    childShape.CreateEditHandles()
                End If
            Next
        End With
    End Sub

    ''' <summary>図面オブジェクトの矩形夕種の編集ハンドル位置を返す。</summary>
    ''' <param name="leftBottomPoint">図面オブジェクトの左下点。</param>
    ''' <param name="pinType">配置方法。</param>
    ''' <returns>編集ハンドルの座標。</returns>
    Protected Overridable Function GetEditHandlePointRectType(ByVal leftBottomPoint As SdoPoint, ByVal pinType As SdoShapePinTypes) As SdoPoint
        ' Finds one of the nine box positions from the unrotated left-bottom point, Width and
        ' Height, then rotates it about the pin by the shape's angle. For example, RightTop with
        ' left-bottom (0,0), Width 100 and Height 40 is (100, 40) before rotation.
        Dim pointW, point As SdoPoint
        Select Case pinType
            Case SdoShapePinTypes.LeftTop
                pointW = New SdoPoint(leftBottomPoint.X, leftBottomPoint.Y + Me.Height)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.LeftMiddle
                pointW = New SdoPoint(leftBottomPoint.X, leftBottomPoint.Y + Me.Height / 2)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.LeftBottom
                point = SdoTools.GetRotationPoint(leftBottomPoint, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.CenterTop
                pointW = New SdoPoint(leftBottomPoint.X + Me.Width / 2, leftBottomPoint.Y + Me.Height)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.CenterMiddle
                pointW = New SdoPoint(leftBottomPoint.X + Me.Width / 2, leftBottomPoint.Y + Me.Height / 2)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.CenterBottom
                pointW = New SdoPoint(leftBottomPoint.X + Me.Width / 2, leftBottomPoint.Y)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.RightTop
                pointW = New SdoPoint(leftBottomPoint.X + Me.Width, leftBottomPoint.Y + Me.Height)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.RightMiddle
                pointW = New SdoPoint(leftBottomPoint.X + Me.Width, leftBottomPoint.Y + Me.Height / 2)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
            Case SdoShapePinTypes.RightBottom
                pointW = New SdoPoint(leftBottomPoint.X + Me.Width, leftBottomPoint.Y)
                point = SdoTools.GetRotationPoint(pointW, Me._pin, Me._angleRadians)
        End Select
        Return point
    End Function

    ''' <summary>矩形夕種の編集ハンドルをすべて作成する。</summary>
    ''' <param name="allMove">すべての編集ハンドルを移動種類とするかを表す値。</param>
    ''' <remarks>図面オブジェクトの編集ハンドルを作成する。</remarks>
    Protected Overridable Sub CreateEditHandlesOfRectType(ByVal allMove As Boolean)
        ' Boxes with a zero dimension get move handles only: zero size gives one, at the pin; zero
        ' width gives three along the left edge; zero height gives three along the bottom. The
        ' Boolean after MoveLocked is True for the handle in the pin's row or column.
        Me._editHandles.Clear()
        With Me
            Dim leftBottomPoint As SdoPoint = .GetLeftBottomPoint
            Dim eventPin As SdoShapePinTypes
            Dim handleP As SdoPoint
            Dim cmd As SdoShapeEditHandleTypes
            Dim f As Boolean
            Dim i As Integer
            If .Width = 0 AndAlso .Height = 0 Then
                cmd = SdoShapeEditHandleTypes.移動
                handleP = Me.GetEditHandlePointRectType(leftBottomPoint, Me._pinType)
                Me._editHandles.Add(cmd, handleP, .MoveLocked, True, -1)
            ElseIf .Width = 0 Then
                cmd = SdoShapeEditHandleTypes.移動
                For i = 0 To 2
                    Select Case i
                        Case 0 : eventPin = SdoShapePinTypes.LeftBottom
                        Case 1 : eventPin = SdoShapePinTypes.LeftMiddle
                        Case 2 : eventPin = SdoShapePinTypes.LeftTop
                    End Select
                    handleP = Me.GetEditHandlePointRectType(leftBottomPoint, eventPin)
                    f = False
                    Select Case eventPin
                        Case SdoShapePinTypes.LeftBottom
                            Select Case Me._pinType
                                Case SdoShapePinTypes.LeftBottom, _
                                     SdoShapePinTypes.CenterBottom, _
                                     SdoShapePinTypes.RightBottom
                                    f = True
                            End Select
                        Case SdoShapePinTypes.LeftMiddle
                            Select Case Me._pinType
                                Case SdoShapePinTypes.LeftMiddle, _
                                     SdoShapePinTypes.CenterMiddle, _
                                     SdoShapePinTypes.RightMiddle
                                    f = True
                            End Select
                        Case SdoShapePinTypes.LeftTop
                            Select Case Me._pinType
                                Case SdoShapePinTypes.LeftTop, _
                                     SdoShapePinTypes.CenterTop, _
                                     SdoShapePinTypes.RightTop
                                    f = True
                            End Select
                    End Select
                    Me._editHandles.Add(cmd, handleP, .MoveLocked, f, -1)
                Next
            ElseIf .Height = 0 Then
                cmd = SdoShapeEditHandleTypes.移動
                For i = 0 To 2
                    Select Case i
                        Case 0 : eventPin = SdoShapePinTypes.LeftBottom
                        Case 1 : eventPin = SdoShapePinTypes.CenterBottom
                        Case 2 : eventPin = SdoShapePinTypes.RightBottom
                    End Select
                    handleP = Me.GetEditHandlePointRectType(leftBottomPoint, eventPin)
                    f = False
                    Select Case eventPin
                        Case SdoShapePinTypes.LeftBottom
                            Select Case Me._pinType
                                Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                                    f = True
                            End Select
                        Case SdoShapePinTypes.CenterBottom
                            Select Case Me._pinType
                                Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                                    f = True
                            End Select
                        Case SdoShapePinTypes.RightBottom
                            Select Case Me._pinType
                                Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                                    f = True
                            End Select
                    End Select
                    Me._editHandles.Add(cmd, handleP, .MoveLocked, f, -1)
                Next
            Else
                Dim offsetP As New SdoPoint(0, 0)
                Dim cmd2 As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.None
                Dim eh As SdoShapeEditHandle = Nothing
                Dim isPin As Boolean = False
                ' A full box gets nine handles in a fixed order: left-bottom, left-middle,
                ' left-top, center-top, right-top, right-middle, right-bottom, center-bottom and
                ' center-middle. A handle resizes only when it is not the pin's handle, allMove is
                ' off and SizeLocked is off; otherwise it moves the shape.
                For i = 0 To 8
                    eventPin = SdoShapePinTypes.LeftBottom
                    Select Case i
                        Case 0 : eventPin = SdoShapePinTypes.LeftBottom
                        Case 1 : eventPin = SdoShapePinTypes.LeftMiddle
                        Case 2 : eventPin = SdoShapePinTypes.LeftTop
                        Case 3 : eventPin = SdoShapePinTypes.CenterTop
                        Case 4 : eventPin = SdoShapePinTypes.RightTop
                        Case 5 : eventPin = SdoShapePinTypes.RightMiddle
                        Case 6 : eventPin = SdoShapePinTypes.RightBottom
                        Case 7 : eventPin = SdoShapePinTypes.CenterBottom
                        Case 8 : eventPin = SdoShapePinTypes.CenterMiddle
                    End Select
                    ' Exactly one of the nine handles matches the pin type, and that handle is
                    ' flagged as the pin.
                    isPin = Me._pinType = eventPin
                    cmd2 = SdoShapeEditHandleTypes.移動
                    If Not isPin AndAlso Not allMove AndAlso Not .SizeLocked Then
                        cmd2 = SdoShapeEditHandle.GetHandleType(eventPin)
                    End If
                    offsetP = GetEditHandlePointRectType(leftBottomPoint, eventPin)
                    Me._editHandles.Add(cmd2, offsetP, .MoveLocked, isPin, -1)
                Next
            End If
        End With
    End Sub

    ''' <summary>編集ハンドルを移動量だけ動かして図面オブジェクトを変更する。</summary>
    ''' <param name="editHandle">動かす編集ハンドル。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Public Overridable Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' A move handle always moves the whole shape, whatever its type. The branches below change
        ' only the defining data; WorkDatas, RectRegion and the handles stay as they are until a
        ' Refresh.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            Me.MoveOffset(offsetX, offsetY)
            Exit Sub
        End If
        With Me
            Select Case .ShapeType
                Case SdoShapeTypes.線分
                    ' The start handle moves vertex 0, and any other non-move handle moves vertex
                    ' 1.
                    If editHandle.HandleType = SdoShapeEditHandleTypes.始点 Then
                        .Vertexes.Item(0).Offset(offsetX, offsetY)
                    Else
                        .Vertexes.Item(1).Offset(offsetX, offsetY)
                    End If

                Case SdoShapeTypes.円弧
                    ' The arc is rebuilt through its start, end and middle handles, as the
                    ' preview in SdoArcShape.DrawEditHandleMoving does.
                    If Me._editHandles IsNot Nothing AndAlso Me._editHandles.Count >= 3 Then
                        ' The three handle positions are read from the current list and only the
                        ' dragged one is offset. When GetCircleData returns False, the arc is left
                        ' unchanged.
                        Dim p1 As SdoPoint = Me._editHandles(0).Point
                        Dim p2 As SdoPoint = Me._editHandles(1).Point
                        Dim p3 As SdoPoint = Me._editHandles(2).Point
                        Select Case editHandle.HandleType
                            Case SdoShapeEditHandleTypes.始点
                                p1.Offset(offsetX, offsetY)
                            Case SdoShapeEditHandleTypes.終点
                                p2.Offset(offsetX, offsetY)
                            Case SdoShapeEditHandleTypes.中心点
                                p3.Offset(offsetX, offsetY)
                        End Select
                        Dim pa As New SdoPoint
                        Dim r As Double = 0
                        If SdoTools.GetCircleData(p1, p3, p2, pa, r) Then
                            .Center = pa
                            .Radius = r
                            ' When the CCW test returns 1, the start and end handle points are
                            ' stored swapped; otherwise they are kept in order.
                            If SdoTools.CCW(p1, p2, p3) = 1 Then
                                .Vertexes.Item(0) = p2
                                .Vertexes.Item(1) = p1
                            Else
                                .Vertexes.Item(0) = p1
                                .Vertexes.Item(1) = p2
                            End If
                        End If
                    End If

                Case SdoShapeTypes.円
                    ' The radius becomes the distance from the center to the dragged handle's new
                    ' position.
                    Dim handleP As New SdoPoint(editHandle.Point.X + offsetX, editHandle.Point.Y + offsetY)
                    .Radius = SdoTools.GetPointDistance(.Center, handleP)

                Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.スプライン
                    Dim index As Integer
                    Select Case editHandle.HandleType
                        Case SdoShapeEditHandleTypes.始点
                            index = 0
                        Case SdoShapeEditHandleTypes.終点
                            index = .Vertexes.Count - 1
                        Case Else
                            index = editHandle.VertexesPointIndex
                    End Select
                    ' Function points are cleared whenever a vertex of a polyline, right-angle
                    ' polyline or spline moves.
                    .Vertexes.Item(index).Offset(offsetX, offsetY)
                    .FunctionPoints.Clear()

                Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
                    Dim newPin As SdoPoint
                    Dim newWidth, newHeight As Double
                    ' The pin and size change only for the eight resize handle types; any other
                    ' handle type leaves the shape unchanged.
                    If .GetRectTypeHandleBox(editHandle, offsetX, offsetY, newPin, newWidth, newHeight) Then
                        ._pin = newPin
                        .Width = newWidth
                        .Height = newHeight
                    End If

                Case Else
                    ' Every other type moves as a whole, even for handles that are not move
                    ' handles.
                    .MoveOffset(offsetX, offsetY)
            End Select
        End With
    End Sub

    ''' <summary>矩形種の図面オブジェクトのリサイズ後の配置基準点と寸法を求める。</summary>
    ''' <remarks>移動量は回転を戻した座標系で辺に加え、配置基準点は同じ配置方法の位置に置き直す。</remarks>
    ''' <returns>リサイズのハンドルならTrue。</returns>
    Protected Function GetRectTypeHandleBox(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double, _
                                            ByRef newPin As SdoPoint, ByRef newWidth As Double, ByRef newHeight As Double) As Boolean
        ' The drag offset is rotated back by the shape's angle so it can be applied to the
        ' unrotated edges; only the edges belonging to the dragged handle change.
        Dim localOffset As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(offsetX, offsetY), New SdoPoint(0, 0), -Me._angleRadians)
        Dim lb As SdoPoint = Me.GetLeftBottomPoint
        Dim left As Double = lb.X
        Dim bottom As Double = lb.Y
        Dim right As Double = lb.X + Me.Width
        Dim top As Double = lb.Y + Me.Height
        Select Case editHandle.HandleType
            Case SdoShapeEditHandleTypes.左下 : left += localOffset.X : bottom += localOffset.Y
            Case SdoShapeEditHandleTypes.左中 : left += localOffset.X
            Case SdoShapeEditHandleTypes.左上 : left += localOffset.X : top += localOffset.Y
            Case SdoShapeEditHandleTypes.上中 : top += localOffset.Y
            Case SdoShapeEditHandleTypes.右上 : right += localOffset.X : top += localOffset.Y
            Case SdoShapeEditHandleTypes.右中 : right += localOffset.X
            Case SdoShapeEditHandleTypes.右下 : right += localOffset.X : bottom += localOffset.Y
            Case SdoShapeEditHandleTypes.下中 : bottom += localOffset.Y
            Case Else
                Return False
        End Select
        ' The absolute value lets a drag past the opposite edge flip the box instead of producing
        ' a negative size. For example, with left 0 and right 100, dragging the right edge by −130
        ' gives right −30 and Width 30.
        newWidth = Math.Abs(right - left)
        newHeight = Math.Abs(top - bottom)
        ' The new pin is the lower-left corner of the possibly flipped box plus the current pin
        ' type's offset, rotated about the old pin. For example, at angle 0 with CenterMiddle,
        ' left-bottom (0,0), Width 100 and Height 50, dragging the right-middle handle by +20
        ' gives Width 120 and pin (60, 25).
        Dim pinLocal As SdoPoint = New SdoPoint(Math.Min(left, right), Math.Min(bottom, top))
        pinLocal.Offset(Me.GetPinTypeOffset(newWidth, newHeight).X, Me.GetPinTypeOffset(newWidth, newHeight).Y)
        newPin = SdoTools.GetRotationPoint(pinLocal, Me._pin, Me._angleRadians)
        Return True
    End Function

    ''' <summary>回転前の左下点から配置方法の位置までの移動量を返す。</summary>
    Private Function GetPinTypeOffset(ByVal w As Double, ByVal h As Double) As SdoPoint
        ' Returns the offset from an unrotated left-bottom corner to the pin-type position of a w
        ' by h box; for example, RightMiddle on a 100 by 40 box gives (100, 20). Left pin types
        ' leave X at 0 and bottom pin types leave Y at 0.
        Dim ret As New SdoPoint(0, 0)
        Select Case Me._pinType
            Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                ret.X = w / 2
            Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                ret.X = w
        End Select
        Select Case Me._pinType
            Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                ret.Y = h / 2
            Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                ret.Y = h
        End Select
        Return ret
    End Function

    ''' <summary>矩形種の編集ハンドルをドラッグしているときのチップを描画する。</summary>
    ''' <param name="d">描画引数オブジェクト。</param>
    ''' <param name="editHandle">ドラッグ中の編集ハンドル。</param>
    ''' <param name="offsetX">移動量X座標。</param>
    ''' <param name="offsetY">移動量Y座標。</param>
    Protected Sub DrawEditHandleMovingOfRectType(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' Move handles, and handles that GetRectTypeHandleBox does not resize with, preview the
        ' whole subtree moving; resize handles preview only the new box outline.
        Dim newPin As SdoPoint
        Dim newWidth, newHeight As Double
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 _
        OrElse Not Me.GetRectTypeHandleBox(editHandle, offsetX, offsetY, newPin, newWidth, newHeight) Then
            Me.DrawMoving(d, offsetX, offsetY)
            Exit Sub
        End If
        Dim pinOffset As SdoPoint = Me.GetPinTypeOffset(newWidth, newHeight)
        ' The new box is rebuilt from the new pin minus the pin-type offset, closed by repeating
        ' its first corner, then rotated about the new pin by the unchanged angle.
        Dim lb As New SdoPoint(newPin.X - pinOffset.X, newPin.Y - pinOffset.Y)
        Dim points As New SdoPoints(0)
        points.Add(lb.X, lb.Y)
        points.Add(lb.X + newWidth, lb.Y)
        points.Add(lb.X + newWidth, lb.Y + newHeight)
        points.Add(lb.X, lb.Y + newHeight)
        points.Add(lb.X, lb.Y)
        Dim i As Integer
        For i = 0 To points.Count - 1
            points.Item(i) = SdoTools.GetRotationPoint(points.Item(i), newPin, Me._angleRadians)
        Next i
        d.Graphics.DrawLines(d.DrawPen, points)
    End Sub

    ''' <summary>次の子を含む接続点を表す編集ハンドルを追加する。</summary>
    ''' <param name="editHandles">編集ハンドル配列。</param>
    Protected Sub AddConnectPointEditHandle(ByVal editHandles As SdoShapeEditHandles)
        ' Recurses into the following children first; ParentAsync children are skipped together
        ' with their subtrees. Then this shape's function points are added as move handles
        ' carrying the connect flag and the point type, so a root with following children holding
        ' 1 and 2 points adds 3 handles plus its own.
        Dim keyi As SdoShapeKeys
        Dim childShape As SdoShape
        For Each keyi In ChildShapeKeys
            childShape = _ownerCollection.Item(keyi)
            If childShape.ParentAsync Then
                Continue For
            End If
            childShape.AddConnectPointEditHandle(editHandles)
        Next
        Dim i As Integer
        For i = 0 To Me.FunctionPoints.Count - 1
            editHandles.Add(SdoShapeEditHandleTypes.移動, Me.FunctionPoints.Item(i).Location, Me.MoveLocked, Me.SizeLocked, False, -1, True, Me.FunctionPoints.Item(i).Type)
        Next
    End Sub
#End Region '編集ハンドル

#Region "表示 Visible"

    ''' <summary>指定された図面オブジェクトコードがビュー端に縮める位置にあれば中央に表示する。</summary>
    ''' <param name="pixelMargin">端にここで指定したピクセル数を持たせる。</param>
    ''' <returns>スクロールされればTrue。</returns>
    Public Function EnsureVisible(ByVal pixelMargin As Integer) As Boolean
        ' Passes the cached RectRegion to the page, so the area shown reflects the last Refresh,
        ' not any geometry changed since.
        Dim ret As Boolean = False
        If Me.Page IsNot Nothing _
        Then
            ret = Me.Page.EnsureVisible(Me.RectRegion, pixelMargin)
        End If
        Return ret
    End Function

    ''' <summary>指定された図面オブジェクトコードを中央に表示する。</summary>
    ''' <returns>スクロールされればTrue。</returns>
    Public Function CenterVisible() As Boolean
        Dim ret As Boolean = False
        If Me.Page IsNot Nothing _
        Then
            ' Same as EnsureVisible, but the page centres the rectangle instead of bringing it in
            ' with a margin.
            ret = Me.Page.CenterVisible(Me.RectRegion)
        End If
        Return ret
    End Function


#End Region '表示 Visible

#Region "補助線描画用座標取得"

    ''' <summary>図面オブジェクトが直線と交点を含む座標の一覧を返す。</summary>
    ''' <returns>図面オブジェクトが直線と交点を含む座標。</returns>
    Public Function GetLineIntersectPoints(ByVal lineP1 As SdoPoint, ByVal lineP2 As SdoPoint) As SdoPoints
        ' Intersects the given line with each outer edge, plus the closing edge when closed, and
        ' with every edge of each counted child ring, treating child rings as always closed. A
        ' point that the result already contains, per Contains with True, is not added again.
        Dim ret As New SdoPoints
        With Me.WorkDatas
            Dim i As Integer
            For i = 0 To .Count - 2
                Dim intersectP As New SdoPoint
                If SdoTools.GetLineIntersectPoint(.Item(i), .Item(i + 1), _
                                                    lineP1, lineP2, _
                                                    intersectP) Then
                    If Not ret.Contains(intersectP, True) Then
                        ret.Add(intersectP)
                    End If
                End If
            Next i
            If Me.Closed Then
                Dim intersectPD As New SdoPoint
                If SdoTools.GetLineIntersectPoint(.Item(.Count - 1), .Item(0), _
                                                    lineP1, lineP2, _
                                                    intersectPD) Then
                    If Not ret.Contains(intersectPD, True) Then
                        ret.Add(intersectPD)
                    End If
                End If
            End If
        End With
        Dim j, jj As Integer
        For j = 0 To Me.WorkDataChildCount - 1
            Dim intersectP As New SdoPoint
            With Me.WorkDataChilds(j)
                For jj = 0 To .Count - 2
                    If SdoTools.GetLineIntersectPoint(.Item(jj), .Item(jj + 1), _
                                                        lineP1, lineP2, _
                                                        intersectP) Then
                        If Not ret.Contains(intersectP, True) Then
                            ret.Add(intersectP)
                        End If
                    End If
                Next jj
                If SdoTools.GetLineIntersectPoint(.Item(.Count - 1), .Item(0), _
                                                    lineP1, lineP2, _
                                                    intersectP) Then
                    If Not ret.Contains(intersectP, True) Then
                        ret.Add(intersectP)
                    End If
                End If
            End With
        Next j
        Return ret
    End Function

#End Region '補助線描画用座標取得

#Region "外部入出力"

    ''' <summary> XMLフォーマット文字列で図面オブジェクトの内容を読込む。</summary>
    ''' <param name="parent">図面オブジェクトの属性が保持されている要素。</param>
    Public Overridable Sub LoadXml(ByVal parent As XmlElement)
        ' Convenience overload that loads with no format provider.
        Me.LoadXml(parent, Nothing)
    End Sub

    ''' <summary> XMLフォーマット文字列で図面オブジェクトの内容を読込む。</summary>
    ''' <param name="parent">図面オブジェクトの属性が保持されている要素。</param>
    ''' <param name="provider">固有の書式設定を提供するオブジェクト。</param>
    ''' <remarks>図面オブジェクトのキーと図面オブジェクトの種別は読込みは行わない。</remarks>
    Public Overridable Sub LoadXml(ByVal parent As XmlElement, _
                                   ByVal provider As IFormatProvider)
        ' Key is read-only and set by the constructor, and ShapeType comes from the subclass, so
        ' neither is read here. Attribute and element names have to match AppendXml exactly.
        Me.LayerKey = XmlTools.GetAttributeValueInteger(parent, "LayerKey")
        Me._parentShapeKey = CType(XmlTools.GetAttributeValueInteger(parent, "ParentShapeKey"), SdoShapeKeys)
        ' Each list is cleared before loading, so a missing element, which AppendXml omits for an
        ' empty list, leaves the list empty rather than stale.
        Me.ChildShapeKeys.Clear()
        If XmlTools.ContainsChildElement(parent, "ChildShapeKeys") Then
            Me.ChildShapeKeys.LoadXml(parent("ChildShapeKeys"))
        End If
        ' Pin and Center are always written by AppendXml, so their elements are read without a
        ' presence check.
        Me._pin.LoadXml(parent("Pin"), provider)
        Me._pinType = CType(XmlTools.GetAttributeValueByte(parent, "PinType"), SdoShapePinTypes)
        Me.Vertexes.Clear()
        If XmlTools.ContainsChildElement(parent, "Vertexes") Then
            Me.Vertexes.LoadXml(parent("Vertexes"), provider)
        End If
        Me.VertexCornerType = CType(XmlTools.GetAttributeValueByte(parent, "VertexCornerType"), SdoVertexCornerTypes)
        Me.VertexCornerRadius = XmlTools.GetAttributeValueSingle(parent, "VertexCornerRadius", provider)
        Dim vcpElm As System.Xml.XmlElement
        Dim vpElm As System.Xml.XmlNode
        ' Rings are rebuilt from each child element named Vertexes, in order, and other names
        ' and nodes are skipped. With none, the count becomes 0 and the array is left as it was.
        Me.VertexesChildCount = 0
        If XmlTools.ContainsChildElement(parent, "VertexesChilds") Then
            vcpElm = parent("VertexesChilds")
            For Each vpElm In vcpElm.ChildNodes
                If Not TypeOf vpElm Is System.Xml.XmlElement OrElse vpElm.Name <> "Vertexes" Then
                    Continue For
                End If
                ReDim Preserve Me.VertexesChilds(Me.VertexesChildCount)
                Me.VertexesChilds(Me.VertexesChildCount) = New SdoPoints
                Me.VertexesChilds(Me.VertexesChildCount).LoadXml(DirectCast(vpElm, System.Xml.XmlElement), provider)
                Me.VertexesChildCount += 1
            Next
        End If
        Me.FloorLine = XmlTools.GetAttributeValueDouble(parent, "FloorLine", provider)
        Me.Width = XmlTools.GetAttributeValueDouble(parent, "Width", provider)
        Me.Height = XmlTools.GetAttributeValueDouble(parent, "Height", provider)
        Me.Center.LoadXml(parent("Center"), provider)
        Me.Radius = XmlTools.GetAttributeValueDouble(parent, "Radius", provider)
        Me._angle = XmlTools.GetAttributeValueDouble(parent, "Angle", provider)
        ' Only degrees are stored in the XML; radians are recomputed so that the two angle fields
        ' agree.
        Me._angleRadians = SdoMath.Radians(Me._angle)
        Me.Closed = XmlTools.GetAttributeValueBoolean(parent, "Closed")
        Me.FunctionPoints.Clear()
        If XmlTools.ContainsChildElement(parent, "FunctionPoints") Then
            Me.FunctionPoints.LoadXml(parent("FunctionPoints"), provider)
        End If

        ' Colors, enums and flags are read back with the same integer widths that AppendXml writes
        ' them with.
        Me.LineColor = XmlTools.GetAttributeValueColor(parent, "LineColor")
        Me.LineStyle = CType(XmlTools.GetAttributeValueInteger(parent, "LineStyle"), DashStyle)
        Me.LineWidth = XmlTools.GetAttributeValueSingle(parent, "LineWidth", provider)
        Me.FillColor = XmlTools.GetAttributeValueColor(parent, "FillColor")
        Me.FillType = CType(XmlTools.GetAttributeValueByte(parent, "FillType"), SdoFillTypes)
        Me.FillHatchStyle = CType(XmlTools.GetAttributeValueInteger(parent, "FillHatchStyle"), HatchStyle)
        Me.SizeLocked = XmlTools.GetAttributeValueBoolean(parent, "SizeLocked")
        Me.MoveLocked = XmlTools.GetAttributeValueBoolean(parent, "MoveLocked")
        Me.GroupLocked = XmlTools.GetAttributeValueBoolean(parent, "GroupLocked")
        Me.ParentAsync = XmlTools.GetAttributeValueBoolean(parent, "ParentAsync")
        Me.NonSnapFlags = CType(XmlTools.GetAttributeValueShort(parent, "NonSnapFlags"), SdoShapeNonSnapFlags)
    End Sub

    ''' <summary>図面オブジェクトの属性設定済み要素にXMLフォーマット文字列で内容を書込む。</summary>
    ''' <param name="parent">図面オブジェクトの属性を設定される要素。</param>
    ''' <remarks>図面オブジェクトのキーと図面オブジェクトの種別は先頭に要素追加した後、初回の呼び出しで書込みされる。</remarks>
    Public Overridable Sub AppendXml(ByVal parent As XmlElement)
        ' Key and ShapeType are written first, then every persisted field. Lists become child
        ' elements only when non-empty, which matches LoadXml's presence checks, and Compare
        ' depends on this output being the same for the same content.
        XmlTools.AppendAttribute(parent, "Key", CInt(Me.Key))
        XmlTools.AppendAttribute(parent, "ShapeType", CInt(Me.ShapeType))
        XmlTools.AppendAttribute(parent, "LayerKey", Me.LayerKey)
        XmlTools.AppendAttribute(parent, "ParentShapeKey", CInt(Me._parentShapeKey))
        If Me.ChildShapeKeys.Count <> 0 Then
            Me.ChildShapeKeys.AppendXml(XmlTools.AppendElement(parent, "ChildShapeKeys"))
        End If
        Me._pin.AppendXml(XmlTools.AppendElement(parent, "Pin"))
        XmlTools.AppendAttribute(parent, "PinType", CByte(Me._pinType))
        If Me.Vertexes.Count <> 0 Then
            Me.Vertexes.AppendXml(XmlTools.AppendElement(parent, "Vertexes"))
        End If
        XmlTools.AppendAttribute(parent, "VertexCornerType", CByte(Me.VertexCornerType))
        XmlTools.AppendAttribute(parent, "VertexCornerRadius", Me.VertexCornerRadius)
        ' Only the first VertexesChildCount rings are written, each as a Vertexes element inside
        ' VertexesChilds, and LoadXml reads them back in the same order.
        If Me.VertexesChildCount <> 0 Then
            Dim vcpElm As System.Xml.XmlElement = XmlTools.AppendElement(parent, "VertexesChilds")
            Dim i As Integer
            For i = 0 To Me.VertexesChildCount - 1
                Me.VertexesChilds(i).AppendXml(XmlTools.AppendElement(vcpElm, "Vertexes"))
            Next
        End If
        XmlTools.AppendAttribute(parent, "FloorLine", Me.FloorLine)
        XmlTools.AppendAttribute(parent, "Width", Me.Width)
        XmlTools.AppendAttribute(parent, "Height", Me.Height)
        Me.Center.AppendXml(XmlTools.AppendElement(parent, "Center"))
        XmlTools.AppendAttribute(parent, "Radius", Me.Radius)
        ' Only degrees are written; _angleRadians is not stored and is recomputed on load.
        XmlTools.AppendAttribute(parent, "Angle", Me._angle)
        XmlTools.AppendAttribute(parent, "Closed", Me.Closed)
        If Me.FunctionPoints.Count <> 0 Then
            Me.FunctionPoints.AppendXml(XmlTools.AppendElement(parent, "FunctionPoints"))
        End If

        XmlTools.AppendAttribute(parent, "LineColor", Me.LineColor)
        XmlTools.AppendAttribute(parent, "LineStyle", CInt(Me.LineStyle))
        XmlTools.AppendAttribute(parent, "LineWidth", Me.LineWidth)
        XmlTools.AppendAttribute(parent, "FillColor", Me.FillColor)
        XmlTools.AppendAttribute(parent, "FillType", CByte(Me.FillType))
        XmlTools.AppendAttribute(parent, "FillHatchStyle", CInt(Me.FillHatchStyle))
        XmlTools.AppendAttribute(parent, "SizeLocked", Me.SizeLocked)
        XmlTools.AppendAttribute(parent, "MoveLocked", Me.MoveLocked)
        XmlTools.AppendAttribute(parent, "GroupLocked", Me.GroupLocked)
        XmlTools.AppendAttribute(parent, "ParentAsync", Me.ParentAsync)
        XmlTools.AppendAttribute(parent, "NonSnapFlags", CShort(Me.NonSnapFlags))
    End Sub

#End Region '外部入出力

#End Region '基本クラスで定義したメソッドの基本クラスでの実装

End Class ' SdoShape
