' Holds shared limits, tolerances, pixel margins and defaults for the drawing library, along with
' lazily created shared objects. The paper collection and five cursors are each built on first
' read and cached in a protected shared field, and later reads return the same instance.
Option Strict On

''' <summary>
''' The point tolerance of 0.0001 corresponds to the 4 decimal places that SdoPoint rounds to;
''' likewise, the angle tolerance of 0.00001 corresponds to 5 places.
''' </summary>
Public Class SdoConstants
    '円周率
    Public Const Pai As Double = Math.PI
    '床面積計算値の最小値
    Public Const MinValueFloorSize As Decimal = 0D
    '床面積計算値の最大値
    Public Const MaxValueFloorSize As Decimal = 99.999D
    '線幅の最小値
    Public Const MinValueLineWidth As Double = 0
    '線幅の最大値
    Public Const MaxValueLineWidth As Double = 9999.9
    'テキストマージンの最小値
    Public Const MinValueTextMargin As Double = 0
    'テキストマージンの最大値
    Public Const MaxValueTextMargin As Double = 9999
    'Radiusの最小値
    Public Const MinValueRadius As Double = 0
    'Radiusの最大値
    Public Const MaxValueRadius As Double = 9999999.9999
    'データとしての座標の最小値
    Public Const MinValuePoint As Double = -9999999.9999
    'データとしての座標の最大値
    Public Const MaxValuePoint As Double = 9999999.9999
    '用紙サイズ（ミリメートル単位）の最小値
    Public Const MinPaperSize As Integer = 10
    '用紙サイズ（ミリメートル単位）の最大値
    Public Const MaxPaperSize As Integer = 2000
    '用紙縮尺（分母）の最小値
    Public Const MinPaperScale As Integer = 1
    '用紙縮尺（分母）の最大値
    Public Const MaxPaperScale As Integer = 1000
    '用紙縮尺（分母）のデフォルト値を選択するサンプル値
    Public Shared ReadOnly PaperScaleSamples() As String = New String() {"1:1", "1:2", "1:3", "1:4", "1:5", "1:10", "1:15", "1:20", "1:50", "1:100", "1:150", "1:200", "1:500"}
    '倍率の最小値
    Public Const MinZoom As Double = 0.01
    '倍率の最大値
    Public Const MaxZoom As Double = 3000.0
    'マウスホイール操作にて倍率を変更する場合の変更割合
    Public Const MouseWheelZoomRate As Double = 2
    '同一座標とみなされる座標の誤差の範囲
    Public Const EqualPointPermitRange As Double = 0.0001
    '同一座標とみなされる下位桁の許容誤差（小数点EqualPointPermitCount位以降）
    Public Const EqualPointPermitCount As Integer = 4
    '平行、垂直とみなされる角度の誤差の範囲
    Public Const EqualAnglePermitRange As Double = 0.00001
    '平行、垂直とみなされる下位桁の許容誤差（小数点EqualAnglePermitCount位以降）
    Public Const EqualAnglePermitCount As Integer = 5
    '図面基準点の始点のマージン(ミリメートル単位)
    Public Const ShapeStartingPointHarfMM As Integer = 200
    '所在ポイントの半分の幅(ピクセル単位)
    Public Const ShapeLocationPointHarfPixel As Integer = 5
    '描画マージンのデフォルト値
    Public Shared ReadOnly PaperMarginPixel As New Point(25, 25)
    '円を分割する場合の、最低分割数
    Public Shared ReadOnly CircleDivMinCount As Integer = 32
    '円を分割する場合の、線分の長さの最大値
    Public Shared ReadOnly CircleDivMaxLineLength As Integer = 10
    'ヒットテスト時の図形のマージン
    Public Const HitTestShapeMarginPixel As Integer = 5
    'ヒットテスト時の点のマージン
    Public Const HitTestTipPointMarginPixel As Integer = 10
    'ヒットテスト時の交差点のマージン
    Public Const HitTestIntersectPointMarginPixel As Integer = 10
    'ヒットテスト時の中間点のマージン
    Public Const HitTestMiddlePointMarginPixel As Integer = 10
    'ヒットテスト時の点のマージン
    Public Const HitTestPointMarginPixel As Integer = 8
    'ヒットテスト時の関数点のマージン
    Public Const HitTestFunctionPointMarginPixel As Integer = 10
    'グリッド線のマージン
    Public Const HitTestGridLineMarginPixel As Integer = 8
    '基準線のマージン
    Public Const HitTestPoleMarginPixel As Integer = 10
    '図形選択時のハンドルのサイズ
    Public Const SelectHandleMarkHarfPixel As Integer = 3
    '描画中の吸着等のサインの大きさ
    Public Const DrawSnapMarkHarfPixel As Integer = 7
    '図形を移動する時の感度（認識するピクセル数）
    Public Const ActionShapeMoveMinPixel As Integer = 8
    '図形の処理中のハンドル操作の感度（認識するピクセル数）
    Public Const ActionShapeHandleMoveMinPixel As Integer = 6
    '点の描画サイズ
    Public Const ShapePointHarfPixel As Integer = 4
    '接続ポイントの描画サイズ
    Public Const ShapeConnectPointHarfPixel As Integer = 2
    '外枠をスクロールする時の間隔
    Public Const AutoScrollInterval As Integer = 50
    'デフォルトレイヤー名
    Public Const DefaultLayerName As String = "#General"
    'Undoの最大数のデフォルト値
    Public Const DefaultMaxUndoCount As Integer = 50
    'テキスト編集時の文字の高さのデフォルト値
    Public Const DefaultTextFontHeight As Single = 150
    '文字の高さのデフォルト値を選択するサンプル値
    Public Shared ReadOnly TextFontHeightSamples() As String = New String() {"0.010", "0.025", "0.030", "0.035", "0.050", "0.080", "0.100", "0.110", "0.120", "0.150", "0.200", "0.250", "0.300", "0.350"}
    ''' <summary>スプラインの分割数</summary>
    ''' <remarks></remarks>
    Public Const SplineSeparateCount As Integer = 50
    ''' <summary>
    ''' This field is not set here and stays Nothing until some caller assigns it.
    ''' </summary>
    Public Shared DefaultCursor As System.Windows.Forms.Cursor
    ''' <summary>
    ''' Backing field for Papers; it stays Nothing until Papers is first read.
    ''' </summary>
    Protected Shared _papers As SdoPapers
    ''' <summary>
    ''' These are the cursor caches. Because they are Protected, a derived class can preset one, and
    ''' the matching getter will then return that cursor instead of loading the resource.
    ''' </summary>
    Protected Shared _handCloseCursor As System.Windows.Forms.Cursor
    Protected Shared _handOpenCursor As System.Windows.Forms.Cursor
    Protected Shared _objectMovingBeforeCursor As System.Windows.Forms.Cursor
    Protected Shared _createRegionCursor As System.Windows.Forms.Cursor
    Protected Shared _areaZoomCursor As System.Windows.Forms.Cursor

    ''' <summary>用紙情報のコレクションを取得する</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Papers() As SdoPapers
        Get
            ' The first read creates the collection, and later reads return that same instance.
            If _papers Is Nothing Then
                _papers = New SdoPapers
            End If
            Return _papers
        End Get
    End Property

    ''' <summary>手のカーソル（閉じている）を取得する</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property HandCloseCursor() As System.Windows.Forms.Cursor
        Get
            If _handCloseCursor Is Nothing Then
                ' The resource bytes are wrapped in a stream only while the cursor is being built.
                ' The stream is disposed afterwards, and the cursor is kept for the life of the
                ' process.
                Using ms As New System.IO.MemoryStream(My.Resources.HandClose)
                    _handCloseCursor = New Cursor(ms)
                End Using
            End If
            Return _handCloseCursor
        End Get
    End Property

    ''' <summary>手のカーソル（開いている）を取得する</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property HandOpenCursor() As System.Windows.Forms.Cursor
        Get
            If _handOpenCursor Is Nothing Then
                ' The same load-once pattern is used here for the open-hand resource.
                Using ms As New System.IO.MemoryStream(My.Resources.HandOpen)
                    _handOpenCursor = New Cursor(ms)
                End Using
            End If
            Return _handOpenCursor
        End Get
    End Property

    ''' <summary>移動前のカーソルを取得する</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ObjectMovingBeforeCursor() As System.Windows.Forms.Cursor
        Get
            If _objectMovingBeforeCursor Is Nothing Then
                ' The same load-once pattern is used here for the cursor shown before an object is
                ' moved.
                Using ms As New System.IO.MemoryStream(My.Resources.ObjectMovingBefore)
                    _objectMovingBeforeCursor = New Cursor(ms)
                End Using
            End If
            Return _objectMovingBeforeCursor
        End Get
    End Property

    ''' <summary>領域指定のカーソルを取得する</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CreateRegionCursor() As System.Windows.Forms.Cursor
        Get
            If _createRegionCursor Is Nothing Then
                ' The same load-once pattern is used here for the region cursor.
                Using ms As New System.IO.MemoryStream(My.Resources.CreateRegion)
                    _createRegionCursor = New Cursor(ms)
                End Using
            End If
            Return _createRegionCursor
        End Get
    End Property

    ''' <summary>切り取り枠の指定のカーソルを取得する</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property AreaZoomCursor() As System.Windows.Forms.Cursor
        Get
            If _areaZoomCursor Is Nothing Then
                ' The same load-once pattern is used here for the area-zoom cursor.
                Using ms As New System.IO.MemoryStream(My.Resources.AreaZoom)
                    _areaZoomCursor = New Cursor(ms)
                End Using
            End If
            Return _areaZoomCursor
        End Get
    End Property
End Class
