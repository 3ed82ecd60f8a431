' Draws an ellipse as a two-dimensional SdoShape in its plain, selected, moving and
' handle-dragging forms. When _angle is 0, each path draws straight from the left-bottom point
' plus Width and Height. Otherwise it works from the point list in WorkDatas, which RefreshBefore
' fills with points generated around the centre. The rotated paths read WorkDatas.Item(0), so they
' need that list to hold at least one point.
Option Explicit On

Imports System.Drawing

''' <summary>
''' Class SDO楕円図形
''' </summary>
<Serializable()>
Public Class SdoEllipseShape
  Inherits SdoShape

  ''' <summary>
  ''' Initializes a new instance of the <see cref="SdoEllipseShape" /> class.
  ''' </summary>
  ''' <param name="ownerCollection">The owner collection.</param>
  ''' <param name="key">The key.</param>
  ''' <param name="layerKey">The layer key.</param>
  Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
    MyBase.New(ownerCollection, key, layerKey)
  End Sub

  ''' <summary>図形の種類</summary>
  Public Overrides ReadOnly Property ShapeType As SdoShapeTypes
    Get
      Return SdoShapeTypes.楕円
    End Get
  End Property

  ''' <summary>図形の次元</summary>
  Public Overrides ReadOnly Property ShapeDimension As SdoShapeDimensions
    Get
      Return SdoShapeDimensions.次元2
    End Get
  End Property

  ''' <summary>
  ''' 図形を描画する
  ''' </summary>
  ''' <param name="d">The d.</param>
  Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
    Dim g As SdoGraphics = d.Graphics
    Dim leftBottom As SdoPoint
    Dim fillBrush As Brush
    Dim deviceRegion As Region
    Dim drawPen As Pen
    Dim edgeRatio As Single
    Dim lineRegion As SdoRegion
    Dim points As SdoPoints
    With Me
      leftBottom = .GetLeftBottomPoint()
      ' Filling is skipped when the draw args turn it off or no fill colour is set. The brush is
      ' made for this call and disposed once the fill is done.
      If d.FillDraw AndAlso .FillColor <> Color.Empty Then
        fillBrush = .CreateFillBrush(d)
        If ._angle = 0 Then
          ' The third and fourth arguments are the opposite corner, not a size: left-bottom (2,3)
          ' with Width 10 and Height 6 passes (2,3) and (12,9).
          g.FillEllipse(fillBrush, leftBottom.X, leftBottom.Y, leftBottom.X + .Width, leftBottom.Y + .Height)
        Else
          ' A rotated ellipse is filled through a device region. If no region comes back, nothing
          ' is filled.
          deviceRegion = .CreateDeviceRegion(g)
          If deviceRegion IsNot Nothing Then
            g.Device.FillRegion(fillBrush, deviceRegion)
            deviceRegion.Dispose()
            deviceRegion = Nothing
          End If
        End If
        fillBrush.Dispose()
      End If
      If .LineColor <> Color.Empty Then
        drawPen = .CreateDrawPen(d)
        If ._angle = 0 Then
          If drawPen.Width >= 3.0F AndAlso d.LineWidthEdgeDraw Then
            ' With a pen of width 4, edgeRatio is 0.25, so the compound bands 0–0.25 and 0.75–1
            ' each cover one unit at the two edges and leave the middle hollow.
            edgeRatio = 1.0F / drawPen.Width
            drawPen.CompoundArray = New Single() {0.0F, edgeRatio, 1.0F - edgeRatio, 1.0F}
          End If
          g.DrawEllipse(drawPen, leftBottom.X, leftBottom.Y, leftBottom.X + .Width, leftBottom.Y + .Height)
        ElseIf drawPen.Width >= 3.0F AndAlso d.LineWidthEdgeDraw Then
          ' For a rotated thick edged line, the pen width is set to 0. The band that
          ' GetRegionOfLines builds around WorkDatas with LineWidth is then traced as a polygon.
          drawPen.Width = 0.0F
          lineRegion = SdoTools.GetRegionOfLines(.WorkDatas, True, LineWidth, CircleDivMinCount, CircleDivMaxLineLength)
          g.DrawPolygon(drawPen, lineRegion)
        Else
          points = New SdoPoints(.WorkDatas)
          ' Adding the first point again at the end closes the outline drawn by DrawLines.
          points.Add(.WorkDatas.Item(0))
          g.DrawLines(drawPen, points)
        End If
        drawPen.Dispose()
      End If
    End With
  End Sub

  ''' <summary>
  ''' 選択状態を描画する
  ''' </summary>
  ''' <param name="d">The d.</param>
  Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)
    Dim g As SdoGraphics = d.Graphics
    Dim leftBottom As SdoPoint
    Dim points As SdoPoints
    With Me
      If ._angle = 0 Then
        leftBottom = .GetLeftBottomPoint()
        ' The base pen is drawn first and DrawPen second, so the second stroke lies over the first
        ' along the same outline.
        g.DrawEllipse(d.DrawPenOfBase, leftBottom.X, leftBottom.Y, leftBottom.X + .Width, leftBottom.Y + .Height)
        g.DrawEllipse(d.DrawPen, leftBottom.X, leftBottom.Y, leftBottom.X + .Width, leftBottom.Y + .Height)
      Else
        points = New SdoPoints(.WorkDatas)
        points.Add(.WorkDatas.Item(0))
        g.DrawLines(d.DrawPenOfBase, points)
        g.DrawLines(d.DrawPen, points)
      End If
    End With
  End Sub

  ''' <summary>
  ''' 移動中の図形を描画する
  ''' </summary>
  ''' <param name="d">The d.</param>
  ''' <param name="offsetX">The offset x.</param>
  ''' <param name="offsetY">The offset y.</param>
  Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
    Dim g As SdoGraphics = d.Graphics
    Dim leftBottom As SdoPoint
    Dim points As SdoPoints
    With Me
      If ._angle = 0 Then
        leftBottom = .GetLeftBottomPoint()
        g.DrawEllipse(d.DrawPen, leftBottom.X + offsetX, leftBottom.Y + offsetY, leftBottom.X + .Width + offsetX, leftBottom.Y + .Height + offsetY)
      Else
        points = New SdoPoints(.WorkDatas)
        points.Add(.WorkDatas.Item(0))
        ' The drag offset shifts the closed point list before it is drawn with the mouse-action
        ' pen.
        points.Offset(offsetX, offsetY)
        g.DrawLines(d.DrawPen, points)
      End If
    End With
  End Sub

  ''' <summary>
  ''' 編集ハンドル移動中の図形を描画する
  ''' </summary>
  ''' <param name="d">The d.</param>
  ''' <param name="editHandle">The edit handle.</param>
  ''' <param name="offsetX">The offset x.</param>
  ''' <param name="offsetY">The offset y.</param>
  Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
    ' Handle dragging goes to the rectangle-type routine with the same arguments.
    DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
  End Sub

  ''' <summary>
  ''' 楕円の座標点を作成する
  ''' </summary>
  Protected Overrides Sub RefreshBefore()
    Dim center, leftBottom, rightTop As SdoPoint
    Dim radiusX As Double = Width / 2
    Dim radiusY As Double = Height / 2
    leftBottom = GetLeftBottomPoint()
    rightTop = New SdoPoint(leftBottom.X + Width, leftBottom.Y + Height)
    ' Optimize is called with the opposite corner before the centre is derived from leftBottom.
    leftBottom.Optimize(rightTop)
    ' With left-bottom (2,3), Width 10 and Height 6, the radii are 5 and 3 and the centre is
    ' (7,6).
    center = New SdoPoint(leftBottom.X + radiusX, leftBottom.Y + radiusY)
    ' CircleDivMinCount and CircleDivMaxLineLength are passed with the centre and radii when
    ' generating the points that replace the WorkDatas contents.
    WorkDatas.Import(SdoTools.CreateEllipsePoints(center, radiusX, radiusY, CircleDivMinCount, CircleDivMaxLineLength))
  End Sub
End Class
