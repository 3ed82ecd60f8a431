' Draws and edits a straight segment defined by two vertices. RefreshBefore sets the pin to the
' segment's midpoint and copies Vertexes into WorkDatas. Draw and the moving previews read both
' end points from WorkDatas items 0 and 1, so they show the vertices as of the last such copy. The
' previews draw with the pen supplied in the mouse-action arguments rather than with the shape's
' own pen.
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' 線分型シェイプ
''' </summary>
<Serializable()> _
Public Class SdoLineShape
    Inherits SdoShape

    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    ''' <summary>
    ''' シェイプタイプ
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.線分
        End Get
    End Property

    ''' <summary>
    ''' シェイプ次元
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    ''' <summary>
    ''' Nothing is drawn when LineColor is Color.Empty. A pen 3 units or wider, with
    ''' LineWidthEdgeDraw on, is drawn as the outline of the region from SdoTools.GetRegionOfLine
    ''' using a width-0 pen, which GDI+ renders one pixel wide. Thinner pens stroke the segment
    ''' directly.
    ''' </summary>
    Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
        If Me.LineColor <> Color.Empty Then
            Dim p As System.Drawing.Pen = Me.CreateDrawPen(d)
            Dim dr As Boolean
            With WorkDatas
                dr = False
                '線の太さが一定以上の場合はエッジ表示(面で描画する)
                '細い場合はそのまま上で描画
                If p.Width >= 3 AndAlso d.LineWidthEdgeDraw = True Then
                    p.Width = 0
                    dr = True
                End If
                If dr = True Then
                    d.Graphics.DrawLines(p, SdoTools.GetRegionOfLine(.Item(0), .Item(1), Me.LineWidth, Me.CircleDivMinCount, Me.CircleDivMaxLineLength))
                Else
                    d.Graphics.DrawLine(p, .Item(0), .Item(1))
                End If

            End With
            ' The pen comes from CreateDrawPen and is released here after either branch.
            p.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' 図形座標を移動量に併せて変換します
    ''' </summary>
    Protected Overrides Sub DrawMovingMe(d As SdoMouseActionDrawArgs, offsetX As Double, offsetY As Double)
        With WorkDatas
            Dim p0 As New SdoPoint(.Item(0).X + offsetX, .Item(0).Y + offsetY)
            Dim p1 As New SdoPoint(.Item(1).X + offsetX, .Item(1).Y + offsetY)
            d.Graphics.DrawLine(d.DrawPen, p0, p1)
        End With
    End Sub

    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' The move handle shifts both ends, the start-point handle shifts only item 0, and every
        ' other handle type shifts only item 1.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            Me.DrawMoving(d, offsetX, offsetY)
            Exit Sub
        Else
            Dim p0 As SdoPoint
            Dim p1 As SdoPoint
            With Me
                Select Case editHandle.HandleType
                    Case SdoShapeEditHandleTypes.始点
                        p0 = New SdoPoint(.WorkDatas.Item(0).X + offsetX, .WorkDatas.Item(0).Y + offsetY)
                        d.Graphics.DrawLine(d.DrawPen, p0, .WorkDatas.Item(1))
                    Case Else
                        p1 = New SdoPoint(.WorkDatas.Item(1).X + offsetX, .WorkDatas.Item(1).Y + offsetY)
                        d.Graphics.DrawLine(d.DrawPen, .WorkDatas.Item(0), p1)
                End Select
            End With
        End If
    End Sub

    Protected Overrides Sub RefreshBefore()
        'ピン座標は線分の中点を設定する
        With Me
            ' Example: vertices (0,0) and (10,4) put the pin at (5,2).
            ._pin.X = (Vertexes.Item(0).X + Vertexes.Item(1).X) / 2
            ._pin.Y = (Vertexes.Item(0).Y + Vertexes.Item(1).Y) / 2

            'ワークエリアにコピー
            .WorkDatas.Import(Vertexes)
        End With
    End Sub

End Class
