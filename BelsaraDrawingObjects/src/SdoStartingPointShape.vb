' Represents a drawing's reference point as a zero-dimension shape. Its Draw marks Center with
' small device-pixel squares and two concentric circles sized in world units, and draws only when
' the draw arguments request starting points. Dragging any of its edit handles is previewed as a
' move of the whole shape, and before each refresh the shape's pin is set to its center.
Option Explicit On
Option Strict On

<Serializable> _
Public Class SdoStartingPointShape
	Inherits SdoShape
	'**************************************************************************************************
	'		初期化処理
	'**************************************************************************************************
	Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
		' Construction is passed straight to SdoShape with the same owner collection, key and
		' layer key.
		MyBase.New(ownerCollection, key, layerKey)
	End Sub
	'**************************************************************************************************
	'		図形タイプ取得
	'**************************************************************************************************
	Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
		Get
			' Fixed type, which callers can test without casting.
			Return SdoShapeTypes.図面基準点
		End Get
	End Property
	'**************************************************************************************************
	'		図形次元取得
	'**************************************************************************************************
	Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
		Get
			' Zero-dimensional: the shape is a point located at Center.
			Return SdoShapeDimensions.次元0
		End Get
	End Property
	'**************************************************************************************************
	'		描画処理
	'**************************************************************************************************
	Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
		' .................
		' チェック
		If d.StartingPointDraw = False Then Exit Sub
		' ...........................
		' 変数用意
		With Me
			Dim g As SdoGraphics = d.Graphics
			Dim drawDevice As Graphics = g.Device
			Dim devicePoint As Point = g.GetDevicePoint(.Center)
			' A pen is created on each call and disposed at the end of Draw.
			Dim pen As Pen = Me.CreateDrawPen(d)
			' ...........................
			' 描画
			With devicePoint
				' A 2 by 2 pixel square around the center device point, plus a 1 by 1 square at
				' the point itself, so the marker keeps the same screen size at any zoom.
				drawDevice.DrawRectangle(pen, .X - 1, .Y - 1, 2, 2)
			End With
			drawDevice.DrawRectangle(pen, devicePoint.X, devicePoint.Y, 1, 1)
			' ...........................
			' 描画
			Dim width As Integer = 160
			' Circles with radii of 160 and 200 world units, passed as the corners of their
			' bounding squares, so their size on screen follows the zoom.
			g.DrawEllipse(pen, .Center.X - width, .Center.Y - width, .Center.X + width, .Center.Y + width)
			width = 200
			g.DrawEllipse(pen, .Center.X - width, .Center.Y - width, .Center.X + width, .Center.Y + width)
			pen.Dispose()
		End With
	End Sub
	'**************************************************************************************************
	'		編集ポイントMove時の描画
	'**************************************************************************************************
	Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
		' Any edit handle drag is drawn as a move of the whole point by the same offset.
		DrawMoving(d, offsetX, offsetY)
	End Sub
	'**************************************************************************************************
	'		Refresh前処理
	'**************************************************************************************************
	Protected Overrides Sub RefreshBefore()
		' The pin is taken from Center before each refresh, so it always coincides with the point.
		_pin = Me.Center
	End Sub
End Class
