Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

''' <summary>
''' Drawing flags for one shape draw, on top of SdoDrawArgs. Every flag starts on except
''' PrintMode, LineWidthEdgeDraw and Monochrome. ShapeColor starts as Color.Empty and
''' PaperColorRightDarkMode as Dark.
''' </summary>
Public Class SdoShapeDrawArgs
  Inherits SdoDrawArgs
  ''' <summary>
  ''' Is to draw being allowed, depending on the environment.
  ''' </summary>
  Public PaperDraw As Boolean = True
  ''' <summary>
  ''' Is to draw being allowed, depending on the environment.
  ''' </summary>
  Public GridDraw As Boolean = True
  ''' <summary>
  ''' Whether to draw at the time of printing.
  ''' </summary>
  Public PrintMode As Boolean = False
  ''' <summary>
  ''' Specifies the color to draw.
  ''' </summary>
  Public ShapeColor As Color = Color.Empty
  ''' <summary>
  ''' Whether to draw a line thick.
  ''' </summary>
  Public LineWidthDraw As Boolean = True
  ''' <summary>
  ''' Whether to draw a line thick.
  ''' </summary>
  Public LineWidthEdgeDraw As Boolean = False
  ''' <summary>
  ''' Is to draw being allowed, depending on the environment.
  ''' </summary>
  Public FillDraw As Boolean = True
  ''' <summary>
  ''' Is to draw being allowed, depending on the environment.
  ''' </summary>
  Public StartingPointDraw As Boolean = True
  ''' <summary>
  ''' Is to draw being allowed, depending on the environment.
  ''' </summary>
  Public FunctionPointsDraw As Boolean = True
  ''' <summary>
  ''' Shows the color when painting the environment Properties.PaperColorRightDark of the color specified by.
  ''' </summary>
  Public PaperColorRightDarkMode As SdoColorRightDarkModes = SdoColorRightDarkModes.Dark
  ''' <summary>
  ''' Whether to draw monochrome.
  ''' </summary>
  Public Monochrome As Boolean = False
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeDrawArgs" /> class.
  ''' </summary>
  ''' <param name="g">The g.</param>
  Public Sub New(ByVal g As SdoGraphics)
    ' Only the base args are taken here, so every flag keeps its field default.
    MyBase.New(g)
  End Sub
  ' <summary>
  ' Initializes a new instance of the <see cref="SdoShapeDrawArgs" /> class.
  ' </summary>
  ' <param name="d">The d.</param>
  Public Sub New(ByVal d As SdoDrawArgs)
    MyBase.New(d)
  End Sub
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeDrawArgs"/> class.
  ''' </summary>
  ''' <param name="d">The SdoShapeDrawArgs to be copied.</param>
  Public Sub New(ByVal d As SdoShapeDrawArgs)
    ' Copies the base args, then the flags one by one. A flag field added to this class is not
    ' copied unless it is also added to this list.
    MyBase.New(d)
    Me.PaperDraw = d.PaperDraw
    Me.GridDraw = d.GridDraw
    Me.PrintMode = d.PrintMode
    Me.ShapeColor = d.ShapeColor
    Me.LineWidthDraw = d.LineWidthDraw
    Me.LineWidthEdgeDraw = d.LineWidthEdgeDraw
    Me.FillDraw = d.FillDraw
    Me.StartingPointDraw = d.StartingPointDraw
    Me.FunctionPointsDraw = d.FunctionPointsDraw
    Me.PaperColorRightDarkMode = d.PaperColorRightDarkMode
    Me.Monochrome = d.Monochrome
  End Sub
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeDrawArgs" /> class.
  ''' </summary>
  ''' <param name="d">The d.</param>
  ''' <param name="shapeColor">Color of the shape.</param>
  ''' <param name="lineWidthDraw">if set to <c>true</c> [line width draw].</param>
  ''' <param name="lineWidthEdgeDraw">if set to <c>true</c> [line width edge draw].</param>
  ''' <param name="fillDraw">if set to <c>true</c> [fill draw].</param>
  ''' <param name="startingPointDraw">if set to <c>true</c> [starting point draw].</param>
  ''' <param name="functionPointsDraw">if set to <c>true</c> [function points draw].</param>
  ''' <param name="paperColorRightDarkMode">The paper color right dark mode.</param>
  Public Sub New(ByVal d As SdoDrawArgs, ByVal shapeColor As Color, ByVal lineWidthDraw As Boolean, ByVal lineWidthEdgeDraw As Boolean, ByVal fillDraw As Boolean, ByVal startingPointDraw As Boolean, ByVal functionPointsDraw As Boolean, ByVal paperColorRightDarkMode As SdoColorRightDarkModes)
    ' PaperDraw, GridDraw, PrintMode and Monochrome are not parameters, so they keep their field
    ' defaults (True, True, False, False).
    MyBase.New(d)
    Me.ShapeColor = shapeColor
    Me.LineWidthDraw = lineWidthDraw
    Me.LineWidthEdgeDraw = lineWidthEdgeDraw
    Me.FillDraw = fillDraw
    Me.StartingPointDraw = startingPointDraw
    Me.FunctionPointsDraw = functionPointsDraw
    Me.PaperColorRightDarkMode = paperColorRightDarkMode
  End Sub
End Class
''' <summary>
''' Class 図形選択描画用
''' </summary>
Public Class SdoShapeSelectionDrawArgs
  Implements IDisposable
  ''' <summary>
  ''' Makes the body of Dispose run once. Later calls do nothing.
  ''' </summary>
  Protected _disposed As Boolean = False
  ''' <summary>
  ''' 描画先のグラフィック
  ''' </summary>
  Public Graphics As SdoGraphics = Nothing
  ''' <summary>
  ''' 図形の描画用引数
  ''' </summary>
  Public ShapeDrawArgs As SdoShapeDrawArgs = Nothing
  ''' <summary>
  ''' 描画ベース用ペン
  ''' </summary>
  Public DrawPenOfBase As Pen = Nothing
  ''' <summary>
  ''' 描画用ペン
  ''' </summary>
  Public DrawPen As Pen = Nothing
  ''' <summary>
  ''' 領域のマスク用Brush
  ''' </summary>
  Public RegionBrush As Brush = Nothing
  ''' <summary>
  ''' 編集点の図形の外枠用ペン
  ''' </summary>
  Public EditHandleOuterPen As Pen = Nothing
  ''' <summary>
  ''' Pin状態の線色
  ''' </summary>
  Public EditHandlePinPen As Pen = Nothing
  ''' <summary>
  ''' 移動点の線色
  ''' </summary>
  Public EditHandleMovePen As Pen = Nothing
  ''' <summary>
  ''' 編集点の線色
  ''' </summary>
  Public EditHandleNormalPen As Pen = Nothing
  ''' <summary>
  ''' ロック状態の編集点のブラシ
  ''' </summary>
  Public EditHandleLockedBrush As Brush = Nothing

  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeSelectionDrawArgs" /> class.
  ''' </summary>
  ''' <param name="g">The g.</param>
  Public Sub New(ByVal g As SdoGraphics)
    MyBase.New()
    ' Only Graphics is set. ShapeDrawArgs and all pens and brushes stay Nothing until the caller
    ' assigns them.
    Me.Graphics = g
  End Sub
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeSelectionDrawArgs"/> class.
  ''' </summary>
  ''' <param name="d">The SdoShapeDrawArgs to be copied.</param>
  Public Sub New(ByVal d As SdoShapeDrawArgs)
    ' Graphics is taken from the shape draw args, so both draw to the same target. Pens and
    ' brushes stay Nothing.
    Me.Graphics = d.Graphics
    Me.ShapeDrawArgs = d
  End Sub
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeSelectionDrawArgs"/> class.
  ''' </summary>
  ''' <param name="d">The SdoShapeSelectionDrawArgs to be copied.</param>
  Public Sub New(ByVal d As SdoShapeSelectionDrawArgs)
    ' Pens and brushes are copied by reference, not cloned. Disposing either instance disposes
    ' them for both, so neither may be disposed while the other still draws with them.
    Me.Graphics = d.Graphics
    Me.ShapeDrawArgs = d.ShapeDrawArgs
    Me.DrawPenOfBase = d.DrawPenOfBase
    Me.DrawPen = d.DrawPen
    Me.RegionBrush = d.RegionBrush
    Me.EditHandleOuterPen = d.EditHandleOuterPen
    Me.EditHandlePinPen = d.EditHandlePinPen
    Me.EditHandleMovePen = d.EditHandleMovePen
    Me.EditHandleNormalPen = d.EditHandleNormalPen
    Me.EditHandleLockedBrush = d.EditHandleLockedBrush
  End Sub
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoShapeSelectionDrawArgs" /> class.
  ''' </summary>
  ''' <param name="d">The d.</param>
  ''' <param name="shapeDrawArgs">The shape draw arguments.</param>
  ''' <param name="drawPenOfBase">The draw pen of base.</param>
  ''' <param name="drawPen">The draw pen.</param>
  ''' <param name="regionBrush">The region brush.</param>
  ''' <param name="editHandleOuterPen">The edit handle outer pen.</param>
  ''' <param name="editHandlePinPen">The edit handle pin pen.</param>
  ''' <param name="editHandleMovePen">The edit handle move pen.</param>
  ''' <param name="editHandleNormalPen">The edit handle normal pen.</param>
  ''' <param name="editHandleLockedBrash">The edit handle locked brash.</param>
  Public Sub New(ByVal d As SdoShapeDrawArgs, ByVal shapeDrawArgs As SdoShapeDrawArgs, ByVal drawPenOfBase As Pen, ByVal drawPen As Pen, ByVal regionBrush As Brush, ByVal editHandleOuterPen As Pen, ByVal editHandlePinPen As Pen, ByVal editHandleMovePen As Pen, ByVal editHandleNormalPen As Pen, ByVal editHandleLockedBrash As Brush)
    Me.Graphics = d.Graphics
    Me.ShapeDrawArgs = shapeDrawArgs
    ' The pens and brushes passed in belong to this instance from now on. Dispose disposes each
    ' one that is not Nothing.
    Me.DrawPen = drawPen
    Me.DrawPenOfBase = drawPenOfBase
    Me.RegionBrush = regionBrush
    Me.EditHandleOuterPen = editHandleOuterPen
    Me.EditHandlePinPen = editHandlePinPen
    Me.EditHandleMovePen = editHandleMovePen
    Me.EditHandleNormalPen = editHandleNormalPen
    Me.EditHandleLockedBrush = editHandleLockedBrash
  End Sub
  ''' <summary>
  ''' Disposes this instance.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
  ''' <summary>
  ''' Releases unmanaged and - optionally - managed resources.
  ''' </summary>
  ''' <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _disposed Then
      If disposing Then
        ' Only pens and brushes are disposed. Graphics and ShapeDrawArgs are never disposed by
        ' this class; they are only set to Nothing below.
        If Me.DrawPenOfBase IsNot Nothing Then
          Me.DrawPenOfBase.Dispose()
        End If
        If Me.DrawPen IsNot Nothing Then
          Me.DrawPen.Dispose()
        End If
        If Me.RegionBrush IsNot Nothing Then
          Me.RegionBrush.Dispose()
        End If
        If Me.EditHandleOuterPen IsNot Nothing Then
          Me.EditHandleOuterPen.Dispose()
        End If
        If Me.EditHandlePinPen IsNot Nothing Then
          Me.EditHandlePinPen.Dispose()
        End If
        If Me.EditHandleMovePen IsNot Nothing Then
          Me.EditHandleMovePen.Dispose()
        End If
        If Me.EditHandleNormalPen IsNot Nothing Then
          Me.EditHandleNormalPen.Dispose()
        End If
        If Me.EditHandleLockedBrush IsNot Nothing Then
          Me.EditHandleLockedBrush.Dispose()
        End If
      End If
      ' 制御は1度だけ。デストラクタは絶対に作らない。
      Me.Graphics = Nothing
      ' The fields are cleared whether or not disposing is True. After the first Dispose every
      ' field reads Nothing.
      Me.ShapeDrawArgs = Nothing
      Me.DrawPenOfBase = Nothing
      Me.DrawPen = Nothing
      Me.RegionBrush = Nothing
      Me.EditHandleOuterPen = Nothing
      Me.EditHandlePinPen = Nothing
      Me.EditHandleMovePen = Nothing
      Me.EditHandleNormalPen = Nothing
      Me.EditHandleLockedBrush = Nothing
      _disposed = True
    End If
  End Sub
