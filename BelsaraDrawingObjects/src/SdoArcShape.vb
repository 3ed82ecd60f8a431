' Represents a one-dimensional arc. The arc is stored as a center, a radius and two vertexes, and
' is edited through three handles: start, end and a third point. RefreshBefore caches the arc as a
' polyline in WorkDatas and pins the shape at its center. While a handle is being dragged,
' DrawEditHandleMoving shifts one of the three handle points. It then rebuilds a circle through
' them and draws the resulting arc as a preview, without changing the stored handles.
Option Strict On

<Serializable()> _
Public Class SdoArcShape
    Inherits Belsara.DrawingObjects.SdoShape

    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.円弧
        End Get
    End Property
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        With Me
            ' The move handle previews the whole shape at the offset instead of reshaping the arc.
            If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                .DrawMoving(d, offsetX, offsetY)
            Else
                ' All three handles are needed to define the arc; with fewer, nothing is drawn.
                If ._editHandles.Count >= 3 Then
                    ' SdoPoint is a structure, so p1 to p3 are copies, and offsetting them below
                    ' leaves the stored handles untouched.
                    Dim p1 As SdoPoint = ._editHandles(0).Point
                    Dim p2 As SdoPoint = ._editHandles(1).Point
                    Dim p3 As SdoPoint = ._editHandles(2).Point
                    Select Case editHandle.HandleType
                        Case SdoShapeEditHandleTypes.始点
                            p1.X += offsetX
                            p1.Y += offsetY
                        Case SdoShapeEditHandleTypes.終点
                            p2.X += offsetX
                            p2.Y += offsetY
                        Case SdoShapeEditHandleTypes.中心点
                            p3.X += offsetX
                            p3.Y += offsetY
                    End Select
                    Dim pa As New SdoPoint
                    Dim r As Double = 0
                    ' The third handle is passed as the middle argument; when GetCircleData
                    ' returns False, no preview is drawn.
                    If SdoTools.GetCircleData(p1, p3, p2, pa, r) Then
                        Dim pts As SdoPoints = Nothing
                        ' The endpoint order passed to CreateArcPoints depends on the orientation
                        ' of the three points, reversed when CCW returns 1, so that the arc is
                        ' built on the side that contains the third point.
                        If SdoTools.CCW(p1, p2, p3) = 1 Then
                            pts = SdoTools.CreateArcPoints(pa, r, p2, p1, SdoConstants.CircleDivMinCount, SdoConstants.CircleDivMaxLineLength)
                        Else
                            pts = SdoTools.CreateArcPoints(pa, r, p1, p2, SdoConstants.CircleDivMinCount, SdoConstants.CircleDivMaxLineLength)
                        End If
                        d.Graphics.DrawLines(d.DrawPen, pts)
                    End If
                End If
            End If
        End With
    End Sub
    Protected Overrides Sub RefreshBefore()
        With Me
            ._pin = .Center
            ' Divides the arc using at least 32 segments, with segments no longer than 10, and
            ' generates it from the first vertex to the second.
            .WorkDatas.Import(SdoTools.CreateArcPoints(.Center, .Radius, .Vertexes.Item(0), .Vertexes.Item(1), SdoConstants.CircleDivMinCount, SdoConstants.CircleDivMaxLineLength))
        End With
    End Sub
End Class
