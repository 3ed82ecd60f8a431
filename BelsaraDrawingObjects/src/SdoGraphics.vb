Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

''' <summary>
''' SDO用描画処理を定義します。
''' </summary>
''' <remarks>SdoDocumentで作成して再利用します。</remarks>
Public Class SdoGraphics
    Implements IDisposable


    ''' <summary>
    ''' Makes repeated Dispose calls do nothing.
    ''' </summary>
    Protected _disposed As Boolean

    '図面に関する情報 --------------------------------------
    '図面データイメージ
    Protected _image As Image
    '描画先device
    Protected _graphics As Graphics
    ''' <summary>
    ''' True only when this class created the Graphics and so owns it; DisposeGraphics disposes
    ''' it only in that case, never a Graphics passed in by a caller.
    ''' </summary>
    Protected _graphicsNew As Boolean 'コントロール作成のgraphics
    'イメージ情報
    Protected _graphicsSize As Size 'イメージサイズ
    Protected _viewWorldLeft As Double 'イメージ表示開始位置
    Protected _viewWorldTop As Double 'イメージ表示開始位置
    Protected _viewWorldWidth As Double 'イメージ表示幅(実寸)
    Protected _viewWorldHeight As Double 'イメージ表示高(実寸)
    ''' <summary>
    ''' Pixels per world unit, set only in the ViewWorldWidth setter as pixel width divided by
    ''' world width; 800 px across 200 units gives 4.
    ''' </summary>
    Protected _viewWorldPerDeviceX As Double 'スケールX
    ''' <summary>
    ''' Negative because world Y grows upward while device Y grows downward; 600 px over 150
    ''' units gives -4.
    ''' </summary>
    Protected _viewWorldPerDeviceY As Double 'スケールY

    '視野範囲内の図面オブジェクト
    Protected _viewAreaOptimized As SdoRectRegion 'オプティマイズされた視野範囲情報
    ''' <summary>
    ''' Set to True whenever the device or the visible world area changes.
    ''' </summary>
    Protected _viewAreaOptimize As Boolean '視野範囲範囲をオプティマイズ可能な状態


    ''' <summary>
    ''' 描画領域を確保せずに SdoGraphics を作成します。Allocate で確保してから使用します。
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' ピクセルサイズでの描画領域をメモリ上に確保して SdoGraphics を作成します。
    ''' </summary>
    ''' <param name="size">確保する描画領域のピクセルサイズ</param>
    Public Sub New(ByVal size As Size)
        Allocate(size)
    End Sub

    ''' <summary>
    ''' SdoGraphicsを破棄します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' SdoGraphicsをDisposeします。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
            If disposing Then
                ' The Graphics and Image are released only on an explicit Dispose call.
                DisposeGraphics()
            End If
            _disposed = True
        End If
    End Sub

    ''' <summary>
    ''' 描画先デバイスを取得します。
    ''' </summary>
    Public ReadOnly Property Device() As Graphics
        Get
            Return _graphics
        End Get
    End Property

    ''' <summary>
    ''' 描画対象Imageを取得します。
    ''' </summary>
    Public ReadOnly Property Image() As Image
        Get
            Return _image
        End Get
    End Property

