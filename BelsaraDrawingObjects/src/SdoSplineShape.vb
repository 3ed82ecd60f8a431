Option Explicit On
Option Strict On

''' <summary>
''' Represents a one-dimensional spline drawn as a chain of cubic Bezier segments through its
''' vertices. RefreshBefore turns Vertexes into a polyline in WorkDatas, sampling each segment
''' SplineSeparateCount times, and sets the pin to the first vertex. DrawEditHandleMoving redraws
''' the same curve on the fly with one vertex shifted by the drag offset, or previews the whole
''' shape shifted for the move handle. Both pad the vertex list with a copy at each end so the first
''' and last segments also get four control points.
''' </summary>
<Serializable> _
Public Class SdoSplineShape
	Inherits SdoShape
	'**************************************************************************************************
	'		初期化処理
	'**************************************************************************************************
	Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
		MyBase.New(ownerCollection, key, layerKey)
	End Sub
	'**************************************************************************************************
	'		図形タイプ取得
	'**************************************************************************************************
	Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
		Get
			Return SdoShapeTypes.スプライン
		End Get
	End Property
	'**************************************************************************************************
	'		図形次元取得
	'**************************************************************************************************
	Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
		Get
			Return SdoShapeDimensions.次元1
		End Get
	End Property
	'**************************************************************************************************
	'		編集ポイントMove時の描画
	'**************************************************************************************************
	Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
		' ......................
		' 移動はオフセットからの描画
		If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
			' The inherited DrawMoving previews the whole shape shifted by the offset.
			DrawMoving(d, offsetX, offsetY)
			Exit Sub
		End If
		With Me
			Dim g As SdoGraphics = d.Graphics
			' ............................
			' 描画頂点ポイント生成
			Dim points(.Vertexes.Count + 1) As SdoPoint
			For index As Integer = 0 To .Vertexes.Count - 1
				points(index + 1) = .Vertexes.Item(index)
			Next
			' ............................
			' 制御点として登録されているポイントのインデックスを取得
			Dim index2 As Integer = 0
			Select Case editHandle.HandleType
				Case SdoShapeEditHandleTypes.始点
					index2 = 0
				Case SdoShapeEditHandleTypes.終点
					' The start and end handles map to the first and last vertices; other handles
					' carry their own vertex index.
					index2 = .Vertexes.Count - 1
				Case Else
					index2 = editHandle.VertexesPointIndex
			End Select
			' ............................
			' オフセット適用
			points(index2 + 1).X += offsetX
			points(index2 + 1).Y += offsetY
			' ............................
			' 始点終点を線分にするために新たに頂点生成
			points(0) = points(1)
			points(points.Length - 1) = points(points.Length - 2)
			' ............................
			' 描画
			For index As Integer = 1 To .Vertexes.Count - 1
				' ............................
				' 描画ポイント生成
				Dim bezierCvt As SdoPoint4 = SdoTools.GetBezierCvt(points(index - 1), points(index), points(index + 1), points(index + 2))
				Dim startPoint As SdoPoint = New SdoPoint(bezierCvt.X1, bezierCvt.Y1)
				Dim endPoint As SdoPoint
				' ............................
				' ベジェ曲線に合わせてポイント生成
				For bezierIndex As Integer = 1 To 25
					' ............................
					' 描画先ポイント生成
					endPoint = SdoTools.GetBezierData(bezierCvt, bezierIndex / 25)
					' ............................
					' 線分描画
					g.DrawLine(d.DrawPen, startPoint, endPoint)
					' Each end point becomes the next start, so 25 short lines per segment
					' approximate the curve; the preview uses a fixed 25 rather than
					' SplineSeparateCount.
					startPoint = endPoint
				Next
			Next
		End With
	End Sub
	'**************************************************************************************************
	'		作業データ生成
	'**************************************************************************************************
	Protected Overrides Sub RefreshBefore()
		With Me
			.WorkDatas.Clear()
			' With fewer than two vertices WorkDatas stays empty and the pin is left unchanged.
			If .Vertexes.Count < 2 Then
				Exit Sub
			End If
			' The pin follows the first vertex on every refresh.
			Me._pin = .Vertexes.Item(0)
			' 始点終点を線分にするために両端の頂点を重ねる (DrawEditHandleMoving と同じ)
			Dim points(.Vertexes.Count + 1) As SdoPoint
			For index As Integer = 0 To .Vertexes.Count - 1
				points(index + 1) = .Vertexes.Item(index)
			Next
			points(0) = points(1)
			points(points.Length - 1) = points(points.Length - 2)
			' The first vertex is stored once; each segment then adds samples for parameters above
			' 0 up to 1, so 3 vertices give 1 + 2 × SplineSeparateCount points.
			.WorkDatas.Add(points(1))
			For index As Integer = 1 To .Vertexes.Count - 1
				Dim bezierCvt As SdoPoint4 = SdoTools.GetBezierCvt(points(index - 1), points(index), points(index + 1), points(index + 2))
				For bezierIndex As Integer = 1 To SdoConstants.SplineSeparateCount
					.WorkDatas.Add(SdoTools.GetBezierData(bezierCvt, bezierIndex / SdoConstants.SplineSeparateCount))
				Next
			Next
		End With
	End Sub
End Class