End Class
''' <summary>
''' Class SDO Mouse操作用描画用
''' </summary>
Public Class SdoMouseActionDrawArgs
  Inherits SdoDrawArgs

  ''' <summary>Initializes a new instance of the <see cref="SdoMouseActionDrawArgs" /> class.</summary>
  ''' <param name="g">The g.</param>
  Public Sub New(ByVal g As SdoGraphics)
    MyBase.New(g)
  End Sub
  ''' <summary>Initializes a new instance of the <see cref="SdoMouseActionDrawArgs" /> class.</summary>
  ''' <param name="d">The d.</param>
  Public Sub New(ByVal d As SdoDrawArgs)
    MyBase.New(d)
  End Sub
  ''' <summary>Initializes a new instance of the <see cref="SdoMouseActionDrawArgs"/> class.</summary>
  ''' <param name="d">The SdoDrawArgs to be copied.</param>
  Public Sub New(ByVal d As SdoMouseActionDrawArgs)
    ' Pens and brushes, including SnapGridPen, are shared by reference with d. Disposing either
    ' copy disposes them for the other.
    MyBase.New(d)
    Me.DrawPen = d.DrawPen
    Me.SupportDrawPen = d.SupportDrawPen
    Me.PoleLinePen = d.PoleLinePen
    Me.SelectionRectPen = d.SelectionRectPen
    Me.SnapGridPen = d.SnapGridPen
    Me.SnapIntersectPointPen = d.SnapIntersectPointPen
    Me.SnapTipPointPen = d.SnapTipPointPen
    Me.SnapMiddlePointPen = d.SnapMiddlePointPen
    Me.SnapOnLinePointPen = d.SnapOnLinePointPen
    Me.SnapConnectPointPen = d.SnapConnectPointPen
    Me.SnapConnectPointShapePen = d.SnapConnectPointShapePen
    Me.SnapRightAngleNearConnectPointPen = d.SnapRightAngleNearConnectPointPen
    Me.SnapLineIntervalPointPen = d.SnapLineIntervalPointPen
    Me.SnapPoleLineOnPointPen = d.SnapPoleLineOnPointPen
    Me.FitConnectPointBrush = d.FitConnectPointBrush
    Me.ActiveEditHandleBrush = d.ActiveEditHandleBrush
  End Sub
  ''' <summary>Initializes a new instance of the <see cref="SdoMouseActionDrawArgs" /> class.</summary>
  ''' <param name="d">The d.</param>
  ''' <param name="drawPen">The draw pen.</param>
  ''' <param name="supportDrawPen">The support draw pen.</param>
  ''' <param name="poleLinePen">The pole line pen.</param>
  ''' <param name="selectionRectPen">The selection rect pen.</param>
  ''' <param name="snapIntersectPointPen">The snap intersect point pen.</param>
  ''' <param name="snapTipPointPen">The snap tip point pen.</param>
  ''' <param name="snapMiddlePointPen">The snap middle point pen.</param>
  ''' <param name="snapOnLinePen">The snap on line pen.</param>
  ''' <param name="snapConnectPointPen">The snap connect point pen.</param>
  ''' <param name="snapConnectPointShapePen">The snap connect point shape pen.</param>
  ''' <param name="snapRightAngleNearConnectPointPen">The snap right angle near connect point pen.</param>
  ''' <param name="snapLineIntervalPointPen">The snap line interval point pen.</param>
  ''' <param name="snapPoleLineOnPointPen">The snap pole line on point pen.</param>
  ''' <param name="fitConnectPointBrush">The fit connect point brush.</param>
  ''' <param name="activeEditHandleBrush">The active edit handle brush.</param>
  Public Sub New(ByVal d As SdoDrawArgs, ByVal drawPen As Pen, ByVal supportDrawPen As Pen, ByVal poleLinePen As Pen, ByVal selectionRectPen As Pen, ByVal snapIntersectPointPen As Pen, ByVal snapTipPointPen As Pen, ByVal snapMiddlePointPen As Pen, ByVal snapOnLinePen As Pen, ByVal snapConnectPointPen As Pen, ByVal snapConnectPointShapePen As Pen, ByVal snapRightAngleNearConnectPointPen As Pen, ByVal snapLineIntervalPointPen As Pen, ByVal snapPoleLineOnPointPen As Pen, ByVal fitConnectPointBrush As Brush, ByVal activeEditHandleBrush As Brush)
    ' SnapGridPen is not a parameter here and stays Nothing. snapOnLinePen is stored in
    ' SnapOnLinePointPen. Every pen and brush passed in is disposed together with this instance.
    MyBase.New(d)
    Me.DrawPen = drawPen
    Me.SupportDrawPen = supportDrawPen
    Me.PoleLinePen = poleLinePen
    Me.SelectionRectPen = selectionRectPen
    Me.SnapIntersectPointPen = snapIntersectPointPen
    Me.SnapTipPointPen = snapTipPointPen
    Me.SnapMiddlePointPen = snapMiddlePointPen
    Me.SnapOnLinePointPen = snapOnLinePen
    Me.SnapConnectPointPen = snapConnectPointPen
    Me.SnapConnectPointShapePen = snapConnectPointShapePen
    Me.SnapRightAngleNearConnectPointPen = snapRightAngleNearConnectPointPen
    Me.SnapLineIntervalPointPen = snapLineIntervalPointPen
    Me.SnapPoleLineOnPointPen = snapPoleLineOnPointPen
    Me.FitConnectPointBrush = fitConnectPointBrush
    Me.ActiveEditHandleBrush = activeEditHandleBrush
  End Sub
  ''' <summary>Releases unmanaged and - optionally - managed resources</summary>
  ''' <param name="disposing">
  ''' 	<c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
  Protected Overrides Sub Dispose(disposing As Boolean)
    ' Runs only while _disposed is still False. This class's pens and brushes are released and
    ' cleared first, then MyBase.Dispose handles the base part.
    If Not _disposed Then
      If disposing Then
        If Me.DrawPen IsNot Nothing Then
          Me.DrawPen.Dispose()
        End If
        If Me.SupportDrawPen IsNot Nothing Then
          Me.SupportDrawPen.Dispose()
        End If
        If Me.PoleLinePen IsNot Nothing Then
          Me.PoleLinePen.Dispose()
        End If
        If Me.SelectionRectPen IsNot Nothing Then
          Me.SelectionRectPen.Dispose()
        End If
        If Me.SnapGridPen IsNot Nothing Then
          Me.SnapGridPen.Dispose()
        End If
        If Me.SnapIntersectPointPen IsNot Nothing Then
          Me.SnapIntersectPointPen.Dispose()
        End If
        If Me.SnapTipPointPen IsNot Nothing Then
          Me.SnapTipPointPen.Dispose()
        End If
        If Me.SnapMiddlePointPen IsNot Nothing Then
          Me.SnapMiddlePointPen.Dispose()
        End If
        If Me.SnapOnLinePointPen IsNot Nothing Then
          Me.SnapOnLinePointPen.Dispose()
        End If
        If Me.SnapConnectPointPen IsNot Nothing Then
          Me.SnapConnectPointPen.Dispose()
        End If
        If Me.SnapConnectPointShapePen IsNot Nothing Then
          Me.SnapConnectPointShapePen.Dispose()
        End If
        If Me.SnapRightAngleNearConnectPointPen IsNot Nothing Then
          Me.SnapRightAngleNearConnectPointPen.Dispose()
        End If
        If Me.SnapLineIntervalPointPen IsNot Nothing Then
          Me.SnapLineIntervalPointPen.Dispose()
        End If
        If Me.SnapPoleLineOnPointPen IsNot Nothing Then
          Me.SnapPoleLineOnPointPen.Dispose()
        End If
        If Me.FitConnectPointBrush IsNot Nothing Then
          Me.FitConnectPointBrush.Dispose()
        End If
        If Me.ActiveEditHandleBrush IsNot Nothing Then
          Me.ActiveEditHandleBrush.Dispose()
        End If
      End If
      Me.DrawPen = Nothing
      Me.SupportDrawPen = Nothing
      Me.PoleLinePen = Nothing
      Me.SelectionRectPen = Nothing
      Me.SnapGridPen = Nothing
      Me.SnapIntersectPointPen = Nothing
      Me.SnapTipPointPen = Nothing
      Me.SnapMiddlePointPen = Nothing
      Me.SnapOnLinePointPen = Nothing
      Me.SnapConnectPointPen = Nothing
      Me.SnapConnectPointShapePen = Nothing
      Me.SnapRightAngleNearConnectPointPen = Nothing
      Me.SnapLineIntervalPointPen = Nothing
      Me.SnapPoleLineOnPointPen = Nothing
      Me.FitConnectPointBrush = Nothing
      Me.ActiveEditHandleBrush = Nothing

      MyBase.Dispose(disposing)
    End If
  End Sub

  ''' <summary>
  ''' 通常描画ペン
  ''' </summary>
  Public DrawPen As Pen = Nothing
  ''' <summary>
  ''' 補助線描画ペン
  ''' </summary>
  Public SupportDrawPen As Pen = Nothing
  ''' <summary>
  ''' 極線用ペン
  ''' </summary>
  Public PoleLinePen As Pen = Nothing
  ''' <summary>
  ''' 選択枠描画ペン
  ''' </summary>
  Public SelectionRectPen As Pen = Nothing
  ''' <summary>SnapGrid Pen</summary>
  Public SnapGridPen As Pen = Nothing
  ''' <summary>スナップする交点</summary>
  Public SnapIntersectPointPen As Pen = Nothing
  ''' <summary>スナップする端点</summary>
  Public SnapTipPointPen As Pen = Nothing
  ''' <summary>スナップする中点</summary>
  Public SnapMiddlePointPen As Pen = Nothing
  ''' <summary>スナップする線上の点</summary>
  Public SnapOnLinePointPen As Pen = Nothing
  ''' <summary>接続点Pen</summary>
  Public SnapConnectPointPen As Pen = Nothing
  ''' <summary>接続点PenOfShape</summary>
  Public SnapConnectPointShapePen As Pen = Nothing
  ''' <summary>直角みたいに近い座標の移動点スナップペン</summary>
  Public SnapRightAngleNearConnectPointPen As Pen = Nothing
  ''' <summary>等間隔の移動点スナップペン</summary>
  Public SnapLineIntervalPointPen As Pen = Nothing
  ''' <summary>極線上に座標に移動点スナップペン</summary>
  Public SnapPoleLineOnPointPen As Pen = Nothing

  ''' <summary>接続しそうな点のブラシ</summary>
  Public FitConnectPointBrush As Brush = Nothing
  ''' <summary>アクティブ編集ハンドル点のブラシ</summary>
  Public ActiveEditHandleBrush As Brush = Nothing

End Class

''' <summary>
''' Structure Sdo環境の色
''' </summary>
Public Structure SdoEnvironmentColors
  ''' <summary>
  ''' 背景色
  ''' </summary>
  Public Background As Color
  ''' <summary>
  ''' 背景レイヤー色
  ''' </summary>
  Public BackgroundLayer As Color
  ''' <summary>
  ''' 参照ビューレイヤー色
  ''' </summary>
  Public ReferenceViewLayer As Color
  ''' <summary>
  ''' ペーパー色
  ''' </summary>
  Public Paper As Color
  ''' <summary>
  ''' ペーパー境界色
  ''' </summary>
  Public PaperBorder As Color
  ''' <summary>
  ''' ペーパーヘッダー色
  ''' </summary>
  Public PaperHeader As Color

  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoEnvironmentColors"/> struct.
  ''' </summary>
  ''' <param name="background">背景色.</param>
  ''' <param name="backgroundLayer">背景レイヤー色.</param>
  ''' <param name="referenceViewLayer">参照ビューレイヤー色</param>
  ''' <param name="paper">ペーパー色.</param>
  ''' <param name="paperRightDarkMode">指定された色のPaper色の描画明暗方向.</param>
  ''' <param name="paperBorder">ペーパー境界色.</param>
  ''' <param name="paperHeader">ペーパーヘッダー色.</param>
  Public Sub New(ByVal background As Color, ByVal backgroundLayer As Color, ByVal referenceViewLayer As Color, ByVal paper As Color, ByVal paperRightDarkMode As SdoColorRightDarkModes, ByVal paperBorder As Color, ByVal paperHeader As Color)
    Me.Background = background
    Me.BackgroundLayer = backgroundLayer
    Me.ReferenceViewLayer = referenceViewLayer
    Me.Paper = paper
    Me.PaperBorder = paperBorder
    Me.PaperHeader = paperHeader
  End Sub

  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoEnvironmentColors"/> struct.
  ''' </summary>
  ''' <param name="environmentColors">The environment colors.</param>
  Public Sub New(ByVal environmentColors As SdoEnvironmentColors)
    ' Color is a value type, so this copy does not change when the source changes.
    Me.Background = environmentColors.Background
    Me.BackgroundLayer = environmentColors.BackgroundLayer
    Me.ReferenceViewLayer = environmentColors.ReferenceViewLayer
    Me.Paper = environmentColors.Paper
    Me.PaperBorder = environmentColors.PaperBorder
    Me.PaperHeader = environmentColors.PaperHeader
  End Sub