#Region "  描画サイズ"

    ''' <summary>
    ''' ピクセルサイズでの描画領域をメモリ上に確保します。
    ''' </summary>
    ''' <param name="size">確保する描画領域のピクセルサイズ</param>
    Public Sub Allocate(ByVal size As Size)
        '既存破棄
        DisposeGraphics()
        'Image作成
        _image = New Bitmap(size.Width, size.Height)
        'Graphics作成
        _graphics = Graphics.FromImage(_image)
        _graphicsNew = True
        ' The scales are not recomputed here; they follow the new size when ViewWorldWidth
        ' or ViewWorldHeight is next set, even to the same value.
        _graphicsSize = size
        _viewAreaOptimize = True
        '初期設定
        InitializeGraphics()
    End Sub

    ''' <summary>
    ''' ピクセルサイズおよびピクセル形式で指定された属性を持つ Bitmap を作成します。
    ''' </summary>
    ''' <param name="size">確保する描画領域のピクセルサイズ</param>
    ''' <param name="format"> ベース イメージのピクセル形式を指定する PixelFormat 値</param>
    ''' <remarks></remarks>
    Public Sub Allocate(ByVal size As Size, ByVal format As PixelFormat)
        '既存破棄
        DisposeGraphics()
        'Image作成
        _image = New Bitmap(size.Width, size.Height, format)
        'Graphics作成
        _graphics = Graphics.FromImage(_image)
        _graphicsNew = True
        _graphicsSize = size
        _viewAreaOptimize = True
        '初期設定
        InitializeGraphics()
    End Sub

    ''' <summary>
    ''' コントロールのClientAreaのピクセルサイズで描画領域をメモリ上に確保します。
    ''' </summary>
    ''' <param name="control">確保する描画領域のコントロール</param>
    Public Sub Allocate(ByVal control As Control)
        '既存破棄
        DisposeGraphics()
        'Image作成
        _image = Nothing
        'Graphics作成
        _graphics = control.CreateGraphics
        _graphicsNew = True
        ' The client size is read once here, and later resizes of the control are not tracked.
        ' Image stays Nothing because drawing goes straight to the control surface.
        _graphicsSize = control.ClientSize
        _viewAreaOptimize = True
        '初期設定
        InitializeGraphics()
    End Sub

    ''' <summary>
    ''' ピクセルサイズで描画領域を設定します。
    ''' </summary>
    ''' <param name="size">確保する描画領域のピクセルサイズ</param>
    ''' <param name="g">描画先</param>
    Public Sub Allocate(ByVal size As SizeF, ByVal g As Graphics)
        '既存破棄
        DisposeGraphics()
        'Image作成
        _image = Nothing
        'Graphics作成
        _graphics = g
        ' The caller keeps ownership of g; DisposeGraphics only drops the reference to it.
        _graphicsNew = False
        ' ToSize truncates, so 100.7 becomes 100 pixels.
        _graphicsSize = size.ToSize
        _viewAreaOptimize = True
        '初期設定
        InitializeGraphics()
    End Sub

    ''' <summary>
    ''' DeviceOrigin関連を設定します。
    ''' </summary>
    Protected Sub InitializeGraphics()
        ' Anchors the rendering origin at the device position of world (0,0), so hatch brushes
        ' and dithering stay aligned to the drawing rather than to the visible corner.
        _graphics.RenderingOrigin = GetDevicePoint(0, 0)
        _graphics.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
        _graphics.TextRenderingHint = Text.TextRenderingHint.SystemDefault
    End Sub

    ''' <summary>
    ''' Graphicsを破棄します。
    ''' </summary>
    Protected Sub DisposeGraphics()
        If Not _graphics Is Nothing Then
            If _graphicsNew Then
                _graphics.Dispose()
                _graphicsNew = False
            End If
            ' The reference is cleared even when not owned, so a caller's Graphics is not used
            ' after reallocation.
            _graphics = Nothing
        End If
        ' The Graphics built on the bitmap is released before the bitmap itself.
        If Not _image Is Nothing Then
            _image.Dispose()
            _image = Nothing
        End If
    End Sub

#End Region

    '描画範囲 -------------------------------------------------
    ''' <summary>
    ''' 表示開始位置実寸{X}(インナー)を取得または設定します。
    ''' </summary>
    Public Property ViewWorldLeft() As Double
        Get
            Return _viewWorldLeft
        End Get
        Set(ByVal value As Double)
            ' An unchanged value returns early and leaves the optimize flag and the origin
            ' untouched.
            If value = _viewWorldLeft Then Return
            _viewWorldLeft = value
            _viewAreaOptimize = True
            ' The origin follows the view so brush patterns stay anchored to world coordinates
            ' while panning.
            _graphics.RenderingOrigin = GetDevicePoint(0, 0)
        End Set
    End Property

    ''' <summary>
    ''' 表示開始位置実寸{Y}(インナー)を取得または設定します。
    ''' </summary>
    Public Property ViewWorldTop() As Double
        Get
            Return _viewWorldTop
        End Get
        Set(ByVal value As Double)
            If value = _viewWorldTop Then Return
            _viewWorldTop = value
            _viewAreaOptimize = True
            _graphics.RenderingOrigin = GetDevicePoint(0, 0)
        End Set
    End Property

    ''' <summary>
    ''' 表示開始位置実寸を取得または設定します。
    ''' </summary>
    Public Property ViewWorldLocation() As SdoPoint
        Get
            Return New SdoPoint(_viewWorldLeft, _viewWorldTop)
        End Get
        Set(ByVal value As SdoPoint)
            ' Assigned through the single-axis properties so each one's early return and
            ' origin update still apply.
            ViewWorldLeft = value.X
            ViewWorldTop = value.Y
        End Set
    End Property

    ''' <summary>
    ''' レイアウトに対して適用中の表示開始位置(DTP)ピクセル{X}を取得します。
    ''' </summary>
    Public ReadOnly Property ViewPixelLeft() As Integer
        Get
            ' World left expressed in pixels via the absolute scale, not a screen position;
            ' left 50 at scale 4 gives 200.
            Return GetDeviceWidth(_viewWorldLeft)
        End Get
    End Property

    ''' <summary>
    ''' 表示開始位置のピクセル{Y}を取得します。（画面上部が０）
    ''' </summary>
    Public ReadOnly Property ViewPixelTop() As Integer
        Get
            ' Zero or negative whatever the sign of ViewWorldTop; top 25 at scale -4 gives
            ' -100.
            Return -Math.Abs(GetDeviceHeight(_viewWorldTop))
        End Get
    End Property

    ''' <summary>
    ''' 表示幅実寸(横)(インナー)を取得または設定します。
    ''' </summary>
    Public Property ViewWorldWidth() As Double
        Get
            Return _viewWorldWidth
        End Get
        Set(ByVal value As Double)
            ' Returns early only while the scale still matches the pixel size, so setting the
            ' same width again after Allocate changed the pixel size refreshes the scale.
            If value = _viewWorldWidth AndAlso _viewWorldPerDeviceX = _graphicsSize.Width / value Then Return
            _viewWorldWidth = value
            _graphics.RenderingOrigin = GetDevicePoint(0, 0)
            ' Double division, so a zero width gives an infinite scale instead of an
            ' exception; 800 / 200 gives 4.
            _viewWorldPerDeviceX = _graphicsSize.Width / value
            _viewAreaOptimize = True
        End Set
    End Property

    ''' <summary>
    ''' インナー表示幅実寸(縦)を取得または設定します。
    ''' </summary>
    Public Property ViewWorldHeight() As Double
        Get
            Return _viewWorldHeight
        End Get
        Set(ByVal value As Double)
            If value = _viewWorldHeight AndAlso _viewWorldPerDeviceY = -(_graphicsSize.Height / value) Then Return
            _viewWorldHeight = value
            _graphics.RenderingOrigin = GetDevicePoint(0, 0)
            ' Negated so a larger world Y lands higher on screen; 600 / 150 gives -4.
            _viewWorldPerDeviceY = -(_graphicsSize.Height / value)
            _viewAreaOptimize = True
        End Set
    End Property

    ''' <summary>
    ''' 視野範囲の物理座標の矩形（X1 &lt;= X2、Y1 &lt;= Y2）を取得します。
    ''' </summary>
    Public ReadOnly Property ViewAreaOptimized() As SdoRectRegion
        Get
            ' Recomputed only after the device or the visible world area has changed.
            If _viewAreaOptimize Then
                _viewAreaOptimized = New SdoRectRegion(_viewWorldLeft, _viewWorldTop - _viewWorldHeight, _viewWorldLeft + _viewWorldWidth, _viewWorldTop)
                _viewAreaOptimize = False
            End If
            Return _viewAreaOptimized
        End Get
    End Property

    ''' <summary>
    ''' インナー表示サイズ実寸を取得または設定します。
    ''' </summary>
    Public Property ViewWorldSize() As SdoSize
        Get
            Return New SdoSize(_viewWorldWidth, _viewWorldHeight)
        End Get
        Set(ByVal value As SdoSize)
            ViewWorldWidth = value.Width
            ViewWorldHeight = value.Height
        End Set
    End Property

    ''' <summary>
    ''' スケールX（実寸/ピクセル）を取得します。
    ''' </summary>
    ReadOnly Property ViewWorldPerDeviceX() As Double
        Get
            Return _viewWorldPerDeviceX
        End Get
    End Property

    ''' <summary>
    ''' スケールY（実寸/ピクセル）を取得します。
    ''' </summary>
    ReadOnly Property ViewWorldPerDeviceY() As Double
        Get
            Return _viewWorldPerDeviceY
        End Get
    End Property

    ''' <summary>
    ''' 表示幅ピクセル(横)(インナー)を取得します。
    ''' </summary>
    Public ReadOnly Property ViewDeviceWidth() As Integer
        Get
            Return _graphicsSize.Width
        End Get
    End Property

    ''' <summary>
    ''' 表示幅ピクセル(縦)(インナー)を取得します。
    ''' </summary>
    Public ReadOnly Property ViewDeviceHeight() As Integer
        Get
            Return _graphicsSize.Height
        End Get
    End Property

    ''' <summary>
    ''' インナー表示センターの実座標を取得します。
    ''' </summary>
    Public ReadOnly Property ViewWorldCenter() As SdoPoint
        Get
            Return GetWorldPoint(ViewDeviceCenter)
        End Get
    End Property

    ''' <summary>
    ''' インナー表示センターの座標を取得します。
    ''' </summary>
    Public ReadOnly Property ViewDeviceCenter() As Point
        Get
            ' CInt rounds halves to even, so a width of 3 gives 2 and a width of 5 gives 2.
            Return New Point(CInt(ViewDeviceWidth / 2), CInt(ViewDeviceHeight / 2))
        End Get
    End Property

    '座標変換 -------------------------------------------------

