' Represents a closed one-dimensional circle defined by Center and Radius. Draw fills and then
' outlines the circle, and DrawSelection strokes it twice. The moving and edit-handle previews
' draw an offset or resized circle without changing the shape. RefreshBefore pins the shape at the
' center and caches the outline as a polygon in WorkDatas.
Option Strict On

<Serializable()> _
Public Class SdoCircleShape
    Inherits Belsara.DrawingObjects.SdoShape

    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        ' Runs after the base constructor, so every circle starts closed.
        Me.Closed = True
    End Sub
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.円
        End Get
    End Property
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property
    Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
        Dim g As SdoGraphics = d.Graphics

        With Me
            ' Fills only when the caller asks for fill and a fill color is set; the brush is
            ' disposed as soon as it is used.
            If d.FillDraw AndAlso .FillColor <> Color.Empty Then
                Dim fBrush As Brush = .CreateFillBrush(d)
                g.FillCircle(fBrush, .Center, .Radius)
                fBrush.Dispose()
            End If

            If .LineColor <> Color.Empty Then
                Dim dPen As Pen = .CreateDrawPen(d)
                ' For pens at least 3 wide, a compound array draws only the two edges. For width
                ' 4, dw1 = 0.25 and the array is {0, 0.25, 0.75, 1}, giving two quarter-width
                ' bands with a gap between them.
                If dPen.Width >= 3 AndAlso d.LineWidthEdgeDraw Then
                    Dim dw1 As Single = 1 / dPen.Width
                    dPen.CompoundArray = New Single() {0, dw1, 1 - dw1, 1}
                End If
                g.DrawCircle(dPen, .Center, .Radius)
                dPen.Dispose()
            End If
        End With
    End Sub
    Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)
        ' The base pen is drawn first so that the DrawPen stroke lies on top of it.
        d.Graphics.DrawCircle(d.DrawPenOfBase, Me.Center, Me.Radius)
        d.Graphics.DrawCircle(d.DrawPen, Me.Center, Me.Radius)
    End Sub
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        With Me
            d.Graphics.DrawCircle(d.DrawPen, (.Center.X + offsetX), (.Center.Y + offsetY), .Radius)
        End With
    End Sub

    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        With Me
            If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                .DrawMoving(d, offsetX, offsetY)
            Else
                Dim g As SdoGraphics = d.Graphics
                ' With no edit handles, the offset itself is the radius: an offset of (3, 4)
                ' previews a circle of radius 5, plus a spoke from the center to the dragged
                ' point.
                If ._editHandles.Count = 0 Then
                    g.DrawCircle(d.DrawPen, .Center, Math.Sqrt(Math.Pow(offsetX, 2) + Math.Pow(offsetY, 2)))
                    g.DrawLine(d.DrawPen, .Center.X, .Center.Y, (.Center.X + offsetX), (.Center.Y + offsetY))
                Else
                    Dim i As Integer
                    ' Only the first handle whose type matches the dragged one is used. The new
                    ' radius is the distance from the center to that handle shifted by the offset;
                    ' for example, center (0, 0), handle (10, 0) and offset (0, 5) give r ≈ 11.18.
                    ' If no handle matches, nothing is drawn.
                    For i = 0 To ._editHandles.Count - 1
                        If ._editHandles(i).HandleType = editHandle.HandleType Then
                            Dim r As Double = Math.Sqrt(Math.Pow((._editHandles(i).Point.X + offsetX) - .Center.X, 2) + Math.Pow((._editHandles(i).Point.Y + offsetY) - .Center.Y, 2))
                            g.DrawCircle(d.DrawPen, .Center, r)
                            g.DrawLine(d.DrawPen, .Center.X, .Center.Y, (._editHandles(i).Point.X + offsetX), (._editHandles(i).Point.Y + offsetY))
                            Exit For
                        End If
                    Next
                End If
            End If
        End With
    End Sub

    Protected Overrides Sub RefreshBefore()
        With Me
            ._pin = .Center
            ' The polygon uses the same division limits as arcs: at least 32 segments, each no
            ' longer than 10.
            .WorkDatas.Import(SdoTools.CreateCirclePoints(.Center, .Radius, SdoConstants.CircleDivMinCount, SdoConstants.CircleDivMaxLineLength))
        End With
    End Sub
End Class