End Structure

''' <summary>
''' Class Sdo ページイベント
''' </summary>
Public Class SdoPageEventArgs
  Inherits System.EventArgs
  Public ReadOnly Page As SdoPage = Nothing
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoPageEventArgs" /> class.
  ''' </summary>
  ''' <param name="page">The page.</param>
  Public Sub New(ByVal page As SdoPage)
    MyBase.New()
    Me.Page = page
  End Sub
End Class
''' <summary>
''' Class SDOレイヤーイベント
''' </summary>
Public Class SdoLayerEventArgs
  Inherits System.EventArgs
  Public ReadOnly Layer As SdoLayer = Nothing
  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoLayerEventArgs" /> class.
  ''' </summary>
  ''' <param name="layer">The layer.</param>
  Public Sub New(ByVal layer As SdoLayer)
    MyBase.New()
    Me.Layer = layer
  End Sub
End Class

''' <summary>
''' Class Sdo マウスイベント
''' </summary>
Public Class SdoMouseEventArgs
  Inherits System.Windows.Forms.MouseEventArgs

  ''' <summary>
  ''' The constructor always replaces this initializer, so handlers see the worldLocation
  ''' argument.
  ''' </summary>
  Public ReadOnly WorldLocation As New SdoPoint
  Public Sub New(ByVal e As MouseEventArgs, worldLocation As SdoPoint)
    ' Button, click count, pixel position and wheel delta are copied from e. The world location
    ' is stored as given and is not computed from e.X and e.Y.
    MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
    Me.WorldLocation = worldLocation
  End Sub

  ''' <summary>世界座標X位置。</summary>
  Public ReadOnly Property WorldX As Double
    Get
      Return Me.WorldLocation.X
    End Get
  End Property
  ''' <summary>世界座標Y位置。</summary>
  Public ReadOnly Property WorldY As Double
    Get
      Return Me.WorldLocation.Y
    End Get
  End Property
End Class
''' <summary>
''' Class SDOキャンセルマウスイベント
''' </summary>
Public Class SdoCancelMouseEventArgs
  Inherits SdoMouseEventArgs

  ''' <summary>キャンセル処理状態/ドラッグ操作をキャンセルすることを返します</summary>
  Public Cancel As Boolean = False
  Public Sub New(ByVal e As MouseEventArgs, worldLocation As SdoPoint)
    MyBase.New(e, worldLocation)
  End Sub
End Class
''' <summary>
''' Class SDO点探索イベント
''' </summary>
Public Class SdoPointSearchingEventArgs
  Inherits SdoMouseEventArgs

  ''' <summary>
  ''' SearchPointDatas is fixed once the args are constructed. SearchFoundPointDatas and Cancel
  ''' stay writable so handlers can change them.
  ''' </summary>
  Public ReadOnly SearchPointDatas As New SdoSearchPointDatas
  Public SearchFoundPointDatas As New SdoSearchFoundPointDatas
  ''' <summary>キャンセル処理状態/ドラッグ操作をキャンセルすることを返します</summary>
  Public Cancel As Boolean = False
  Public Sub New(ByVal mouseEventArgs As MouseEventArgs, ByVal worldLocation As SdoPoint, ByVal searchPointDatas As SdoSearchPointDatas, ByVal searchFoundPointDatas As SdoSearchFoundPointDatas, ByVal cancel As Boolean)
    MyBase.New(mouseEventArgs, worldLocation)
    ' A Nothing argument replaces the default instance, so these fields can be Nothing.
    Me.SearchPointDatas = searchPointDatas
    Me.SearchFoundPointDatas = searchFoundPointDatas
    Me.Cancel = cancel
  End Sub
End Class

''' <summary>
''' Class SDO動作イベント
''' </summary>
Public Class SdoActionEventArgs
  Inherits System.EventArgs
  ''' <summary>
  ''' ActionType is fixed at construction. Argument stays writable.
  ''' </summary>
  Public ReadOnly ActionType As ShapeEventActionTypes
  Public Argument As Object = Nothing
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal argument As Object)
    MyBase.New()
    Me.ActionType = actionType
    Me.Argument = argument
  End Sub
End Class
''' <summary>
''' Class SDO図形動作イベントオブジェクト
''' </summary>
Public Class SdoShapeEventArgs
  Inherits SdoActionEventArgs
  Public ReadOnly Shape As SdoShape = Nothing
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal shape As SdoShape, ByVal argument As Object)
    MyBase.New(actionType, argument)
    Me.Shape = shape
  End Sub