#Region "  実寸-ピクセル"

    ''' <summary>
    ''' ピクセルを実寸幅に変換します。
    ''' </summary>
    ''' <param name="width">変換するピクセル</param>
    ''' <returns>変換された実寸</returns>
    Public Function GetWorldWidth(ByVal width As Integer) As Double
        ' Uses the stored world and pixel widths, not the cached scale; 10 px * 200 / 800
        ' gives 2.5. A zero pixel width yields Infinity or NaN, not an exception.
        Return width * _viewWorldWidth / _graphicsSize.Width
    End Function

    ''' <summary>
    ''' ピクセルを実寸高さに変換します。
    ''' </summary>
    ''' <param name="height">変換するピクセル</param>
    ''' <returns>変換された実寸</returns>
    Public Function GetWorldHeight(ByVal height As Integer) As Double
        ' Unlike GetWorldPoint, this ignores the Y flip and keeps the sign of the input.
        Return height * _viewWorldHeight / _graphicsSize.Height
    End Function

    ''' <summary>
    ''' 実寸サイズをピクセルサイズに変換します。
    ''' </summary>
    ''' <param name="width">幅実寸</param>
    ''' <param name="height">高さ実寸</param>
    ''' <returns>変換されたピクセルサイズ</returns>
    Public Function GetDeviceSize(ByVal width As Double, ByVal height As Double) As Size
        Return New Size(GetDeviceWidth(width), GetDeviceHeight(height))
    End Function

    ''' <summary>
    ''' 実寸サイズをピクセルサイズに変換します。
    ''' </summary>
    ''' <param name="size">変換する実寸サイズ</param>
    ''' <returns>変換されたピクセルサイズ</returns>
    Public Function GetDeviceSize(ByRef size As SdoSize) As Size
        Return New Size(GetDeviceWidth(size.Width), GetDeviceHeight(size.Height))
    End Function

    ''' <summary>
    ''' 実寸幅をピクセル幅に変換します。
    ''' </summary>
    ''' <param name="width">変換する実寸</param>
    ''' <returns>変換されたピクセル</returns>
    Public Function GetDeviceWidth(ByVal width As Double) As Integer
        ' The absolute scale means widths are never mirrored. CInt rounds halves to even, so
        ' 2.5 px becomes 2 and 3.5 becomes 4.
        Return CInt((width) * Math.Abs(_viewWorldPerDeviceX))
    End Function

    ''' <summary>
    ''' 実寸高さをピクセル高さに変換します。
    ''' </summary>
    ''' <param name="height">変換する実寸</param>
    ''' <returns>変換されたピクセル</returns>
    Public Function GetDeviceHeight(ByVal height As Double) As Integer
        ' The negative Y scale is dropped here, so 10 units at -4 give 40 px, not -40.
        Return CInt((height) * Math.Abs(_viewWorldPerDeviceY))
    End Function

#End Region

#Region "  実座標-ピクセル座標"

    ''' <summary>
    ''' ピクセル座標を実座標に変換します。
    ''' </summary>
    ''' <param name="dp">変換するピクセル座標を設定します。</param>
    ''' <returns>変換された実座標を返します。</returns>
    Public Function GetWorldPoint(ByRef dp As Point) As SdoPoint
        Return GetWorldPoint(dp.X, dp.Y)
    End Function

    ''' <summary>
    ''' ピクセル座標を実座標に変換します。
    ''' </summary>
    ''' <param name="dx">変換するピクセル座標Xを設定します。</param>
    ''' <param name="dy">変換するピクセル座標Yを設定します。</param>
    ''' <returns>変換された実座標を返します。</returns>
    Public Function GetWorldPoint(ByVal dx As Integer, ByVal dy As Integer) As SdoPoint
        ' Inverse of GetDevicePoint, with Y subtracted because device Y runs downward. With
        ' left 0, top 100, 200 units over 800 px and 150 over 600, pixel (400, 300) maps to
        ' world (100, 25).
        Return New SdoPoint(_viewWorldLeft + dx * _viewWorldWidth / _graphicsSize.Width, _
                            _viewWorldTop - dy * _viewWorldHeight / _graphicsSize.Height)
    End Function

    ''' <summary>
    ''' 実座標をピクセル座標に変換します。
    ''' </summary>
    ''' <param name="wp">変換する実座標を設定します。</param>
    ''' <returns>変換されたピクセル座標を返します。</returns>
    Public Function GetPixelPoint(ByRef wp As SdoPoint) As Point
        ' No view offset is applied and both axes use the absolute scale, so world (10, 5) at
        ' scale 4 gives (40, 20).
        Return New Point(GetDeviceWidth(wp.X), GetDeviceHeight(wp.Y))
    End Function

    ''' <summary>
    ''' ピクセル座標をピクセル座標に変換します。
    ''' </summary>
    ''' <param name="dp">変換するピクセル座標を設定します。</param>
    ''' <returns>変換されたピクセル座標を返します。</returns>
    Public Function GetPixelPoint(ByRef dp As Point) As Point
        ' Round trip through world coordinates, giving absolute pixels that include the view
        ' offset. With left 50, top 100, both scales of size 4 and 200 units over 800 px,
        ' pixel (10, 20) becomes (210, 380).
        Return GetPixelPoint(GetWorldPoint(dp))
    End Function

