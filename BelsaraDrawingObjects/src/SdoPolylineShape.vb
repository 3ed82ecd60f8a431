' Polyline shape, open or closed, whose vertices can be dragged one at a time through start, end
' or indexed handles, or moved all together with the move handle. While dragging, the outline is
' previewed with the chosen vertex offset; on commit that vertex itself is offset. Refresh fills
' WorkDatas with either the plain vertices or a corner-rounded point list.
Imports System.Drawing.Drawing2D
Imports System.Drawing

''' <summary>
''' ポリライン
'''   ResizeHandle ：なし
'''   HitTestLine  ：線、ベジェ
'''   HitTestFace  ：塗りつぶし、塗りつぶし+自由図形
'''   VertexesStatic：
''' </summary>
<Serializable()> _
Public Class SdoPolylineShape
	Inherits SdoShape


	Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
		MyBase.New(ownerCollection, key, layerKey)
	End Sub

	Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
		Get
			Return SdoShapeTypes.ポリライン
		End Get
	End Property

	Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
		Get
			Return SdoShapeDimensions.次元1
		End Get
	End Property

#Region " [移動中の処理] "

	Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

		If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
			Me.DrawMoving(d, offsetX, offsetY)
		Else
			With Me
				Dim g As SdoGraphics = d.Graphics
				Dim pts As New SdoPoints(.Vertexes)
				Dim index As Integer = 0
				' Start and end handles map to the first and last vertex; any other handle uses
				' its own vertex index.
				Select Case editHandle.HandleType
					Case SdoShapeEditHandleTypes.始点
						index = 0
					Case SdoShapeEditHandleTypes.終点
						index = .Vertexes.Count - 1
					Case Else
						index = editHandle.VertexesPointIndex
				End Select
				pts.Item(index).Offset(offsetX, offsetY)
				' Segments join neighbouring points, and a closed shape adds a last segment back
				' to the first: with 4 vertices that is 0-1, 1-2, 2-3 and then 3-0.
				For i As Integer = 0 To pts.Count - 2
					g.DrawLine(d.DrawPen, pts.Item(i), pts.Item(i + 1))
				Next i
				If .Closed Then
					g.DrawLine(d.DrawPen, pts.Item(pts.Count - 1), pts.Item(0))
				End If
			End With
		End If

	End Sub

#End Region

#Region " [ハンドル] "

	Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

		If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
			Me.MoveOffset(offsetX, offsetY)
		Else
			With Me
				Dim index As Integer = 0
				Select Case editHandle.HandleType
					Case SdoShapeEditHandleTypes.始点
						index = 0
					Case SdoShapeEditHandleTypes.終点
						index = .Vertexes.Count - 1
					Case Else
						index = editHandle.VertexesPointIndex
				End Select
				' Only the chosen vertex moves, and FunctionPoints is emptied after the change.
				.Vertexes.Item(index).Offset(offsetX, offsetY)
				.FunctionPoints.Clear()
			End With
		End If

	End Sub

#End Region

#Region " 内部 "

#Region " [Refreshの処理] "

	Protected Overrides Sub RefreshBefore()
		With Me
			' WorkDatas is cleared first; with fewer than two vertices it stays empty and the pin
			' keeps its last value.
			.WorkDatas.Clear()
			If .Vertexes.Count >= 2 Then
				' 点群
				Me._pin = .Vertexes.Item(0)

				' 角の丸み
				If .VertexCornerType = SdoVertexCornerTypes.角 Then
					' Sharp corners use the vertices unchanged.
					.WorkDatas.Import(.Vertexes)
				Else
					' ステップを追加
					Dim minCount As Integer = SdoConstants.CircleDivMinCount
					Dim maxLineLength As Integer = SdoConstants.CircleDivMaxLineLength
					' Division limits come from the root when the shape is attached to one,
					' otherwise from the SdoConstants defaults.
					If Me.Root IsNot Nothing Then
						minCount = Me.Root.CircleDivMinCount
						maxLineLength = Me.Root.CircleDivMaxLineLength
					End If

					Call SdoTools.CreateCornerCirclePoints(.Vertexes, .VertexCornerRadius, minCount, maxLineLength, .WorkDatas)
				End If
			End If
		End With
	End Sub

#End Region


#End Region


End Class