End Class
''' <summary>
''' Class SDOキャンセル図形動作イベント
''' </summary>
''' <seealso cref="Belsara.DrawingObjects.SdoShapeEventArgs" />
Public Class SdoCancelShapeEventArgs
  Inherits SdoShapeEventArgs
  ''' <summary>
  ''' キャンセル状態/プロパティ設定をキャンセル、または、ドラッグ操作をキャンセルする
  ''' </summary>
  Public Cancel As Boolean = False
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal shape As SdoShape, ByVal argument As Object)
    MyBase.New(actionType, shape, argument)
  End Sub
End Class
''' <summary>
''' Class SDO図形連続入力問い合わせイベントオブジェクト
''' </summary>
Public Class SdoShapeQueryContinueInputEventArgs
  Inherits System.EventArgs
  ''' <summary>
  ''' Starts as True and reads False only if a handler sets it.
  ''' </summary>
  Public [Continue] As Boolean = True
  Public LastLocation As SdoPoint

  Public Sub New(lastLocation As SdoPoint)
    Me.LastLocation = lastLocation
  End Sub
End Class
''' <summary>
''' Class SDO図形リストイベントオブジェクト
''' </summary>
''' <seealso cref="Belsara.DrawingObjects.SdoActionEventArgs" />
Public Class SdoShapesEventArgs
  Inherits SdoActionEventArgs
  Public ReadOnly UndoBuffer As SdoUndoBuffer
  ''' <summary>
  ''' Shapes is a fresh collection that is never Nothing. Items are added to it one by one, so the
  ''' caller's collection is not kept, and a Nothing shape or collection leaves it empty.
  ''' </summary>
  Public ReadOnly Shapes As New SdoShapeCollection
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shape As SdoShape, ByVal argument As Object)
    MyBase.New(actionType, argument)
    Me.UndoBuffer = undoBuffer
    If shape IsNot Nothing Then
      Me.Shapes.Add(shape)
    End If
  End Sub
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shapes As SdoShapeCollection, ByVal argument As Object)
    MyBase.New(actionType, argument)
    Me.UndoBuffer = undoBuffer
    If shapes IsNot Nothing Then
      Me.Shapes.AddRange(shapes)
    End If
  End Sub
End Class
''' <summary>
''' Class SDOキャンセル図形リストイベントオブジェクト
''' </summary>
''' <seealso cref="Belsara.DrawingObjects.SdoActionEventArgs" />
Public Class SdoCancelShapesEventArgs
  Inherits SdoActionEventArgs
  Public ReadOnly UndoBuffer As SdoUndoBuffer
  ''' <summary>
  ''' Unlike SdoShapesEventArgs, Layers and Shapes are writable here. A handler can replace the
  ''' whole list, not only change what is in it.
  ''' </summary>
  Public Layers As New List(Of SdoLayer)
  Public Shapes As New SdoShapeCollection
  ''' <summary>
  ''' キャンセル状態/プロパティ設定をキャンセル、または、ドラッグ操作をキャンセルする
  ''' </summary>
  Public Cancel As Boolean = False

  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoCancelShapesEventArgs"/> class.
  ''' </summary>
  ''' <param name="actionType">Type of the action.</param>
  ''' <param name="undoBuffer">The undo buffer.</param>
  ''' <param name="shape">The shape.</param>
  ''' <param name="argument">The argument.</param>
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shape As SdoShape, ByVal argument As Object)
    MyBase.New(actionType, argument)
    Me.UndoBuffer = undoBuffer
    If shape IsNot Nothing Then
      Me.Shapes.Add(shape)
    End If
  End Sub
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shapes As SdoShapeCollection, ByVal argument As Object)
    MyBase.New(actionType, argument)
    Me.UndoBuffer = undoBuffer
    If shapes IsNot Nothing Then
      Me.Shapes.AddRange(shapes)
    End If
  End Sub
  ''' <summary>
  ''' Layers and Shapes are filled independently. A Nothing argument leaves its list empty.
  ''' </summary>
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal layers As List(Of SdoLayer), ByVal shapes As SdoShapeCollection, ByVal argument As Object)
    MyBase.New(actionType, argument)
    Me.UndoBuffer = undoBuffer
    If layers IsNot Nothing Then
      Me.Layers.AddRange(layers)
    End If
    If shapes IsNot Nothing Then
      Me.Shapes.AddRange(shapes)
    End If
  End Sub