#End Region

#Region "  実座標-描画座標"

    ''' <summary>
    ''' 実座標を描画座標に変換します。
    ''' </summary>
    ''' <param name="wp">変換する実座標を設定します。</param>
    ''' <returns>変換されたピクセル座標を返します。</returns>
    Public Function GetDevicePoint(ByRef wp As SdoPoint) As Point
        Return GetDevicePoint(wp.X, wp.Y)
    End Function

    ''' <summary>
    ''' 実座標を描画座標に変換します。
    ''' </summary>
    ''' <param name="wx">変換する実座標Xを設定します。</param>
    ''' <param name="wy">変換する実座標Yを設定します。</param>
    ''' <returns>変換されたピクセル座標を返します。</returns>
    Public Function GetDevicePoint(ByVal wx As Double, ByVal wy As Double) As Point
        ' With left 0, top 100 and scales 4 and -4, world (100, 25) maps to pixel (400, 300).
        ' Far-off coordinates can exceed the Integer range, and CInt then throws
        ' OverflowException.
        Return New Point(CInt((wx - _viewWorldLeft) * _viewWorldPerDeviceX), _
                         CInt((wy - _viewWorldTop) * _viewWorldPerDeviceY))
    End Function

    ''' <summary>
    ''' 実座標を描画座標に変換します。
    ''' </summary>
    ''' <param name="ps">変換する実座標の集合を設定します。</param>
    ''' <returns>変換された描画座標を返します。</returns>
    Public Function GetDevicePoints(ByVal ps As SdoPoints) As Point()
        Dim dps As Point() = Nothing
        If ps.Count > 0 Then
            ' An empty set returns Nothing rather than an empty array. GDI+ DrawLines and
            ' FillPolygon reject Nothing with ArgumentNullException.
            ReDim dps(ps.Count - 1)
            For i As Integer = 0 To ps.Count - 1
                dps(i) = GetDevicePoint(ps.Item(i).X, ps.Item(i).Y)
            Next
        End If
        Return dps
    End Function

    ''' <summary>
    ''' 実座標を描画座標に変換します。
    ''' </summary>
    ''' <param name="ps">変換する実座標の集合を設定します。</param>
    ''' <param name="offsetX">実座標に対する描画座標オフセットXを設定します。</param>
    ''' <param name="offsetY">実座標に対する描画座標オフセットYを設定します。</param>
    ''' <returns>変換された描画座標を返します。</returns>
    Public Function GetDevicePoints(ByVal ps As SdoPoints, ByVal offsetX As Double, ByVal offsetY As Double) As Point()
        Dim dps As Point() = Nothing
        If ps.Count > 0 Then
            ReDim dps(ps.Count - 1)
            For i As Integer = 0 To ps.Count - 1
                ' Offsets are added in world units before conversion, not in pixels.
                dps(i) = GetDevicePoint(ps.Item(i).X + offsetX, ps.Item(i).Y + offsetY)
            Next
        End If
        Return dps
    End Function

#End Region

    '座標の調整 -----------------------------------------------

    ''' <summary>
    ''' 座標補正(実座標に変換した時に補正される)。
    ''' </summary>
    ''' <param name="wp">補正する実座標。</param>
    ''' <returns>補正された実座標。</returns>
    Public Function AdjustWorldPoint(ByRef wp As SdoPoint) As SdoPoint
        Return New SdoPoint(AdjustWorldX(wp.X), AdjustWorldY(wp.Y))
    End Function

    ''' <summary>
    ''' 実座標の幅補正(実座標に変換した時に補正される)。
    ''' </summary>
    ''' <param name="wx">補正する幅実寸</param>
    ''' <returns>補正された幅実寸</returns>
    Public Function AdjustWorldX(ByVal wx As Double) As Double
        ' Snaps a world length to a whole pixel. At 800 px across 200 units, 10.3 becomes
        ' 41.2, rounds to 41 px, and returns 10.25.
        Return GetWorldWidth(GetDeviceWidth(wx))
    End Function

    ''' <summary>
    ''' 実座標の高さ補正(実座標に変換した時に補正される)。
    ''' </summary>
    ''' <param name="wy">補正する特定の高さ実寸</param>
    ''' <returns>補正された高さ実寸</returns>
    Public Function AdjustWorldY(ByVal wy As Double) As Double
        ' Same snap for heights; the sign of the input is kept, so -10.3 gives -10.25 at the
        ' same scale.
        Return GetWorldHeight(GetDeviceHeight(wy))
    End Function

    '描画対象座標の取得 ---------------------------------------

