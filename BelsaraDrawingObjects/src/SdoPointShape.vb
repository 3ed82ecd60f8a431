' Zero-dimensional point shape drawn as a one-pixel stroke at its center, whether normal, selected
' or being dragged. It has no individual handles, so any handle drag is drawn as a move of the
' whole shape, and refresh pins the shape at its center.
Imports System.Drawing

''' <summary>
''' 点
'''   ResizeHandle ：なし
'''   HitTestLine  ：なし
'''   HitTestFace  ：なし
'''   VertexesStatic：
''' </summary>
<Serializable()> _
Public Class SdoPointShape
	Inherits SdoShape

	Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
		MyBase.New(ownerCollection, key, layerKey)
	End Sub


	Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
		Get
			Return SdoShapeTypes.点
		End Get
	End Property

	Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
		Get
			Return SdoShapeDimensions.次元0
		End Get
	End Property


#Region " [形の描画] "

	Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
		With Me
			' A point with an empty line color is not drawn at all.
			If .LineColor = Color.Empty Then Exit Sub

			Dim g As SdoGraphics = d.Graphics
			Dim pen As Pen = .CreateDrawPen(d)
			Dim pt As Point = g.GetDevicePoint(Me.Center)

			' A line one device pixel long gives the point a visible mark at its center.
			g.Device.DrawLine(pen, pt.X, pt.Y, pt.X + 1, pt.Y)

			' The pen made by CreateDrawPen is disposed here; the selection and moving pens come
			' from the draw arguments and are not disposed in this class.
			pen.Dispose()
		End With
	End Sub

#End Region

#Region " [形の選択時の描画] "

	Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)
		Dim g As SdoGraphics = d.Graphics
		Dim pt As Point = g.GetDevicePoint(Me.Center)

		g.Device.DrawLine(d.DrawPen, pt.X, pt.Y, pt.X + 1, pt.Y)

	End Sub

#End Region

#Region " 移動時の描画 "
	Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
		Dim g As SdoGraphics = d.Graphics
		' The offset is added in page coordinates before conversion to device pixels.
		Dim pt As Point = g.GetDevicePoint(Me.Center.X + offsetX, Me.Center.Y + offsetY)
		g.Device.DrawLine(d.DrawPen, pt.X, pt.Y, pt.X + 1, pt.Y)
	End Sub

	Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
		' A point has a single position, so every handle drag is previewed as a move of the whole
		' shape.
		Me.DrawMoving(d, offsetX, offsetY)
	End Sub
#End Region

#Region " 内部 "

	' [Refresh時の処理] 
	Protected Overrides Sub RefreshBefore()
		' The pin tracks the center each time the shape is refreshed.
		_pin = Me.Center
	End Sub
#End Region

End Class
