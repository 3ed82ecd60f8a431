' Models a text shape: it splits its text into rows, sizes a box from the measured text plus
' margins, and draws each row horizontally or as vertical columns, rotated about the pin when an
' angle is set. It can also draw an optional leader line from a user-placed anchor to the box.
' RefreshBefore fills _texts, Width, Height and the four corner WorkDatas, and RefreshAfter then
' reroutes the leader line against those corners, so drawing, hit tests and edit handles rely on a
' refresh after any text, font or margin change. Move, rotate, mirror and scale update the pin,
' leader points and function points, and pass the same operation to child shapes through the owner
' collection. Import, LoadXml and AppendXml copy or persist the text and leader fields alongside
' the base class state.
Imports Belsara.DrawingObjects.Utilitys

''' <summary>
''' The leader line is off while TextDrawerLineColor is Color.Empty, and each draw, hit-test, range
''' and handle path checks that first. Item 0 of TextDrawerLinePoints is the anchor the user drags,
''' and the rest of the route is computed toward the box. TextDrawerLineBasePointMoveLock keeps item
''' 0 still during moves until the next refresh. TextDrawerLineSize and TextDrawerLineAngle give the
''' arrowhead side length and its full opening angle in degrees.
''' </summary>
<Serializable()>
Public Class SdoTextShape
	Inherits SdoShape

	'テキスト
	Public Text As String = ""
	'テキスト色
	Public TextColor As Color = Color.Black
	'テキストフォント名称
	Public TextFontName As String = ""
	'テキストフォント高さ
	Public TextFontHeight As Single = 0
	'テキストフォントスタイル
	Public TextFontStyle As FontStyle = FontStyle.Regular
	'テキスト横位置
	Public TextHAligin As SdoTextHAlignTypes = SdoTextHAlignTypes.左揃え
	'テキスト縦位置
	Public TextVAligin As SdoTextVAlignTypes = SdoTextVAlignTypes.上詰め
	'テキスト方向
	Public TextOrientation As SdoTextOrientationTypes = SdoTextOrientationTypes.Horizontal
	'テキスト描画左マージン
	Public TextMarginLeft As Short = 0
	'テキスト描画上マージン
	Public TextMarginTop As Short = 0
	'テキスト描画右マージン
	Public TextMarginRight As Short = 0
	'テキスト描画下マージン
	Public TextMarginBottom As Short = 0
	'テキスト引出線色
	Public TextDrawerLineColor As Color = Color.Empty
	'テキスト引出線線種
	Public TextDrawerLineStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
	'テキスト引出線線幅
	Public TextDrawerLineWidth As Single = 0
	'テキスト引出線形状
	Public TextDrawerLineType As SdoTextDrawerLineTypes = SdoTextDrawerLineTypes.UnderLine
	'テキスト引出線終端形状
	Public TextDrawerLineTipType As SdoTextDrawerLineTipTypes = SdoTextDrawerLineTipTypes.None
	'テキスト引出線
	Public TextDrawerLinePoints As New SdoPoints(0)
	'テキスト引出線基準点移動ロック
	Public TextDrawerLineBasePointMoveLock As Boolean = False
	'テキスト引出線終端サイズ
	Public TextDrawerLineSize As Single = 150
	'テキスト引出線終端角度
	Public TextDrawerLineAngle As Double = 60

	''' <summary>
	''' Only forwards to the base constructor; _texts stays Nothing until the first RefreshBefore.
	''' </summary>
	Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)

		MyBase.New(ownerCollection, key, layerKey)

	End Sub

	Public Overrides ReadOnly Property ShapeType As SdoShapeTypes
		Get
			Return SdoShapeTypes.テキスト
		End Get
	End Property

	Public Overrides ReadOnly Property ShapeDimension As SdoShapeDimensions
		Get
			Return SdoShapeDimensions.次元2
		End Get
	End Property

	''' <summary>
	''' Text and leader fields are copied only when the source is also an SdoTextShape; for any
	''' other shape type, only the base state is imported.
	''' </summary>
	Public Overrides Sub Import(ByVal sourceItem As SdoShape, Optional ByVal deserialized As Boolean = False)

		Dim src = TryCast(sourceItem, SdoTextShape)
		If (src IsNot Nothing) Then
			With src
				Me.Text = .Text
				Me.TextColor = .TextColor
				Me.TextFontName = .TextFontName
				Me.TextFontHeight = .TextFontHeight
				Me.TextFontStyle = .TextFontStyle
				Me.TextHAligin = .TextHAligin
				Me.TextVAligin = .TextVAligin
				Me.TextOrientation = .TextOrientation
				Me.TextMarginLeft = .TextMarginLeft
				Me.TextMarginTop = .TextMarginTop
				Me.TextMarginRight = .TextMarginRight
				Me.TextMarginBottom = .TextMarginBottom
				Me.TextDrawerLineColor = .TextDrawerLineColor
				Me.TextDrawerLineStyle = .TextDrawerLineStyle
				Me.TextDrawerLineWidth = .TextDrawerLineWidth
				Me.TextDrawerLineType = .TextDrawerLineType
				Me.TextDrawerLineTipType = .TextDrawerLineTipType
				Me.TextDrawerLineSize = .TextDrawerLineSize
				Me.TextDrawerLineAngle = .TextDrawerLineAngle
				' Leader points are loaded into this shape's own collection through
				' SdoPoints.Import instead of replacing the field, so references to
				' TextDrawerLinePoints stay attached to this shape.
				Me.TextDrawerLinePoints.Import(.TextDrawerLinePoints)
			End With
		End If

		' The base import runs after the text fields, whether or not the cast succeeded.
		MyBase.Import(sourceItem, deserialized)

	End Sub

	''' <summary>
	''' Row cache built by RefreshBefore and excluded from serialization, so it is Nothing after
	''' construction or deserialization until a refresh runs; GetTextRows and Draw read it.
	''' </summary>
	<NonSerialized()>
	Public _texts As String() = Nothing

	''' <summary>
	''' Gives the row count from the last refresh; for example, "A" &amp; vbCrLf &amp; "B" &amp;
	''' vbCrLf yields 2, because RefreshBefore drops one trailing line break.
	''' </summary>
	Public Function GetTextRows() As Integer

		Return _texts.Length

	End Function

	''' <summary>
	''' Converts the world font height to device pixels for this graphics, then to points at the
	''' device's vertical DPI, so the drawn text follows the current zoom.
	''' </summary>
	Public Overridable Function GetTextFontSize(ByVal g As SdoGraphics) As Single

		Return GetTextFontSize(CSng(g.GetDeviceHeight(Me.TextFontHeight)), g.Device.DpiY)

	End Function

	''' <summary>
	''' Treats TextFontHeight itself as the pixel height; RefreshBefore uses this with a bitmap's
	''' DPI so the measured widths come out in the same units as TextFontHeight.
	''' </summary>
	Public Overridable Function GetTextFontSize(ByVal dpi As Single) As Single

		Return GetTextFontSize(Me.TextFontHeight, dpi)

	End Function

	''' <summary>
	''' Pixels to points: a height of 40 at 96 dpi gives 40 * 72 / 96 = 30, which AdjustFontSize
	''' then snaps.
	''' </summary>
	Public Shared Function GetTextFontSize(ByVal deviceHeight As Single, ByVal dpi As Single) As Single

		Return AdjustFontSize(deviceHeight * 72 / dpi)

	End Function

	Public Shared Function AdjustFontSize(size As Single) As Single

		' Snaps to the nearest multiple of 0.75: 10 / 0.75 = 13.33, which rounds to 13 and gives
		' 9.75. The floor of 0.75 keeps the Font constructor from receiving zero, which it would
		' reject.
		size = CSng(Math.Round(size / 0.75) * 0.75)
		If size < 0.75 Then size = 0.75

		Return size

	End Function

	''' <summary>
	''' The four style properties each test or toggle a single FontStyle bit and leave the other
	''' bits as they are.
	''' </summary>
	Public Overridable Property TextFontBold() As Boolean
		Get
			Return ((Me.TextFontStyle And FontStyle.Bold) = FontStyle.Bold)
		End Get
		Set(ByVal value As Boolean)
			' Setting True ORs the bit in, and setting False masks it out. For example, Bold Or
			' Italic with the value False becomes Italic.
			Me.TextFontStyle = CType(IIf(value, Me.TextFontStyle Or FontStyle.Bold, Me.TextFontStyle And (Not FontStyle.Bold)), FontStyle)
		End Set
	End Property

	Public Overridable Property TextFontItalic() As Boolean
		Get
			Return ((Me.TextFontStyle And FontStyle.Italic) = FontStyle.Italic)
		End Get
		Set(ByVal value As Boolean)
			Me.TextFontStyle = CType(IIf(value, Me.TextFontStyle Or FontStyle.Italic, Me.TextFontStyle And (Not FontStyle.Italic)), FontStyle)
		End Set
	End Property

	Public Overridable Property TextFontStrikethrough() As Boolean
		Get
			Return ((Me.TextFontStyle And FontStyle.Strikeout) = FontStyle.Strikeout)
		End Get
		Set(ByVal value As Boolean)
			Me.TextFontStyle = CType(IIf(value, Me.TextFontStyle Or FontStyle.Strikeout, Me.TextFontStyle And (Not FontStyle.Strikeout)), FontStyle)
		End Set
	End Property

	Public Overridable Property TextFontUnderLine() As Boolean
		Get
			Return ((Me.TextFontStyle And FontStyle.Underline) = FontStyle.Underline)
		End Get
		Set(ByVal value As Boolean)
			Me.TextFontStyle = CType(IIf(value, Me.TextFontStyle Or FontStyle.Underline, Me.TextFontStyle And (Not FontStyle.Underline)), FontStyle)
		End Set
	End Property

	''' <summary>
	''' Draws the base shape first, then each row in _texts, then the leader line on top. A refresh
	''' must have filled _texts beforehand.
	''' </summary>
	Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)

		MyBase.Draw(d)

		Dim g As SdoGraphics = d.Graphics
		Dim fnt As New Font(Me.TextFontName, Me.GetTextFontSize(g), Me.TextFontStyle)
		Dim textBrush As Brush = Me.CreateTextBrush(d)
		' World Y grows upward here, because the top of the box is pos.Y + Height.
		Dim pos As SdoPoint = Me.GetLeftBottomPoint()
		Dim i As Integer
		For i = 0 To Me._texts.Length - 1
			Dim rowText As String = Me._texts(i)
			' The row is measured in device pixels and converted with GetWorldWidth or
			' GetWorldHeight. The vertical branch also uses this horizontal measurement as the
			' column length.
			Dim strBoundBox As SizeF = g.MeasureString(rowText, fnt)
			Dim textPos As New SdoPoint
			If Me.TextOrientation = SdoTextOrientationTypes.Horizontal Then
				Select Case Me.TextHAligin
					Case SdoTextHAlignTypes.右揃え
						' Right alignment: with Width 100, TextMarginRight 5 and a 40-unit row, X
						' is 100 - 5 - 40 = 55.
						textPos.X = Me.Width - Me.TextMarginRight - g.GetWorldWidth(CInt(strBoundBox.Width))
					Case SdoTextHAlignTypes.中央揃え
						' Centre alignment uses the full Width: with Width 100 and a 40-unit row,
						' X is (100 - 40) / 2 = 30.
						textPos.X = (Me.Width - g.GetWorldWidth(CInt(strBoundBox.Width))) / 2
					Case Else
						textPos.X = Me.TextMarginLeft
				End Select
				textPos.X += pos.X
				' Rows stack downward from the top margin. With Height 60, TextMarginTop 5 and
				' TextFontHeight 20, row 0 sits at pos.Y + 55 and row 1 at pos.Y + 35, and each
				' value is the row's top-left for DrawString.
				textPos.Y = pos.Y + Me.Height - Me.TextMarginTop - (Me.TextFontHeight * i)
				If Me._angle = 0.0 Then
					Dim devicepoint As Point = g.GetDevicePoint(textPos)
					g.Device.DrawString(rowText, fnt, textBrush, CSng(devicepoint.X), CSng(devicepoint.Y))
				Else
					' The rotation is appended first. The row anchor is rotated about _pin in
					' world space and then appended as a translation, so text drawn at 0,0 is
					' turned about its own corner and then moved into place. The angle is negated
					' because device Y runs opposite to world Y.
					g.Device.RotateTransform(CSng(-Me._angle), Drawing2D.MatrixOrder.Append)
					Dim devicepoint As Point = g.GetDevicePoint(SdoTools.GetRotationPoint(textPos, Me._pin, Me._angleRadians))
					g.Device.TranslateTransform(devicepoint.X, devicepoint.Y, Drawing2D.MatrixOrder.Append)
					g.Device.DrawString(rowText, fnt, textBrush, 0.0F, 0.0F)
					' Clears the transform after each row, so the next row starts from identity
					' instead of stacking rotations.
					g.Device.ResetTransform()
				End If
			Else
				' Vertical text runs as columns. Each column's top Y comes from TextVAligin, and
				' its X steps leftward by one TextFontHeight per row.
				Select Case Me.TextVAligin
					Case SdoTextVAlignTypes.下詰め
						' Bottom alignment places the column top at TextMarginBottom plus the row
						' length. It is clamped to Height, so a long row starts at the box top
						' instead of above it.
						textPos.Y = Me.TextMarginBottom + g.GetWorldHeight(CInt(strBoundBox.Width))
						If textPos.Y > Me.Height Then
							textPos.Y = Me.Height
						End If
					Case SdoTextVAlignTypes.中央揃え
						' Centre: with Height 100 and a 40-unit row, Y is 100 - (100 - 40) / 2 =
						' 70, so the column spans 70 down to 30; the clamp catches rows longer
						' than the box.
						textPos.Y = Me.Height - (Me.Height - g.GetWorldHeight(CInt(strBoundBox.Width))) / 2
						If textPos.Y > Me.Height Then
							textPos.Y = Me.Height
						End If
					Case Else
						textPos.Y = Me.Height - Me.TextMarginTop
				End Select
				' Row 0 is the rightmost column. With Width 100, TextMarginLeft 5 and
				' TextFontHeight 20, row 0 sits at pos.X + 75 and row 1 at pos.X + 55.
				textPos.X = pos.X + Me.Width - Me.TextMarginLeft - (Me.TextFontHeight * (i + 1))
				textPos.Y += pos.Y
				' A vertical StringFormat is created per row and disposed at the end of that row.
				Dim sf As New StringFormat
				sf.FormatFlags = StringFormatFlags.DirectionVertical
				If Me._angle = 0.0 Then
					Dim devicepoint As Point = g.GetDevicePoint(textPos)
					g.Device.DrawString(rowText, fnt, textBrush, CSng(devicepoint.X), CSng(devicepoint.Y), sf)
				Else
					g.Device.RotateTransform(CSng(-Me._angle), Drawing2D.MatrixOrder.Append)
					Dim devicepoint As Point = g.GetDevicePoint(SdoTools.GetRotationPoint(textPos, Me._pin, Me._angleRadians))
					g.Device.TranslateTransform(devicepoint.X, devicepoint.Y, Drawing2D.MatrixOrder.Append)
					g.Device.DrawString(rowText, fnt, textBrush, 0.0F, 0.0F, sf)
					g.Device.ResetTransform()
				End If
				sf.Dispose()
			End If
		Next
		fnt.Dispose()
		textBrush.Dispose()

		' The leader line is drawn after the text so it overlays the glyphs.
		If Me.TextDrawerLineColor <> Color.Empty Then Me.DrawTextDrawerLine(d)

	End Sub

	''' <summary>
	''' Colour precedence is the draw-args ShapeColor, then the layer's DrawColor, then TextColor.
	''' Pure black or white is then swapped against the paper mode so the text stays visible. The
	''' caller owns and disposes the returned brush.
	''' </summary>
	Protected Function CreateTextBrush(ByVal d As SdoShapeDrawArgs) As Brush

		Dim drawColor As Color = Me.TextColor

		If (d.ShapeColor <> Color.Empty) Then
			drawColor = d.ShapeColor
		ElseIf (Me.Layer.DrawColor <> Color.Empty) Then
			drawColor = Me.Layer.DrawColor
		End If

		' The ARGB comparison matches any black or white with full alpha, however it was
		' constructed. A translucent black is left unchanged.
		Dim textArgb As Integer = drawColor.ToArgb()

		If (textArgb = Color.Black.ToArgb()) Then
			If (d.PaperColorRightDarkMode = SdoColorRightDarkModes.Dark) Then
				drawColor = Color.White
			End If
		Else
			If (textArgb = Color.White.ToArgb()) Then
				If (d.PaperColorRightDarkMode = SdoColorRightDarkModes.Light) Then
					drawColor = Color.Black
				End If
			End If
		End If

		Return New SolidBrush(drawColor)

	End Function

	''' <summary>
	''' At least two points are needed, since point 0 is the arrow tip and point 1 sets the arrow
	''' direction. A route that is only the anchor, which happens when the anchor lies inside the
	''' box, draws nothing.
	''' </summary>
	Protected Overridable Sub DrawTextDrawerLine(ByVal d As SdoShapeDrawArgs)

		If TextDrawerLineColor <> Color.Empty AndAlso Me.TextDrawerLinePoints.Count >= 2 Then
			Dim linePen As Pen = CreateDrawPen(d, TextDrawerLineColor, TextDrawerLineStyle, TextDrawerLineWidth)
			linePen.StartCap = Drawing2D.LineCap.Round
			linePen.EndCap = Drawing2D.LineCap.Round
			d.Graphics.DrawLines(linePen, Me.TextDrawerLinePoints)
			Select Case Me.TextDrawerLineTipType
				Case SdoTextDrawerLineTipTypes.OpenArrow, SdoTextDrawerLineTipTypes.FillArrow
					' Returns the tip plus the two barb ends, in that order, built from the first
					' segment.
					Dim pts As SdoPoints = Me.GetTextDrawerLineArrowPoints(Me.TextDrawerLinePoints, Me.TextDrawerLineSize, Me.TextDrawerLineAngle)
					' A filled arrow fills the triangle and strokes its base. Both arrow kinds
					' then stroke the two sides from the tip.
					If Me.TextDrawerLineTipType = SdoTextDrawerLineTipTypes.FillArrow Then
						Dim fillBrush As New SolidBrush(linePen.Color)
						d.Graphics.FillPolygon(fillBrush, pts)
						fillBrush.Dispose()
						d.Graphics.DrawLine(linePen, pts.Item(1), pts.Item(2))
					End If
					d.Graphics.DrawLine(linePen, pts.Item(0), pts.Item(1))
					d.Graphics.DrawLine(linePen, pts.Item(0), pts.Item(2))
			End Select
			linePen.Dispose()
		End If

	End Sub

	''' <summary>
	''' Drag preview: the box outline plus the leader line shifted by the drag offset. With the move
	''' lock, point 0 stays fixed, matching what MoveOffset will do.
	''' </summary>
	Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)

		DrawMovingRectType(d, offsetX, offsetY)
		If Me.TextDrawerLineColor <> Color.Empty AndAlso Me.TextDrawerLinePoints.Count >= 2 Then
			Dim begin As Integer = 0
			If Me.TextDrawerLineBasePointMoveLock Then begin = 1
			Dim target As New SdoPoints(Me.TextDrawerLinePoints)
			Dim i As Integer
			For i = begin To target.Count - 1
				target.Item(i).Offset(offsetX, offsetY)
			Next
			d.Graphics.DrawLines(d.DrawPen, target)
		End If

	End Sub

	''' <summary>
	''' The 移動 handle previews a whole-shape move. The 調整点 handle is the leader anchor: its preview
	''' shifts item 0 and reroutes the line against the current corners before drawing it. Other
	''' handle types draw nothing here.
	''' </summary>
	Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

		With Me

			If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
				.DrawMoving(d, offsetX, offsetY)
			Else
				Dim g As SdoGraphics = d.Graphics
				If editHandle.HandleType = SdoShapeEditHandleTypes.調整点 Then
					Dim target As New SdoPoints(.TextDrawerLinePoints)
					target.Item(0).Offset(offsetX, offsetY)
					.GetTextDrawerLinePoints(.WorkDatas, .TextDrawerLineType, target)
					With target
						Dim i As Integer
						For i = 0 To .Count - 2
							g.DrawLine(d.DrawPen, .Item(i), .Item(i + 1))
						Next
					End With
				End If
			End If

		End With

	End Sub

	''' <summary>
	''' Applies the same two handle cases for real. Dragging 調整点 moves anchor item 0, then rebuilds
	''' the rest of the route from the current WorkDatas.
	''' </summary>
	Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

		If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
			Me.MoveOffset(offsetX, offsetY)
		Else
			With Me
				If editHandle.HandleType = SdoShapeEditHandleTypes.調整点 Then
					With .TextDrawerLinePoints.Item(0)
						.X += offsetX
						.Y += offsetY
					End With
					.GetTextDrawerLinePoints(.WorkDatas, .TextDrawerLineType, .TextDrawerLinePoints)
				End If
			End With
		End If

	End Sub

	''' <summary>
	''' Item 0 is the tip, and lineRadian points from the tip toward item 1. A point targetSize
	''' units along +X from the tip is rotated by lineRadian ± half the angle. With size 150 and
	''' angle 60, each barb is 150 long and 30 degrees off the line.
	''' </summary>
	Public Function GetTextDrawerLineArrowPoints(ByVal targetPoints As SdoPoints, ByVal targetSize As Single, ByVal targetAngle As Double) As SdoPoints

		Dim returnPoints As New SdoPoints(0)
		returnPoints.Add(targetPoints.Item(0))
		Dim radian As Double = SdoMath.Radians(targetAngle / 2)
		Dim lineRadian As Double
		Dim tipPoint As SdoPoint = targetPoints.Item(1)
		With tipPoint
			lineRadian = SdoTools.GetLineAngle(returnPoints.Item(0), tipPoint)
			.X = returnPoints.Item(0).X + targetSize
			.Y = returnPoints.Item(0).Y
			returnPoints.Add(SdoTools.GetRotationPoint(tipPoint, returnPoints.Item(0), lineRadian + radian))
			returnPoints.Add(SdoTools.GetRotationPoint(tipPoint, returnPoints.Item(0), lineRadian - radian))
		End With

		Return returnPoints

	End Function

	''' <summary>
	''' Children rotate first. The pin and the leader points move only when the box has a nonzero
	''' size. The shape's own angle changes only when ParentAsync is False, while function points
	''' always rotate.
	''' </summary>
	Public Overrides Sub RotationRelative(ByRef center As SdoPoint, ByVal relativeAngleRadians As Double)

		With Me

			Dim childkey As SdoShapeKeys
			For Each childkey In .ChildShapeKeys
				With _ownerCollection(childkey)
					.RotationRelative(center, relativeAngleRadians)
					.Refresh()
				End With
			Next

			If .Width <> 0.0 OrElse .Height <> 0.0 Then
				._pin = SdoTools.GetRotationPoint(._pin, center, relativeAngleRadians)
				If Not .ParentAsync Then
					' The angle is kept normalised in radians, with _angle holding the same value
					' in degrees. Draw reads _angle and the rotation helpers read _angleRadians,
					' so both must change together.
					._angleRadians = SdoMath.RepairRadians(._angleRadians + relativeAngleRadians)
					._angle = SdoMath.Degrees(._angleRadians)
				End If
				With .TextDrawerLinePoints
					Dim j As Integer
					For j = 0 To .Count - 1
						.Item(j) = SdoTools.GetRotationPoint(.Item(j), center, relativeAngleRadians)
					Next
				End With
			End If

			Dim i As Integer
			For i = 0 To .FunctionPoints.Count - 1
				.FunctionPoints.Item(i).Location = SdoTools.GetRotationPoint(.FunctionPoints.Item(i).Location, center, relativeAngleRadians)
			Next

		End With

	End Sub

	''' <summary>
	''' Mirrors about x = pinX using x' = 2 * pinX - x; for example, with pinX 10, x 3 becomes 17.
	''' Children are mirrored without ignoreSync.
	''' </summary>
	Public Overrides Sub ReverseHorizon(ByVal pinX As Double, Optional ByVal ignoreSync As Boolean = False)

		With Me

			Dim childkey As SdoShapeKeys
			For Each childkey In .ChildShapeKeys
				With _ownerCollection(childkey)
					.ReverseHorizon(pinX)
					.Refresh()
				End With
			Next

			._pin.X = pinX * 2 - ._pin.X

			' Only a top-level shape, a non-async child, or a call with ignoreSync negates the
			' angle and swaps the left and right pin types. The centre pin types stay as they are.
			If .ParentShapeKey = SdoShapeKeys.None OrElse Not .ParentAsync OrElse ignoreSync Then
				._angleRadians = SdoMath.RepairRadians(-._angleRadians)
				._angle = SdoMath.Degrees(._angleRadians)
				Select Case ._pinType
					Case SdoShapePinTypes.LeftTop
						._pinType = SdoShapePinTypes.RightTop
					Case SdoShapePinTypes.LeftMiddle
						._pinType = SdoShapePinTypes.RightMiddle
					Case SdoShapePinTypes.LeftBottom
						._pinType = SdoShapePinTypes.RightBottom
					Case SdoShapePinTypes.RightTop
						._pinType = SdoShapePinTypes.LeftTop
					Case SdoShapePinTypes.RightMiddle
						._pinType = SdoShapePinTypes.LeftMiddle
					Case SdoShapePinTypes.RightBottom
						._pinType = SdoShapePinTypes.LeftBottom
				End Select
			End If

			With .TextDrawerLinePoints
				Dim j As Integer
				For j = 0 To .Count - 1
					.Item(j).X = pinX * 2 - .Item(j).X
				Next
			End With

			Dim i As Integer
			For i = 0 To .FunctionPoints.Count - 1
				.FunctionPoints.Item(i).Location.X = pinX * 2 - .FunctionPoints.Item(i).Location.X
			Next

		End With

	End Sub

	''' <summary>
	''' Mirrors about y = pinY using y' = 2 * pinY - y. The rules match ReverseHorizon, except that
	''' top and bottom pin types swap and the middle ones stay.
	''' </summary>
	Public Overrides Sub ReverseVertical(ByVal pinY As Double, Optional ByVal ignoreSync As Boolean = False)

		With Me

			Dim childkey As SdoShapeKeys
			For Each childkey In .ChildShapeKeys
				With _ownerCollection(childkey)
					.ReverseVertical(pinY)
					.Refresh()
				End With
			Next

			._pin.Y = pinY * 2 - ._pin.Y

			If .ParentShapeKey = SdoShapeKeys.None OrElse Not .ParentAsync OrElse ignoreSync Then
				._angleRadians = SdoMath.RepairRadians(-._angleRadians)
				._angle = SdoMath.Degrees(._angleRadians)
				Select Case ._pinType
					Case SdoShapePinTypes.LeftTop
						._pinType = SdoShapePinTypes.LeftBottom
					Case SdoShapePinTypes.LeftBottom
						._pinType = SdoShapePinTypes.LeftTop
					Case SdoShapePinTypes.CenterTop
						._pinType = SdoShapePinTypes.CenterBottom
					Case SdoShapePinTypes.CenterBottom
						._pinType = SdoShapePinTypes.CenterTop
					Case SdoShapePinTypes.RightTop
						._pinType = SdoShapePinTypes.RightBottom
					Case SdoShapePinTypes.RightBottom
						._pinType = SdoShapePinTypes.RightTop
				End Select
			End If

			With .TextDrawerLinePoints
				Dim j As Integer
				For j = 0 To .Count - 1
					.Item(j).Y = pinY * 2 - .Item(j).Y
				Next
			End With

			Dim i As Integer
			For i = 0 To .FunctionPoints.Count - 1
				.FunctionPoints.Item(i).Location.Y = pinY * 2 - .FunctionPoints.Item(i).Location.Y
			Next

		End With

	End Sub

	''' <summary>
	''' Translates the children, pin, leader points and function points by the offset. With the move
	''' lock set, leader item 0 keeps its place so the anchor stays while the box moves.
	''' </summary>
	Public Overrides Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double)

		With Me

			Dim childkey As SdoShapeKeys
			For Each childkey In .ChildShapeKeys
				With _ownerCollection(childkey)
					.MoveOffset(offsetX, offsetY)
					.Refresh()
				End With
			Next

			With ._pin
				.X += offsetX
				.Y += offsetY
			End With

			Dim i As Integer
			Dim begin As Integer = 0
			If Me.TextDrawerLineBasePointMoveLock Then begin = 1
			For i = begin To .TextDrawerLinePoints.Count - 1
				With .TextDrawerLinePoints.Item(i)
					.X += offsetX
					.Y += offsetY
				End With
			Next

			For i = 0 To .FunctionPoints.Count - 1
				With .FunctionPoints.Item(i).Location
					.X += offsetX
					.Y += offsetY
				End With
			Next

		End With

	End Sub

	''' <summary>
	''' Applies a coarse region test first, then the text box. As a fallback it tests only the first
	''' leader segment, items 0 to 1, and only when the leader line is enabled.
	''' </summary>
	Public Overrides Function SearchOfVisible(ByRef searchRectOptimize As SdoRectRegion) As Boolean

		Dim ret As Boolean = False

		If Me.Layer.Visible AndAlso Me.ContainsRectRegion(searchRectOptimize) Then
			If Me.RectInRegion(searchRectOptimize) Then
				ret = True
			Else
				If Me.TextDrawerLineColor <> Color.Empty Then
					With Me.TextDrawerLinePoints
						If .Count >= 2 AndAlso SdoTools.LineInRect(searchRectOptimize, .Item(0), .Item(1)) Then ret = True
					End With
				End If
			End If
		End If

		Return ret

	End Function

	''' <summary>
	''' returnp starts as the search point, so a miss leaves it unchanged. The first hit among
	''' corners 0 to 3 wins, and the leader anchor is tried only after the corners.
	''' </summary>
	Public Overrides Function SearchPointTip(ByRef searchPoint As SdoPoint, ByRef returnp As SdoPoint) As Boolean

		Dim ret As Boolean = False

		returnp = searchPoint

		If Not (Me.Layer.CanPointSearch()) Then Return ret

		With Me

			' The snap tolerance is 10 screen pixels converted to world units, so it stays the
			' same on screen at any zoom.
			Dim w As Double = .Page.ScreenGraphics.GetWorldWidth(10)
			Dim h As Double = .Page.ScreenGraphics.GetWorldHeight(10)
			Dim recr As New SdoRectRegion(searchPoint.X - w, searchPoint.Y - h, searchPoint.X + w, searchPoint.Y + h)

			With .WorkDatas
				Dim i As Integer
				For i = 0 To .Count - 1
					If SdoTools.PointInRect(recr, .Item(i).X, .Item(i).Y) Then
						returnp = .Item(i)
						ret = True
						Exit For
					End If
				Next
			End With

			If Not ret AndAlso Me.TextDrawerLineColor <> Color.Empty AndAlso Me.TextDrawerLinePoints.Count > 0 AndAlso SdoTools.PointInRect(recr, Me.TextDrawerLinePoints.Item(0).X, Me.TextDrawerLinePoints.Item(0).Y) Then
				returnp = Me.TextDrawerLinePoints.Item(0)
				ret = True
			End If

		End With

		Return ret

	End Function

	''' <summary>
	''' textWorkPoints must be the four corners in RefreshBefore's order: left-bottom, right-bottom,
	''' right-top, left-top. Any existing item 0 is kept as the anchor. With no points yet, the
	''' anchor defaults to the box centre for Center or the left-bottom corner for UnderLine.
	''' </summary>
	Public Sub GetTextDrawerLinePoints(ByVal textWorkPoints As SdoPoints, ByVal lineType As SdoTextDrawerLineTypes, ByRef linePoints As SdoPoints)

		With textWorkPoints

			Select Case lineType

				Case SdoTextDrawerLineTypes.Center
					Dim basePoint As New SdoPoint
					' The diagonals 0-2 and 1-3 cross at the box centre, which is the start of the
					' centre route.
					SdoTools.GetLineIntersectPoint(.Item(0), .Item(2), .Item(1), .Item(3), basePoint)
					Dim drawPoint As New SdoPoint
					If linePoints.Count = 0 Then
						drawPoint = basePoint
					Else
						drawPoint = linePoints.Item(0)
					End If
					' An anchor inside the box leaves a one-point route, which draws no line.
					If SdoTools.PointInPolygon(textWorkPoints, drawPoint.X, drawPoint.Y) Then
						linePoints.Clear()
						linePoints.Add(drawPoint)
					Else
						linePoints.Clear()
						linePoints.Add(drawPoint)
						linePoints.Add(drawPoint)
						' The edges are scanned as pairs (previous, i), starting with edge 3-0.
						' Item 1 becomes the first edge intersection reported for the
						' centre-to-anchor segment, and stays equal to the anchor if none is
						' reported.
						Dim firstIndex As Integer = .Count - 1
						Dim i As Integer
						For i = 0 To .Count - 1
							Dim pout As New SdoPoint
							If SdoTools.GetLineIntersectPoint(.Item(firstIndex), .Item(i), basePoint, drawPoint, pout) Then
								linePoints.Item(1) = pout
								Exit For
							End If
							firstIndex = i
						Next
					End If

				Case SdoTextDrawerLineTypes.UnderLine
					Dim drawPoint As New SdoPoint
					If linePoints.Count = 0 Then
						drawPoint = .Item(0)
					Else
						drawPoint = linePoints.Item(0)
					End If
					If SdoTools.PointInPolygon(textWorkPoints, drawPoint.X, drawPoint.Y) Then
						linePoints.Clear()
						linePoints.Add(drawPoint)
					Else
						linePoints.Clear(0)
						linePoints.Add(drawPoint)
						Dim minDist As Double = 0
						Dim minIndex As Integer = 0
						Dim i As Integer
						' i = 0 seeds the minimum, so the nearest corner wins and ties keep the
						' lower index.
						For i = 0 To .Count - 1
							Dim _dist As Double = SdoTools.GetPointDistance(.Item(i).X, .Item(i).Y, drawPoint.X, drawPoint.Y)
							If _dist < minDist OrElse i = 0 Then
								minIndex = i
								minDist = _dist
							End If
						Next
						' Nearest corner 0 or 3 runs the line anchor, left-bottom, right-bottom.
						' Nearest corner 1 or 2 runs it anchor, right-bottom, left-bottom, so the
						' underline starts at the corner closer to the anchor.
						Select Case minIndex
							Case 0
								linePoints.Add(.Item(0))
								linePoints.Add(.Item(1))

							Case 1
								linePoints.Add(.Item(1))
								linePoints.Add(.Item(0))

							Case 2
								linePoints.Add(.Item(1))
								linePoints.Add(.Item(0))
								Dim intersectPoint As New SdoPoint
								If SdoTools.GetLineIntersectPoint(drawPoint, .Item(1), .Item(2), .Item(3), intersectPoint) Then
									Dim textDrawAngleDifference As Double = SdoTools.GetLineAngle(drawPoint, .Item(2)) - SdoTools.GetLineAngle(.Item(2), .Item(1))
									If textDrawAngleDifference < 0.0 Then textDrawAngleDifference += Math.PI * 2
									' For a top-right anchor, the underline is shortened to the
									' right side length times the tangent of the angle difference,
									' capped at the bottom edge length. For example, a side of 20
									' at 45 degrees gives 20. Item 1 is then placed that far from
									' right-bottom toward left-bottom.
									minDist = Math.Abs(Math.Tan(textDrawAngleDifference) * SdoTools.GetPointDistance(.Item(2), .Item(1)))
									Dim dist As Double = SdoTools.GetPointDistance(.Item(0), .Item(1))
									If minDist > dist Then minDist = dist
									linePoints.Item(1) = SdoTools.GetRotationPoint(New SdoPoint(.Item(1).X + minDist, .Item(1).Y), .Item(1), SdoTools.GetLineAngle(.Item(0), .Item(1)))
								End If

							Case Else
								linePoints.Add(.Item(0))
								linePoints.Add(.Item(1))
								Dim intersectPoint As New SdoPoint
								If SdoTools.GetLineIntersectPoint(drawPoint, .Item(0), .Item(2), .Item(3), intersectPoint) Then
									Dim textDrawAngleDifference As Double = SdoTools.GetLineAngle(.Item(3), .Item(0)) - SdoTools.GetLineAngle(drawPoint, .Item(3))
									If textDrawAngleDifference < 0.0 Then textDrawAngleDifference += Math.PI * 2
									' This mirrors the top-right case for a left-top anchor: the
									' length comes from the left side and is measured from
									' left-bottom toward right-bottom.
									minDist = Math.Abs(Math.Tan(textDrawAngleDifference) * SdoTools.GetPointDistance(.Item(3), .Item(0)))
									Dim dist As Double = SdoTools.GetPointDistance(.Item(0), .Item(1))
									If minDist > dist Then minDist = dist
									linePoints.Item(1) = SdoTools.GetRotationPoint(New SdoPoint(.Item(0).X + minDist, .Item(0).Y), .Item(0), SdoTools.GetLineAngle(.Item(1), .Item(0)))
								End If
						End Select
					End If

			End Select

		End With

	End Sub

	''' <summary>
	''' Scales about pin with new = pin + (old - pin) * scale; for example, pin 0, x 10 and scale 2
	''' give 20. Children are scaled and refreshed first.
	''' </summary>
	Public Overrides Sub ChangeScale(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)

		'相対スケール値

		With Me

			Dim childkey As SdoShapeKeys
			For Each childkey In .ChildShapeKeys
				With _ownerCollection(childkey)
					.ChangeScale(pin, scaleXValue, scaleYValue)
					.Refresh()
				End With
			Next

			With ._pin
				.X = pin.X + (.X - pin.X) * scaleXValue
				.Y = pin.Y + (.Y - pin.Y) * scaleYValue
			End With

			.Width *= scaleXValue
			.Height *= scaleYValue
			' The font height follows only the Y factor and is rounded to a whole Short, so 15 *
			' 0.5 = 7.5 becomes 8.
			.TextFontHeight = CShort(.TextFontHeight * scaleYValue)

			With .TextDrawerLinePoints
				Dim j As Integer
				For j = 0 To .Count - 1
					.Item(j).X = pin.X + (.Item(j).X - pin.X) * scaleXValue
					.Item(j).Y = pin.Y + (.Item(j).Y - pin.Y) * scaleYValue
				Next
			End With

			Dim i As Integer
			For i = 0 To .FunctionPoints.Count - 1
				With .FunctionPoints.Item(i).Location
					.X = pin.X + (.X - pin.X) * scaleXValue
					.Y = pin.Y + (.Y - pin.Y) * scaleYValue
				End With
			Next

		End With

	End Sub

	''' <summary>
	''' The range is the bounding box of the four corners, plus every leader point while the line is
	''' enabled. Empty WorkDatas gives a zero rectangle.
	''' </summary>
	Protected Overrides Sub RefreshRangeRect()

		With Me

			If .WorkDatas.Count > 0 Then

				.RectRegion.X1 = .WorkDatas.Item(0).X
				.RectRegion.Y1 = .WorkDatas.Item(0).Y
				.RectRegion.X2 = .WorkDatas.Item(0).X
				.RectRegion.Y2 = .WorkDatas.Item(0).Y

				Dim i As Integer
				For i = 1 To .WorkDatas.Count - 1
					If .WorkDatas.Item(i).X < .RectRegion.X1 Then .RectRegion.X1 = .WorkDatas.Item(i).X
					If .WorkDatas.Item(i).Y < .RectRegion.Y1 Then .RectRegion.Y1 = .WorkDatas.Item(i).Y
					If .WorkDatas.Item(i).X > .RectRegion.X2 Then .RectRegion.X2 = .WorkDatas.Item(i).X
					If .WorkDatas.Item(i).Y > .RectRegion.Y2 Then .RectRegion.Y2 = .WorkDatas.Item(i).Y
				Next

				If .TextDrawerLineColor <> Color.Empty Then
					Dim j As Integer
					For j = 0 To .TextDrawerLinePoints.Count - 1
						If .TextDrawerLinePoints.Item(j).X < .RectRegion.X1 Then .RectRegion.X1 = .TextDrawerLinePoints.Item(j).X
						If .TextDrawerLinePoints.Item(j).Y < .RectRegion.Y1 Then .RectRegion.Y1 = .TextDrawerLinePoints.Item(j).Y
						If .TextDrawerLinePoints.Item(j).X > .RectRegion.X2 Then .RectRegion.X2 = .TextDrawerLinePoints.Item(j).X
						If .TextDrawerLinePoints.Item(j).Y > .RectRegion.Y2 Then .RectRegion.Y2 = .TextDrawerLinePoints.Item(j).Y
					Next
				End If

			Else
				.RectRegion.X1 = 0.0
				.RectRegion.Y1 = 0.0
				.RectRegion.X2 = 0.0
				.RectRegion.Y2 = 0.0
			End If

			.RectRegion.Optimize()

		End With

	End Sub

	''' <summary>
	''' Creates the handle collection lazily, then adds the rect-type handles and one 調整点 handle on
	''' the leader anchor when the line is enabled. Connect-point handles are added only for
	''' top-level or async shapes, and each child present in the owner collection builds its own
	''' handles.
	''' </summary>
	Public Overrides Sub CreateEditHandles()

		If _editHandles Is Nothing Then
			_editHandles = New SdoShapeEditHandles
		End If

		With Me

			.CreateEditHandlesOfRectType(True)

			If .TextDrawerLineColor <> Color.Empty AndAlso .TextDrawerLinePoints.Count > 0 Then _editHandles.Add(SdoShapeEditHandleTypes.調整点, .TextDrawerLinePoints.Item(0), .MoveLocked, .SizeLocked, False, -1, False, Nothing)
			If .ParentShapeKey = SdoShapeKeys.None OrElse .ParentAsync Then Me.AddConnectPointEditHandle(_editHandles)

			Dim childkey As SdoShapeKeys
			Dim shape As SdoShape
			For Each childkey In .ChildShapeKeys
				If _ownerCollection.Contains(childkey) Then
					shape = _ownerCollection(childkey)
					shape.CreateEditHandles()
				End If
			Next

		End With

	End Sub

	Protected Overrides Sub RefreshBefore()

		With Me

			' Splits only on vbCrLf, so a lone line feed stays inside a row. One trailing vbCrLf
			' is dropped so it adds no empty row. Empty Text becomes a single space row, so the
			' box still has one line of height.
			If Me.Text.Length <> 0 Then
				If Me.Text.Length >= vbCrLf.Length AndAlso Me.Text.Substring(Me.Text.Length - vbCrLf.Length, vbCrLf.Length) = vbCrLf Then
					Me._texts = Split(Me.Text.Substring(0, Me.Text.Length - vbCrLf.Length), vbCrLf)
				Else
					Me._texts = Split(Me.Text, vbCrLf)
				End If
			Else
				Me._texts = Split(" ", vbCrLf)
			End If

			If Me.TextOrientation = SdoTextOrientationTypes.Horizontal Then

				Dim bmp As New Bitmap(1, 1)
				Dim g As Graphics = Graphics.FromImage(bmp)
				Dim fnt As New Font(Me.TextFontName, Me.GetTextFontSize(g.DpiX), Me.TextFontStyle)
				' Measures the whole text on a 1x1 bitmap, using TextFontHeight as the pixel
				' height at that bitmap's DPI. The measured width is then used directly as the
				' world width.
				Dim textBoundBox As SizeF = g.MeasureString(If(Me.Text.Length = 0, " ", Me.Text), fnt)
				Dim strw As Double = textBoundBox.Width
				' Height is rows times the font height: 3 rows at 20 with margins 5 and 5 give 70.
				Dim strh As Double = Me.TextFontHeight * Me._texts.Length
				fnt.Dispose()
				g.Dispose()
				bmp.Dispose()

				Me.Width = strw + Me.TextMarginLeft + Me.TextMarginRight
				Me.Height = strh + Me.TextMarginTop + Me.TextMarginBottom

			Else

				Dim sf As New StringFormat
				sf.FormatFlags = StringFormatFlags.DirectionVertical
				Dim bmp As New Bitmap(1, 1)
				Dim g As Graphics = Graphics.FromImage(bmp)
				Dim fnt As New Font(Me.TextFontName, Me.GetTextFontSize(g.DpiX), Me.TextFontStyle)
				Dim textBoundBox As SizeF = g.MeasureString(If(Me.Text.Length = 0, " ", Me.Text), fnt, New PointF(0, 0), sf)
				' In vertical mode the roles swap: the width is one font height per column and the
				' height is the measured vertical run.
				Dim strw As Double = Me.TextFontHeight * Me._texts.Length
				Dim strh As Double = textBoundBox.Height
				fnt.Dispose()
				g.Dispose()
				bmp.Dispose()

				Me.Width = strw + Me.TextMarginLeft + Me.TextMarginRight
				Me.Height = strh + Me.TextMarginTop + Me.TextMarginBottom

			End If

			' The corners are rebuilt unrotated, in the order left-bottom, right-bottom,
			' right-top, left-top. GetTextDrawerLinePoints, SearchPointTip and RefreshRangeRect
			' all index them by that order.
			Dim pos As SdoPoint = Me.GetLeftBottomPoint()
			With Me.WorkDatas
				.Clear()
				.Add(pos.X, pos.Y)
				.Add(pos.X + Me.Width, pos.Y)
				.Add(pos.X + Me.Width, pos.Y + Me.Height)
				.Add(pos.X, pos.Y + Me.Height)
			End With

		End With

	End Sub

	Protected Overrides Sub RefreshAfter()

		' Reroutes the leader line against the fresh corners while keeping its anchor. The move
		' lock is then cleared, so it lasts only until the next refresh.
		If Me.TextDrawerLineColor <> Color.Empty Then Me.GetTextDrawerLinePoints(Me.WorkDatas, Me.TextDrawerLineType, Me.TextDrawerLinePoints)
		Me.TextDrawerLineBasePointMoveLock = False

		MyBase.RefreshAfter()

	End Sub

	''' <summary>
	''' Enums are read as the Byte or Integer widths that AppendXml writes. The leader points are
	''' cleared first, so a missing TextDrawerLinePoints element leaves no stale route. The base
	''' class loads last.
	''' </summary>
	Public Overrides Sub LoadXml(ByVal parent As Xml.XmlElement, ByVal provider As IFormatProvider)

		Me.Text = XmlTools.GetAttributeValueString(parent, "Text")
		Me.TextColor = XmlTools.GetAttributeValueColor(parent, "TextColor")
		Me.TextFontName = XmlTools.GetAttributeValueString(parent, "TextFontName")
		Me.TextFontHeight = XmlTools.GetAttributeValueSingle(parent, "TextFontHeight", provider)
		Me.TextFontStyle = CType(XmlTools.GetAttributeValueInteger(parent, "TextFontStyle"), FontStyle)
		Me.TextHAligin = CType(XmlTools.GetAttributeValueByte(parent, "TextHAligin"), SdoTextHAlignTypes)
		Me.TextVAligin = CType(XmlTools.GetAttributeValueByte(parent, "TextVAligin"), SdoTextVAlignTypes)
		Me.TextOrientation = CType(XmlTools.GetAttributeValueByte(parent, "TextOrientation"), SdoTextOrientationTypes)
		Me.TextMarginLeft = XmlTools.GetAttributeValueShort(parent, "TextMarginLeft")
		Me.TextMarginTop = XmlTools.GetAttributeValueShort(parent, "TextMarginTop")
		Me.TextMarginRight = XmlTools.GetAttributeValueShort(parent, "TextMarginRight")
		Me.TextMarginBottom = XmlTools.GetAttributeValueShort(parent, "TextMarginBottom")
		Me.TextDrawerLineColor = XmlTools.GetAttributeValueColor(parent, "TextDrawerLineColor")
		Me.TextDrawerLineStyle = CType(XmlTools.GetAttributeValueInteger(parent, "TextDrawerLineStyle"), Drawing2D.DashStyle)
		Me.TextDrawerLineWidth = XmlTools.GetAttributeValueSingle(parent, "TextDrawerLineWidth", provider)
		Me.TextDrawerLineType = CType(XmlTools.GetAttributeValueByte(parent, "TextDrawerLineType"), SdoTextDrawerLineTypes)
		Me.TextDrawerLineTipType = CType(XmlTools.GetAttributeValueByte(parent, "TextDrawerLineTipType"), SdoTextDrawerLineTipTypes)
		Me.TextDrawerLineSize = XmlTools.GetAttributeValueSingle(parent, "TextDrawerLineSize", provider)
		Me.TextDrawerLineAngle = XmlTools.GetAttributeValueDouble(parent, "TextDrawerLineAngle", provider)
		Me.TextDrawerLinePoints.Clear()
		If XmlTools.ContainsChildElement(parent, "TextDrawerLinePoints") Then
			Me.TextDrawerLinePoints.LoadXml(parent("TextDrawerLinePoints"), provider)
		End If
		MyBase.LoadXml(parent, provider)

	End Sub

	''' <summary>
	''' The base attributes are written first. The leader element is written only when points exist,
	''' which matches the optional element that LoadXml accepts.
	''' </summary>
	Public Overrides Sub AppendXml(ByVal parent As Xml.XmlElement)

		MyBase.AppendXml(parent)

		XmlTools.AppendAttribute(parent, "Text", Me.Text)
		XmlTools.AppendAttribute(parent, "TextColor", Me.TextColor)
		XmlTools.AppendAttribute(parent, "TextFontName", Me.TextFontName)
		XmlTools.AppendAttribute(parent, "TextFontHeight", Me.TextFontHeight)
		XmlTools.AppendAttribute(parent, "TextFontStyle", CInt(Me.TextFontStyle))
		XmlTools.AppendAttribute(parent, "TextHAligin", CByte(Me.TextHAligin))
		XmlTools.AppendAttribute(parent, "TextVAligin", CByte(Me.TextVAligin))
		XmlTools.AppendAttribute(parent, "TextOrientation", CByte(Me.TextOrientation))
		XmlTools.AppendAttribute(parent, "TextMarginLeft", Me.TextMarginLeft)
		XmlTools.AppendAttribute(parent, "TextMarginTop", Me.TextMarginTop)
		XmlTools.AppendAttribute(parent, "TextMarginRight", Me.TextMarginRight)
		XmlTools.AppendAttribute(parent, "TextMarginBottom", Me.TextMarginBottom)
		XmlTools.AppendAttribute(parent, "TextDrawerLineColor", Me.TextDrawerLineColor)
		XmlTools.AppendAttribute(parent, "TextDrawerLineStyle", CInt(Me.TextDrawerLineStyle))
		XmlTools.AppendAttribute(parent, "TextDrawerLineWidth", Me.TextDrawerLineWidth)
		XmlTools.AppendAttribute(parent, "TextDrawerLineType", CByte(Me.TextDrawerLineType))
		XmlTools.AppendAttribute(parent, "TextDrawerLineTipType", CByte(Me.TextDrawerLineTipType))
		XmlTools.AppendAttribute(parent, "TextDrawerLineSize", Me.TextDrawerLineSize)
		XmlTools.AppendAttribute(parent, "TextDrawerLineAngle", Me.TextDrawerLineAngle)
		If Me.TextDrawerLinePoints.Count <> 0 Then Me.TextDrawerLinePoints.AppendXml(XmlTools.AppendElement(parent, "TextDrawerLinePoints"))

	End Sub

End Class