#Region "  RectangleF"

    ''' <summary>
    ''' 実座標矩形を描画座標矩形に変換します。
    ''' </summary>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    ''' <returns>描画座標矩形を返します。</returns>
    Public Overridable Function GetDeviceRectangleF(ByRef p1 As SdoPoint, ByRef p2 As SdoPoint) As RectangleF
        ' Built from the integer rectangle, so fractional precision is already lost and the
        ' one-pixel minimum applies.
        Dim r As Rectangle = GetDeviceRectangle(GetDevicePoint(p1), GetDevicePoint(p2))
        Return New RectangleF(r.X, r.Y, r.Width, r.Height)
    End Function

#End Region

#Region "  Rectangle"

    ''' <summary>
    ''' 実座標矩形を描画座標矩形に変換します。
    ''' </summary>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    ''' <returns>描画座標矩形を返します。</returns>
    Public Function GetDeviceRectangle(ByRef p1 As SdoPoint, ByRef p2 As SdoPoint) As Rectangle
        Return GetDeviceRectangle(GetDevicePoint(p1), GetDevicePoint(p2))
    End Function

    Public Function GetDeviceRectangle(ByRef a As SdoRectRegion) As Rectangle
        ' X1,Y1 and X2,Y2 may come in any order; the point overload sorts them.
        Return GetDeviceRectangle(a.X1, a.Y1, a.X2, a.Y2)
    End Function

    ''' <summary>
    ''' 実座標矩形を描画座標矩形に変換します。
    ''' </summary>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    ''' <returns>描画座標矩形を返します。</returns>
    Public Function GetDeviceRectangle(ByVal x1 As Double, ByVal y1 As Double, _
                                       ByVal x2 As Double, ByVal y2 As Double) As Rectangle
        Return GetDeviceRectangle(GetDevicePoint(x1, y1), GetDevicePoint(x2, y2))
    End Function

    ''' <summary>
    ''' 描画座標の2点から描画座標矩形を作成します。
    ''' </summary>
    ''' <param name="p1">指定矩形の頂点座標を描画座標で指定します。</param>
    ''' <param name="p2">指定矩形の対角の頂点座標を描画座標で指定します。</param>
    ''' <returns>描画座標矩形を返します。</returns>
    Public Function GetDeviceRectangle(ByRef p1 As Point, ByRef p2 As Point) As Rectangle
        Dim rect As Rectangle
        ' Corners are sorted per axis, so either diagonal pair in either order gives a
        ' positive size. This matters because the Y flip puts the world top-left corner at the
        ' bottom on screen.
        If p1.X <= p2.X Then
            rect.X = p1.X
            rect.Width = p2.X - p1.X
        Else
            rect.X = p2.X
            rect.Width = p1.X - p2.X
        End If
        If p1.Y <= p2.Y Then
            rect.Y = p1.Y
            rect.Height = p2.Y - p1.Y
        Else
            rect.Y = p2.Y
            rect.Height = p1.Y - p2.Y
        End If

        '変換の過程で、発生する場合がある
        If rect.Width <= 0 Then rect.Width = 1
        ' Zero extents on either axis become 1 pixel, so corners (5,5) and (5,9) give width 1
        ' and height 4 and the shape still draws.
        If rect.Height <= 0 Then rect.Height = 1

        Return rect
    End Function

#End Region

    '描画 -----------------------------------------------------