End Class
''' <summary>
''' Class SDOオフセットキャンセル図形リストイベントオブジェクト
''' </summary>
''' <seealso cref="Belsara.DrawingObjects.SdoCancelShapesEventArgs" />
Public Class SdoOffsetCancelShapesEventArgs
  Inherits SdoCancelShapesEventArgs
  ''' <summary>
  ''' A plain field, so a handler can change the offset before the action uses it.
  ''' </summary>
  Public Offset As SdoPoint
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal offset As SdoPoint, ByVal shape As SdoShape, ByVal argument As Object)
    MyBase.New(actionType, undoBuffer, shape, argument)
    Me.Offset = offset
  End Sub
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal offset As SdoPoint, ByVal shapes As SdoShapeCollection, ByVal argument As Object)
    MyBase.New(actionType, undoBuffer, shapes, argument)
    Me.Offset = offset
  End Sub
  Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal offset As SdoPoint, ByVal layers As List(Of SdoLayer), ByVal shapes As SdoShapeCollection, ByVal argument As Object)
    MyBase.New(actionType, undoBuffer, layers, shapes, argument)
    Me.Offset = offset
  End Sub
End Class

''' <summary>
''' Class SDOシステムメッセージをテキストボックスに表示するよう指示するイベント
''' </summary>
Public Class SdoShowMessage
  Inherits System.EventArgs
  Public text As String = ""
  Public Sub New(ByVal text As String)
    Me.text = text
  End Sub
End Class