#Region "  領域"

    ''' <summary>
    ''' 指定色で視野を塗りつぶします。
    ''' </summary>
    ''' <param name="color">消去色</param>
    Public Sub Clear(ByVal color As Color)
        _graphics.Clear(color)
    End Sub

#End Region

#Region "  線"

    ''' <summary>
    ''' 指定されたペンで線を描画します。
    ''' </summary>
    ''' <param name="pen">ペン</param>
    ''' <param name="x1">開始点端点のX座標を指定します。</param>
    ''' <param name="y1">開始点端点のY座標を指定します。</param>
    ''' <param name="x2">終了点端点のX座標を指定します。</param>
    ''' <param name="y2">終了点端点のY座標を指定します。</param>
    Public Overridable Sub DrawLine(ByVal pen As Pen, _
                                    ByVal x1 As Double, ByVal y1 As Double, _
                                    ByVal x2 As Double, ByVal y2 As Double)
        _graphics.DrawLine(pen, GetDevicePoint(x1, y1), GetDevicePoint(x2, y2))
    End Sub

    ''' <summary>
    ''' 指定された色、幅で開始点と終了点の間に線を描画します。
    ''' </summary>
    ''' <param name="pen">ペン</param>
    ''' <param name="p1">開始点を表す SdoPoint 構造体</param>
    ''' <param name="p2">終了点を表す SdoPoint 構造体</param>
    Public Overridable Sub DrawLine(ByVal pen As Pen, _
                               ByRef p1 As SdoPoint, _
                               ByRef p2 As SdoPoint)
        _graphics.DrawLine(pen, GetDevicePoint(p1), GetDevicePoint(p2))
    End Sub

    ''' <summary>
    ''' 指定されたペンで直線を描画します。
    ''' </summary>
    ''' <param name="pen">ペン</param>
    ''' <param name="ps">ポイントの集合</param>
    Public Overridable Sub DrawLines(ByVal pen As Pen, ByVal ps As SdoPoints)
        ' DrawLines needs at least two points, and an empty set reaches it as Nothing.
        _graphics.DrawLines(pen, GetDevicePoints(ps))
    End Sub

    ''' <summary>
    ''' 指定されたペンで直線を描画します。
    ''' </summary>
    ''' <param name="pen">ペン</param>
    ''' <param name="ps">ポイントの集合</param>
    ''' <param name="offsetX">実座標に対する描画座標オフセットXを設定します。</param>
    ''' <param name="offsetY">実座標に対する描画座標オフセットYを設定します。</param>
    Public Overridable Sub DrawLines(ByVal pen As Pen, ByVal ps As SdoPoints, _
                               ByVal offsetX As Double, ByVal offsetY As Double)
        _graphics.DrawLines(pen, GetDevicePoints(ps, offsetX, offsetY))
    End Sub

    ''' <summary>
    ''' 指定されたペンで領域を描画します。
    ''' </summary>
    ''' <param name="pen">ペン</param>
    ''' <param name="region">ポイントの集合</param>
    Public Overridable Sub DrawPolygon(ByVal pen As Pen, ByVal region As SdoRegion)
        ' The outer ring and each child ring are drawn as separate open polylines. A ring
        ' closes only if its last point repeats its first.
        _graphics.DrawLines(pen, GetDevicePoints(region.Points))
        For i As Integer = 0 To region.ChildPointCount - 1
            _graphics.DrawLines(pen, GetDevicePoints(region.ChildPoints(i)))
        Next
    End Sub

    ''' <summary>
    ''' 指定されたペンで領域を描画します。
    ''' </summary>
    ''' <param name="pen">ペン</param>
    ''' <param name="region">ポイントの集合</param>
    ''' <param name="offsetX">実座標に対する描画座標オフセットXを設定します。</param>
    ''' <param name="offsetY">実座標に対する描画座標オフセットYを設定します。</param>
    Public Overridable Sub DrawPolygon(ByVal pen As Pen, _
                                       ByVal region As SdoRegion, ByVal offsetX As Double, ByVal offsetY As Double)
        _graphics.DrawLines(pen, GetDevicePoints(region.Points, offsetX, offsetY))
        For i As Integer = 0 To region.ChildPointCount - 1
            _graphics.DrawLines(pen, GetDevicePoints(region.ChildPoints(i), offsetX, offsetY))
        Next
    End Sub

#End Region

#Region "  長方形"

    ''' <summary>
    ''' 指定されたペンで長方形を描画します。
    ''' </summary>
    ''' <param name="pen">長方形の形を決定するペンを設定します。</param>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    Public Overridable Sub DrawRectangle(ByVal pen As Pen, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        ' Corner order does not matter; GetDeviceRectangle normalizes it.
        _graphics.DrawRectangle(pen, GetDeviceRectangle(p1, p2))
    End Sub

    ''' <summary>
    ''' 指定されたペンで長方形を描画します。
    ''' </summary>
    ''' <param name="pen">長方形の形を決定するペンを設定します。</param>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    Public Overridable Sub DrawRectangle(ByVal pen As Pen, ByVal x1 As Double, ByVal y1 As Double, _
                                     ByVal x2 As Double, ByVal y2 As Double)
        _graphics.DrawRectangle(pen, GetDeviceRectangle(x1, y1, x2, y2))
    End Sub

#End Region

#Region "  Ellipse"

    ''' <summary>
    ''' 指定されたペンで楕円を作成します。
    ''' </summary>
    ''' <param name="pen">楕円の形を決定するペンを設定します。</param>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    Public Overridable Sub DrawEllipse(ByVal pen As Pen, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        _graphics.DrawEllipse(pen, GetDeviceRectangle(p1, p2))
    End Sub

    ''' <summary>
    ''' 指定されたペンで楕円を作成します。
    ''' </summary>
    ''' <param name="pen">楕円の形を決定するペンを設定します。</param>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    Public Overridable Sub DrawEllipse(ByVal pen As Pen, ByVal x1 As Double, ByVal y1 As Double, _
                                    ByVal x2 As Double, ByVal y2 As Double)
        _graphics.DrawEllipse(pen, GetDeviceRectangle(x1, y1, x2, y2))
    End Sub

#End Region

#Region "  円"

    ''' <summary>
    ''' 指定されたペンで円を描画します。
    ''' </summary>
    ''' <param name="pen">楕円の形を決定するペンを設定します。</param>
    ''' <param name="center">円の中心座標を実座標で指定します。</param>
    ''' <param name="radius">円の実寸半径</param>
    Public Overridable Sub DrawCircle(ByVal pen As Pen, ByRef center As SdoPoint, ByVal radius As Double)
        ' The box is converted corner by corner. Unequal X and Y scales therefore give an
        ' ellipse on screen, and rounding can make the pixel diameter differ by one from twice
        ' the radius.
        _graphics.DrawEllipse(pen, GetDeviceRectangle(center.X - radius, center.Y - radius, _
                                                      center.X + radius, center.Y + radius))
    End Sub

    ''' <summary>
    ''' 指定されたペンで円を描画します。
    ''' </summary>
    ''' <param name="pen">楕円の形を決定するペンを設定します。</param>
    ''' <param name="centerX">円の中心座標を実座標Xで指定します。</param>
    ''' <param name="centerY">円の中心座標を実座標Yで指定します。</param>
    ''' <param name="radius">円の半径実寸</param>
    Public Overridable Sub DrawCircle(ByVal pen As Pen, _
                                      ByVal centerX As Double, ByVal centerY As Double, _
                                      ByVal radius As Double)
        _graphics.DrawEllipse(pen, GetDeviceRectangle(centerX - radius, centerY - radius, _
                                                      centerX + radius, centerY + radius))
    End Sub

#End Region

#Region "  Image"

    ''' <summary>
    ''' 指定されたImageを描画します。
    ''' </summary>
    ''' <param name="image">Imageを指定します。</param>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    Public Overridable Sub DrawImage(ByVal image As Image, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        ' The image is stretched to fill the converted rectangle.
        _graphics.DrawImage(image, GetDeviceRectangle(p1, p2))
    End Sub

    ''' <summary>
    ''' 指定されたImageを描画します。
    ''' </summary>
    ''' <param name="image">Imageを指定します。</param>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    Public Overridable Sub DrawImage(ByVal image As Image, ByVal x1 As Double, ByVal y1 As Double, _
                                     ByVal x2 As Double, ByVal y2 As Double)
        _graphics.DrawImage(image, GetDeviceRectangle(x1, y1, x2, y2))
    End Sub

    ''' <summary>
    ''' 指定されたImageを描画します。
    ''' </summary>
    ''' <param name="image">イメージ情報</param>
    ''' <param name="wps">実座標の集合を設定します。4番目、3番目、1番目の点を使用します。</param>
    Public Overridable Sub DrawImage(ByVal image As Image, ByVal wps As SdoPoints)

        'Bitmapは左上、右上、左下の順番
        Dim points(2) As Point
        ' GDI+ takes the destination upper-left, upper-right and lower-left corners. The
        ' shapes store corners as (x0,y0), (x2,y0), (x2,y2), (x0,y2), so indexes 3, 2 and 0
        ' give those three. At least four points are required.
        points(0) = GetDevicePoint(wps.Item(3))
        points(1) = GetDevicePoint(wps.Item(2))
        points(2) = GetDevicePoint(wps.Item(0))

        ' The full source bitmap is mapped onto the parallelogram, so a rotated corner set
        ' draws a rotated image.
        _graphics.DrawImage(image, points, New Rectangle(0, 0, image.Width, image.Height), GraphicsUnit.Pixel)
    End Sub
    ''' <summary>
    ''' 指定されたImageを描画します。
    ''' </summary>
    ''' <param name="image">
    ''' </param>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。
    ''' </param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。
    ''' </param>
    ''' <param name="imageAttr">色の属性情報を指定します。
    ''' </param>
    Public Overridable Sub DrawImage(ByVal image As Image, _
                                     ByRef p1 As SdoPoint, _
                                     ByRef p2 As SdoPoint, _
                                     ByVal imageAttr As Imaging.ImageAttributes)
        ' The source rectangle covers the whole image in pixels, so imageAttr applies to all
        ' of it.
        _graphics.DrawImage(image, GetDeviceRectangle(p1, p2), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttr)
    End Sub

    ''' <summary>
    ''' 指定されたImageを描画します。
    ''' </summary>
    ''' <param name="image">Imageを指定します。</param>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    ''' <param name="imageAttr">色の属性情報を指定します。</param>
    Public Overridable Sub DrawImage(ByVal image As Image, _
                                     ByVal x1 As Double, ByVal y1 As Double, _
                                     ByVal x2 As Double, ByVal y2 As Double, _
                                     ByVal imageAttr As Imaging.ImageAttributes)
        _graphics.DrawImage(image, GetDeviceRectangle(x1, y1, x2, y2), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttr)
    End Sub

    ''' <summary>
    ''' 指定されたImageを描画します。
    ''' </summary>
    ''' <param name="image">イメージ情報</param>
    ''' <param name="wps">実座標の集合を設定します。4番目、3番目、1番目の点を使用します。</param>
    ''' <param name="imageAttr">色の属性情報を指定します。</param>
    Public Overridable Sub DrawImage(ByVal image As Image, _
                                     ByVal wps As SdoPoints, _
                                     ByVal imageAttr As Imaging.ImageAttributes)

        Dim points(2) As Point
        ' Same corner mapping as the overload without attributes; at least four points are
        ' required.
        points(0) = GetDevicePoint(wps.Item(3))
        points(1) = GetDevicePoint(wps.Item(2))
        points(2) = GetDevicePoint(wps.Item(0))

        _graphics.DrawImage(image, points, New Rectangle(0, 0, image.Width, image.Height), GraphicsUnit.Pixel, imageAttr)
    End Sub


#End Region

#Region "  塗り"

    ''' <summary>
    ''' 指定されたブラシで長方形を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    Public Overridable Sub FillRectangle(ByVal brush As Brush, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        _graphics.FillRectangle(brush, GetDeviceRectangle(p1, p2))
    End Sub

    ''' <summary>
    ''' 指定されたブラシで長方形を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    Public Overridable Sub FillRectangle(ByVal brush As Brush, ByVal x1 As Double, ByVal y1 As Double, _
                                     ByVal x2 As Double, ByVal y2 As Double)
        _graphics.FillRectangle(brush, GetDeviceRectangle(x1, y1, x2, y2))
    End Sub

    ''' <summary>
    ''' 指定されたブラシで円を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="center">円の中心座標を実座標で指定します。</param>
    ''' <param name="radius">塗りつぶす円の実寸半径</param>
    Public Overridable Sub FillCircle(ByVal brush As Brush, ByRef center As SdoPoint, ByVal radius As Double)
        FillCircle(brush, center.X, center.Y, radius)
    End Sub

    ''' <summary>
    ''' 指定されたブラシで円を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="x">円の中心のx座標を実座標Xで指定します。</param>
    ''' <param name="y">円の中心のy座標を実座標Yで指定します。</param>
    ''' <param name="radius">塗りつぶす円の半径</param>
    Public Overridable Sub FillCircle(ByVal brush As Brush, _
                                      ByVal x As Double, ByVal y As Double, _
                                      ByVal radius As Double)
        _graphics.FillEllipse(brush, GetDeviceRectangle(x - radius, y - radius, _
                                                        x + radius, y + radius))
    End Sub

    ''' <summary>
    ''' 指定されたブラシで楕円を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="p1">指定矩形内の左上座標を実座標で指定します。</param>
    ''' <param name="p2">指定矩形内の右下座標を実座標で指定します。</param>
    Public Overridable Sub FillEllipse(ByVal brush As Brush, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        _graphics.FillEllipse(brush, GetDeviceRectangle(p1, p2))
    End Sub

    ''' <summary>
    ''' 指定されたブラシで楕円を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="x1">指定矩形内の左上座標を実座標Xで指定します。</param>
    ''' <param name="y1">指定矩形内の左上座標を実座標Yで指定します。</param>
    ''' <param name="x2">指定矩形内の右下座標を実座標Xで指定します。</param>
    ''' <param name="y2">指定矩形内の右下座標を実座標Yで指定します。</param>
    Public Overridable Sub FillEllipse(ByVal brush As Brush, ByVal x1 As Double, ByVal y1 As Double, _
                                       ByVal x2 As Double, ByVal y2 As Double)
        _graphics.FillEllipse(brush, GetDeviceRectangle(x1, y1, x2, y2))
    End Sub

    ''' <summary>
    ''' 指定されたブラシで多角形を塗りつぶします。
    ''' </summary>
    ''' <param name="brush">塗りが行われるときに使われるブラシ</param>
    ''' <param name="ps">多角形の頂点座標を含む、実座標の集合です。</param>
    Public Overridable Sub FillPolygon(ByVal brush As Brush, ByVal ps As SdoPoints)
        ' FillPolygon closes the outline itself, unlike DrawLines.
        _graphics.FillPolygon(brush, GetDevicePoints(ps))
    End Sub

#End Region

#Region "  文字"

    ''' <summary>
    ''' 指定されたフォント、ブラシで指定点に文字を描画します。
    ''' </summary>
    ''' <param name="s">描画する文字列。</param>
    ''' <param name="font">Font。</param>
    ''' <param name="brush">Brush。</param>
    ''' <param name="p">描画する文字列の左上隅を実座標で指定します。</param>
    Public Overridable Sub DrawString(ByVal s As String, ByVal font As Font, _
                                      ByVal brush As Brush, ByRef p As SdoPoint)
        ' Text size follows the font, not the world scale, so text does not zoom with the
        ' view.
        _graphics.DrawString(s, font, brush, GetDevicePoint(p))
    End Sub

    ''' <summary>
    ''' 指定したフォントでこの文字列を描画したときの SizeF を測定します。
    ''' </summary>
    ''' <param name="text">測定する文字列。</param>
    ''' <param name="font">Font。</param>
    Public Overridable Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF
        ' Result is in pixels, not world units.
        Return _graphics.MeasureString(text, font)
    End Function

#End Region

End Class
