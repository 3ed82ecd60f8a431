' Keeps the selected shapes of one page in two stores that must stay in step: a list that fixes
' the order used for enumeration, indexing, hit testing and drawing, and a dictionary keyed by
' shape key for membership tests and lookup. Add, Insert, Remove and Clear each update both stores
' together. Moving, aligning, scaling and spacing first skip child shapes whose parent or top-most
' ancestor is also selected, so nested members of a selected group are not acted on separately.
' Align and the interval methods first record one position per remaining shape in AlignDataType
' entries, then apply offsets through the page's shape collection and refresh each moved shape.
Option Explicit On
Option Strict On

Partial Public Class SdoShapeSelection
	Implements IDisposable
	Implements IEnumerable(Of SdoShape)
	'**************************************************************************************************
	'			変数定義
	'**************************************************************************************************
	Protected _disposed As Boolean = False
	''' <summary>
	''' Selection order. SearchEditHandle, Align, ChangeScale and IntervalSub scan it from the end,
	''' while enumeration and drawing go from the start.
	''' </summary>
	Protected _items As List(Of SdoShape) = Nothing
	''' <summary>
	''' Must hold exactly the shapes of _items, one entry per key, so membership and key lookups
	''' agree with the list.
	''' </summary>
	Protected _keyItems As Dictionary(Of SdoShapeKeys, SdoShape) = Nothing
	''' <summary>
	''' Owning page. Root, Shapes and Layers all read through it, so they cannot be used once
	''' Dispose has set it to Nothing.
	''' </summary>
	Protected _page As SdoPage = Nothing
	'**************************************************************************************************
	'		初期化処理
	'**************************************************************************************************
	Public Sub New(ByVal page As SdoPage)
		_page = page
		_items = New List(Of SdoShape)
		_keyItems = New Dictionary(Of SdoShapeKeys, SdoShape)
	End Sub
	'**************************************************************************************************
	'		Dispose 処理
	'**************************************************************************************************
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
	''' <summary>
	''' Only drops the references; the shapes themselves are not disposed. A second call returns at
	''' once because of _disposed, and after the first call the members that touch _items or
	''' _keyItems find Nothing.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If _disposed Then Exit Sub
		_items = Nothing
		_keyItems = Nothing
		_page = Nothing
		' ....................
		' Set Flag
		' ....................
		_disposed = True
	End Sub
	'**************************************************************************************************
	'		図面オブジェクト取得
	'**************************************************************************************************
	Public ReadOnly Property Root() As SdoRoot
		Get
			Return _page.Root
		End Get
	End Property
	'**************************************************************************************************
	'		Pageオブジェクト取得
	'**************************************************************************************************
	Public ReadOnly Property Page() As SdoPage
		Get
			Return _page
		End Get
	End Property
	'**************************************************************************************************
	'		Shapeオブジェクト取得
	'**************************************************************************************************
	Protected ReadOnly Property Shapes() As SdoShapes
		Get
			Return _page.Shapes
		End Get
	End Property
	'**************************************************************************************************
	'		レイヤーオブジェクト取得
	'**************************************************************************************************
	Protected ReadOnly Property Layers() As SdoLayers
		Get
			Return _page.Layers
		End Get
	End Property
	'**************************************************************************************************
	'		コレクション列挙処理
	'**************************************************************************************************
	Public Overridable Function GetEnumerator() As IEnumerator(Of SdoShape) Implements IEnumerable(Of SdoShape).GetEnumerator
		' Enumerates the list, so shapes come in selection order; changing the selection during a
		' For Each makes the List enumerator throw InvalidOperationException.
		Return _items.GetEnumerator
	End Function
	Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
		Return _items.GetEnumerator
	End Function
	'**************************************************************************************************
	'		オブジェクト数
	'**************************************************************************************************
	Public ReadOnly Property Count() As Integer
		Get
			Return _items.Count
		End Get
	End Property
	'**************************************************************************************************
	'			要素取得（インデックス参照）
	'**************************************************************************************************
	Default Public ReadOnly Property Item(ByVal index As Integer) As SdoShape
		Get
			' ........................................
			' Return
			' ........................................
			Return _items(index)
		End Get
	End Property
	'**************************************************************************************************
	'			要素取得（キー参照）
	'**************************************************************************************************
	Default Public ReadOnly Property Item(ByVal shape As SdoShape) As SdoShape
		Get
			' ........................................
			' Return
			' ........................................
			Return _keyItems.Item(shape.Key)
		End Get
	End Property
	''' <summary>
	''' Dictionary lookup throws KeyNotFoundException when the key is not selected, so callers check
	''' Contains first, as Remove does.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal shapeKey As SdoShapeKeys) As SdoShape
		Get
			' ........................................
			' Return
			' ........................................
			Return _keyItems.Item(shapeKey)
		End Get
	End Property
	'**************************************************************************************************
	'			クリア
	'**************************************************************************************************
	Public Sub Clear()
		' Both stores are cleared together so they never disagree.
		_items.Clear()
		_keyItems.Clear()
	End Sub
	'**************************************************************************************************
	'			コンテインズ
	'**************************************************************************************************
	Public Function Contains(ByVal shape As SdoShape) As Boolean
		' Membership is decided by key, not by object reference.
		Return _keyItems.ContainsKey(shape.Key)
	End Function
	Public Function Contains(ByVal shapeKey As SdoShapeKeys) As Boolean
		Return _keyItems.ContainsKey(shapeKey)
	End Function
	'**************************************************************************************************
	'			最上位要素取得
	'**************************************************************************************************
	Public Function FirstTopMostShape() As SdoShape
		' Result is the first shape in list order that has no parent, or Nothing when the
		' selection is empty or holds only child shapes.
		Dim retValue As SdoShape = Nothing
		' .....................
		' 最上位のShapeを取得
		' .....................
		For Each currentShape As SdoShape In _items
			If currentShape.ParentShapeKey <> SdoShapeKeys.None Then Continue For
			' ......................
			' 実体化
			retValue = currentShape
			Exit For
		Next
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			移動ロックチェック
	'**************************************************************************************************
	Public Function CanMove(ByVal shape As SdoShape) As Boolean
		' .....................
		' 自分自身のチェック
		Dim retValue As Boolean = Not shape.MoveLocked
		' The parent and top-most checks run only when the shape itself is not locked and has a
		' parent; root-level shapes take their own flag.
		If retValue AndAlso shape.ParentShapeKey <> SdoShapeKeys.None Then
			' .....................
			' 親Shapeのチェック
			Dim parentShape As SdoShape = shape.ParentShape
			If _keyItems.ContainsKey(parentShape.Key) Then
				retValue = parentShape.MoveLocked
			End If
			' .....................
			' 最上位のチェック
			If retValue Then
				Dim topMostShape As SdoShape = shape.TopMost
				' When the direct parent is itself the top-most shape it was already handled
				' above, so the check is not repeated.
				If topMostShape IsNot parentShape Then
					If _keyItems.ContainsKey(topMostShape.Key) Then
						retValue = topMostShape.MoveLocked
					End If
				End If
			End If
		End If
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			単独選択をチェック
	'**************************************************************************************************
	Public Overridable Function IsIndependentSelect(ByVal shape As SdoShape) As Boolean
		' Example: group G with child C. With only C selected, C is independent. With G and C both
		' selected, C is not, because its parent is selected.
		Dim retValue As Boolean = False
		' A shape that is not in the selection is never independent.
		If _keyItems.ContainsKey(shape.Key) Then
			If shape.ParentShapeKey = SdoShapeKeys.None Then
				retValue = True
			ElseIf _keyItems.ContainsKey(shape.ParentShapeKey) = False Then
				' Only the direct parent and the top-most ancestor are consulted; ancestors
				' between them do not affect the result.
				If _keyItems.ContainsKey(shape.TopMostKey) = False Then
					retValue = True
				End If
			End If
		End If
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			単独選択カウンター
	'**************************************************************************************************
	Protected Function GetParentShapeLimitCount() As Integer
		' Counts independently selected shapes, stopping early at two, so the result is only ever
		' 0, 1 or 2.
		Dim retValue As Integer = 0
		' ...........................
		' シェイプループ
		For Each currentShape As SdoShape In _items
			' .....................
			' 単独選択をチェック
			If IsIndependentSelect(currentShape) = False Then Continue For
			' .....................
			' 選択をカウント
			retValue += 1
			' Example: five selected root shapes return 2 after the second one, which is all the
			' IsParentShape checks need.
			If retValue >= 2 Then Exit For
		Next
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			単独選択が２つ以上あるかチェック
	'**************************************************************************************************
	Public Function IsParentShapeTwoOrMore() As Boolean
		' True when at least two shapes are independently selected; Draw uses this to choose the
		' handle pen.
		If GetParentShapeLimitCount() < 2 Then Return False
		Return True
	End Function
	'**************************************************************************************************
	'			単独選択が１つ以上あるかチェック
	'**************************************************************************************************
	Public Function IsParentShapeOneOrMore() As Boolean
		If GetParentShapeLimitCount() < 1 Then Return False
		Return True
	End Function
	'**************************************************************************************************
	'			単独選択が１つだけあるかチェック
	'**************************************************************************************************
	Public Function IsParentShapeOne() As Boolean
		' Because the count is capped at 2, any selection with two or more independent shapes
		' gives 2 and yields False here.
		If GetParentShapeLimitCount() <> 1 Then Return False
		Return True
	End Function
	'**************************************************************************************************
	'			唯一のテキスト親オブジェクトを取得
	'**************************************************************************************************
	Public Function GetOnlyOneTextShape() As SdoTextShape
		' Returns the text shape only when exactly one selected shape has the テキスト type; zero or
		' several give Nothing.
		Dim retValue As SdoTextShape = Nothing
		Dim shapeCount As Integer = 0
		' .....................
		' シェイプループ
		For Each currentShape As SdoShape In _items
			If currentShape.ShapeType <> SdoShapeTypes.テキスト Then Continue For
			If shapeCount = 0 Then
				' DirectCast throws InvalidCastException if a shape that reports the テキスト type is
				' not an SdoTextShape.
				retValue = DirectCast(currentShape, SdoTextShape)
				shapeCount = 1
			Else
				' A second text shape ends the search at once with Nothing.
				Return Nothing
			End If
		Next
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			要素追加
	'**************************************************************************************************
	Public Function Add(ByVal shape As SdoShape) As Integer
		' .....................
		' 追加
		_items.Add(shape)
		' Dictionary.Add throws ArgumentException when a shape with the same key is already
		' selected.
		_keyItems.Add(shape.Key, shape)
	End Function
	'**************************************************************************************************
	'			要素挿入
	'**************************************************************************************************
	Public Function Insert(ByVal index As Integer, ByVal shape As SdoShape) As Integer
		' .....................
		' 追加
		_items.Insert(index, shape)
		' The index places the shape only in the list order; the dictionary has no order.
		_keyItems.Add(shape.Key, shape)
	End Function
	'**************************************************************************************************
	'			要素削除
	'**************************************************************************************************
	Public Sub Remove(ByVal shape As SdoShape)
		Remove(shape.Key)
	End Sub
	Public Sub Remove(ByVal shapeKey As SdoShapeKeys)
		' .....................
		' 削除
		If Contains(shapeKey) Then
			' .....................
			' 子オブジェクト削除
			Dim shape As SdoShape = Me.Item(shapeKey)
			' Selected descendants are removed first, recursively; child keys that are not
			' selected fall through the Contains check. Example: with group G and its children A
			' and B all selected, Remove(G) removes A, then B, then G.
			For index As Integer = 0 To shape.ChildShapeKeys.Count - 1
				Me.Remove(shape.ChildShapeKeys(index))
			Next
			' .....................
			' 自オブジェクト削除
			_items.Remove(_keyItems(shapeKey))
			_keyItems.Remove(shapeKey)
		End If
	End Sub
	'**************************************************************************************************
	'			編集ポイントサーチ
	'**************************************************************************************************
	Public Function SearchEditHandle(ByRef searchPoint As SdoPoint) As SdoShape
		' Searches with a throwaway handle; only the found shape is returned to the caller.
		Return SearchEditHandle(searchPoint, New SdoShapeEditHandle(SdoShapeEditHandleTypes.None))
	End Function
	''' <summary>
	''' Returns the selected shape whose edit handle lies under searchPoint, the top-most first,
	''' and that handle in editHandle. With no hit it returns Nothing and leaves editHandle as it
	''' is.
	''' </summary>
	Public Function SearchEditHandle(ByRef searchPoint As SdoPoint, ByRef editHandle As SdoShapeEditHandle) As SdoShape
		' Without a page or screen graphics the margins stay 0, so a handle is found only at
		' exactly searchPoint.
		Dim marginX As Double = 0
		Dim marginY As Double = 0
		If _page IsNot Nothing AndAlso _page.ScreenGraphics IsNot Nothing Then
			' Converts the half size of a handle mark from pixels to world units, so the tolerance
			' matches the drawn mark at any zoom.
			marginX = _page.ScreenGraphics.GetWorldWidth(SdoConstants.SelectHandleMarkHarfPixel)
			' Abs keeps marginY non-negative whatever sign GetWorldHeight returns, so the
			' rectangle's Y1 stays below its Y2.
			marginY = Math.Abs(_page.ScreenGraphics.GetWorldHeight(SdoConstants.SelectHandleMarkHarfPixel))
		End If
		Dim searchRect As New SdoRectRegion(searchPoint.X - marginX, searchPoint.Y - marginY, searchPoint.X + marginX, searchPoint.Y + marginY)
		' Scans from the last selected shape to the first, and the first handle hit wins.
		For index As Integer = _items.Count - 1 To 0 Step -1
			Dim currentShape As SdoShape = _items(index)
			' Shapes on layers that cannot be edited, or without edit handles, are never hit.
			If Not currentShape.Layer.CanEdit() OrElse currentShape.EditHandles Is Nothing Then Continue For
			For Each handle As SdoShapeEditHandle In currentShape.EditHandles
				If SdoTools.PointInRect(searchRect, handle.Point) Then
					editHandle = handle
					Return currentShape
				End If
			Next
		Next
		Return Nothing
	End Function
	'**************************************************************************************************
	'			移動
	'**************************************************************************************************
	Public Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double)
		' ........................................
		' Draw
		' ........................................
		For Each currentShape As SdoShape In _items
			With currentShape
				' Locked shapes keep their position.
				If .MoveLocked Then Continue For
				Dim failed As Boolean = False
				' Root-level shapes and independently selected children are moved; other children move with their parent.
				If .ParentShapeKey = SdoShapeKeys.None OrElse IsIndependentSelect(currentShape) Then
					' ....................
					' 親座標はそのまま
				Else
					' ....................
					' その他
					failed = True
				End If
				If failed Then Continue For
				' Each moved shape is refreshed right after its offset is applied.
				.MoveOffset(offsetX, offsetY)
				.Refresh()
			End With
		Next
	End Sub
	'**************************************************************************************************
	'			選択状態の描画
	'**************************************************************************************************
	Public Sub Draw(ByVal d As SdoShapeSelectionDrawArgs)
		Dim g As SdoGraphics = d.Graphics
		Dim drawDevice As Graphics = d.Graphics.Device
		' Three device pixels are converted to world units, and the view area is widened by that
		' much on each side before testing which shapes to draw.
		Dim marginX As Double = d.Graphics.GetWorldWidth(3)
		Dim marginY As Double = d.Graphics.GetWorldHeight(3)
		' .....................
		' 描画領域生成
		Dim viewArea As SdoRectRegion = d.Graphics.ViewAreaOptimized
		viewArea.X1 = viewArea.X1 - marginX
		viewArea.Y1 = viewArea.Y1 - marginY
		viewArea.X2 = viewArea.X2 + marginX
		viewArea.Y2 = viewArea.Y2 + marginY
		' Computed once before the loop because it depends on the whole selection. When it is
		' True, every handle that is not a pin is drawn with the move pen.
		Dim twoOrMore As Boolean = IsParentShapeTwoOrMore()
		' .....................
		' シェイプループ
		For Each currentShape As SdoShape In _items
			With currentShape
				If .Layer.CanEdit() AndAlso .ContainsRectRegion(viewArea) Then
					' .....................
					' 選択描画
					.DrawSelection(d)
					' .....................
					' 編集ポイント描画
					For Each editHandle As SdoShapeEditHandle In currentShape.EditHandles
						Dim pen As Pen = Nothing
						' Pen precedence: pin handles first, then move handles or a multi-shape
						' selection, otherwise the normal pen.
						If editHandle.PinFlag Then
							pen = d.EditHandlePinPen
						ElseIf editHandle.HandleType = SdoShapeEditHandleTypes.移動 OrElse twoOrMore Then
							pen = d.EditHandleMovePen
						Else
							pen = d.EditHandleNormalPen
						End If
						Dim devicePoint As Point = g.GetDevicePoint(editHandle.Point)
						' A 6 by 6 pixel square centred on the handle's device point, matching the
						' ±3 offset.
						Dim handleRect As New Rectangle(devicePoint.X - 3, devicePoint.Y - 3, 6, 6)
						' The locked fill is drawn before the outline so that the outline stays
						' visible on top of it.
						If editHandle.Locked Then
							drawDevice.FillRectangle(d.EditHandleLockedBrush, handleRect)
						End If
						drawDevice.DrawRectangle(pen, handleRect)
					Next
				End If
			End With
		Next
	End Sub
	'**************************************************************************************************
	'			Move時の描画
	'**************************************************************************************************
	Public Sub DrawMoving(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
		For Each currentShape As SdoShape In _items
			' Only shapes that pass CanMove get a move preview.
			If CanMove(currentShape) = False Then Continue For
			currentShape.DrawMoving(d, offsetX, offsetY)
		Next
	End Sub
	'**************************************************************************************************
	'			該当オブジェクトの整列
	'**************************************************************************************************
	Protected Structure AlignDataType
		''' <summary>
		''' Shape key paired with the one coordinate being compared: an edge for Align, or a
		''' position for the interval methods.
		''' </summary>
		Public SahpeKey As SdoShapeKeys
		Public Position As Double
	End Structure
	''' <summary>
	''' Example for Left: selected root shapes with X1 of 10, 25 and 40 give a target of 10 and
	''' offsets of 0, -15 and -30. Right uses the largest X2, Top the largest Y2, and any other type
	''' the smallest Y1.
	''' </summary>
	Public Sub Align(ByVal alignType As SdoAlignTypes)
		If Me.Count = 0 Then Exit Sub
		' .....................
		' 要素分のデータ生成
		Dim datas As AlignDataType() = New AlignDataType(Me.Count - 1) {}
		Dim validCount As Integer = 0
		Dim existPosition As Boolean = False
		Dim position As Double = 0.0R
		For index As Integer = Me.Count - 1 To 0 Step -1
			' .................
			' 存在チェック
			Dim currentShape As SdoShape = _items(index)
			' Children whose top-most ancestor is also selected are skipped and get no entry of
			' their own.
			If currentShape.ParentShapeKey <> SdoShapeKeys.None AndAlso Me.Contains(currentShape.TopMost) Then
				currentShape = Nothing
			End If
			If currentShape Is Nothing Then Continue For
			' .................
			' 座標生成
			Dim rrr As SdoRectRegion = currentShape.RectRegion
			With datas(validCount)
				.SahpeKey = currentShape.Key
				Select Case alignType
					Case SdoAlignTypes.Left
						.Position = rrr.X1
						If existPosition Then
							If .Position < position Then position = .Position
						Else
							position = .Position
							existPosition = True
						End If
					Case SdoAlignTypes.Right
						.Position = rrr.X2
						If existPosition Then
							If .Position > position Then position = .Position
						Else
							position = .Position
							existPosition = True
						End If
					Case SdoAlignTypes.Top
						' Top compares Y2 and keeps the largest, while the Case Else branch
						' (Bottom) compares Y1 and keeps the smallest.
						.Position = rrr.Y2
						If existPosition Then
							If .Position > position Then position = .Position
						Else
							position = .Position
							existPosition = True
						End If
					Case Else
						.Position = rrr.Y1
						If existPosition Then
							If .Position < position Then position = .Position
						Else
							position = .Position
							existPosition = True
						End If
				End Select
			End With
			validCount += 1
		Next
		' .....................
		' 移動処理
		For index As Integer = 0 To validCount - 1
			' .................
			' オフセット生成
			Dim offsetValue As Double = position - datas(index).Position
			' .................
			' オフセットからの移動
			If alignType = SdoAlignTypes.Left OrElse alignType = SdoAlignTypes.Right Then
				' Offsets are applied to the shape looked up by key in the page's shape
				' collection, and only along the axis of the alignment.
				Shapes.Item(datas(index).SahpeKey).MoveOffset(offsetValue, 0.0R)
			Else
				Shapes.Item(datas(index).SahpeKey).MoveOffset(0.0R, offsetValue)
			End If
			' .................
			' 更新
			Shapes.Item(datas(index).SahpeKey).Refresh()
		Next
	End Sub
	'**************************************************************************************************
	'			サイズの切断
	'**************************************************************************************************
	Public Sub ChangeScale(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)
		' Nothing to scale in an empty selection.
		If Me.Count = 0 Then Exit Sub
		' Exits only when both factors are zero; a single zero factor is still passed on to
		' ChangeScale.
		If scaleXValue = 0.0R AndAlso scaleYValue = 0.0R Then Exit Sub
		' ......................
		' 変形処理
		For index As Integer = Me.Count - 1 To 0 Step -1
			' ................
			' 存在チェック
			Dim currentShape As SdoShape = _items(index)
			' As in Align, shapes whose top-most ancestor is also selected are skipped; all others
			' are scaled about pin.
			If currentShape.ParentShapeKey <> SdoShapeKeys.None AndAlso Contains(currentShape.TopMost) Then
				currentShape = Nothing
			End If
			If currentShape Is Nothing Then Continue For
			' ................
			' オフセットからの移動
			currentShape.ChangeScale(pin, scaleXValue, scaleYValue)
			currentShape.Refresh()
		Next
	End Sub
	'**************************************************************************************************
	'			Shapeコレクションへ変換
	'**************************************************************************************************
	Public Function ToShapeCollection() As SdoShapeCollection
		' Besides the selected shapes, the result includes all of their descendants, even ones
		' that are not selected themselves.
		Dim retValue As New SdoShapeCollection
		For Each shape As SdoShape In Me
			ToShapeCollectionSub(retValue, shape)
		Next
		' ..................
		' Return
		Return retValue
	End Function
	Protected Sub ToShapeCollectionSub(ByVal shapeCollection As SdoShapeCollection, ByVal shape As SdoShape)
		' ..................
		' 自オブジェクト追加
		If shapeCollection.Contains(shape) = False Then
			' ..................
			' 自オブジェクト追加
			shapeCollection.Add(shape)
			' ..................
			' 子オブジェクト追加
			For Each currentShapeKey As SdoShapeKeys In shape.ChildShapeKeys
				' Children are resolved through the shape's owner collection. The Contains guard
				' above adds each shape only once, even when it is reached both as selected and as
				' a descendant.
				ToShapeCollectionSub(shapeCollection, shape.OwnerCollection.Item(currentShapeKey))
			Next
		End If
	End Sub
	'**************************************************************************************************
	'			領域取得
	'**************************************************************************************************
	Public Function GetRangeRect() As SdoRectRegion
		' .....................
		' 生成
		Dim retValue As New SdoRectRegion
		' An empty selection returns a newly constructed, default SdoRectRegion.
		If Me.Count = 0 Then Return retValue
		' .................
		' RectRegion
		retValue = _items(Me.Count - 1).RectRegion
		For index As Integer = Me.Count - 2 To 0 Step -1
			Dim currentShape As SdoShape = _items(index)
			With currentShape
				If .RectRegion.X1 < retValue.X1 Then retValue.X1 = .RectRegion.X1
				If .RectRegion.Y1 < retValue.Y1 Then retValue.Y1 = .RectRegion.Y1
				If .RectRegion.X2 > retValue.X2 Then retValue.X2 = .RectRegion.X2
				If .RectRegion.Y2 > retValue.Y2 Then retValue.Y2 = .RectRegion.Y2
			End With
		Next
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			該当オブジェクトの間隔取得
	'**************************************************************************************************
	Public Function GetInterval(ByVal baseType As SdoIntervalBaseTypes) As Double
		' -1 means there is no even spacing: the selection is empty or the gaps differ.
		Dim retValue As Double = -1.0R
		If Me.Count = 0 Then Return retValue
		' .....................
		' 要素分のデータ生成
		Dim datas As AlignDataType() = New AlignDataType(0) {}
		' IntervalSub replaces the one-element array with a filled one, sorted along baseType, and
		' returns how many entries are valid.
		Dim count As Integer = Me.IntervalSub(baseType, datas)
		' .....................
		' 間隔チェック
		retValue = 0.0R
		For index As Integer = 1 To count - 1
			' Neighbours at the same coordinate are skipped, so shapes that share a position do
			' not count as a gap.
			If SdoPoint.IdenticalPointValue(datas(index).Position, datas(index - 1).Position) = False Then
				If retValue = 0.0R Then
					' The first distinct gap is measured from entry 0. Example for Left: positions
					' 0, 10 and 20 give 10, while 0, 10 and 25 give -1 at the third entry because
					' 15 differs from 10. A single entry or all-equal positions give 0.
					retValue = Math.Abs(datas(index).Position - datas(0).Position)
				ElseIf SdoPoint.IdenticalPointValue(retValue, Math.Abs(datas(index).Position - datas(index - 1).Position)) = False Then
					retValue = -1.0R
					Exit For
				End If
			End If
		Next
		' .....................
		' 丸め
		retValue = Math.Round(retValue, 4, MidpointRounding.AwayFromZero)
		' .....................
		' Return
		Return retValue
	End Function
	'**************************************************************************************************
	'			該当オブジェクトの間隔設定
	'**************************************************************************************************
	Public Sub SetInterval(ByVal baseType As SdoIntervalBaseTypes, ByVal interval As Double)
		If Me.Count = 0 Then Exit Sub
		' A negative interval is ignored.
		If interval < 0.0R Then Exit Sub
		' .....................
		' 要素分のデータ生成
		Dim datas As AlignDataType() = New AlignDataType(0) {}
		Dim count As Integer = Me.IntervalSub(baseType, datas)
		' .....................
		' 移動処理
		Dim index2 As Integer = 0
		' The first entry after sorting is the anchor and is never moved; the loop starts at entry
		' 1.
		Dim basePosition As Double = datas(0).Position
		For index As Integer = 1 To count - 1
			' .................
			' 対象オブジェクト
			Dim targetShape As SdoShape = Me.Shapes.Item(datas(index).SahpeKey)
			' .................
			' 座標インターバル
			If SdoPoint.IdenticalPointValue(datas(index).Position, datas(index - 1).Position) = False Then
				' Slot number: it advances only when the position differs from the previous one,
				' so shapes sharing a coordinate land in the same slot. Comparisons use the
				' recorded positions, not the moved ones.
				index2 += 1
			End If
			' .................
			' オフセット生成
			Dim offsetValue As Double
			If baseType = SdoIntervalBaseTypes.Left OrElse baseType = SdoIntervalBaseTypes.Bottom Then
				' Left and Bottom are sorted in ascending order, so slots step up from the anchor;
				' Right and Top are sorted in descending order and step down. Example for Left
				' with positions 0, 3, 3 and 12 and interval 5: slots 1, 1 and 2 give offsets 2, 2
				' and -2.
				offsetValue = basePosition + index2 * interval - datas(index).Position
			Else
				offsetValue = basePosition - index2 * interval - datas(index).Position
			End If
			' .................
			' オフセットからの移動
			If baseType = SdoIntervalBaseTypes.Left OrElse baseType = SdoIntervalBaseTypes.Right Then
				targetShape.MoveOffset(offsetValue, 0.0R)
			Else
				targetShape.MoveOffset(0.0R, offsetValue)
			End If
			' .................
			' 更新
			targetShape.Refresh()
		Next
	End Sub
	'**************************************************************************************************
	'			間隔取得および設定時の下請け処理
	'**************************************************************************************************
	Protected Function IntervalSub(ByVal baseType As SdoIntervalBaseTypes, ByRef datas As AlignDataType()) As Integer
		' .....................
		' 要素分のデータ生成
		datas = New AlignDataType(Me.Count - 1) {}
		' Counts the entries actually filled; the array may keep unused entries at its end.
		Dim validCount As Integer = 0
		For index As Integer = Me.Count - 1 To 0 Step -1
			' .................
			' 存在チェック
			Dim currentShape As SdoShape = _items(index)
			' Same filter as Align: a child is left out when its top-most ancestor is also
			' selected.
			If currentShape.ParentShapeKey <> SdoShapeKeys.None AndAlso Me.Contains(currentShape.TopMost) Then
				currentShape = Nothing
			End If
			If currentShape Is Nothing Then Continue For
			' .................
			' 座標生成
			Dim rrr As SdoRectRegion = currentShape.RectRegion
			With datas(validCount)
				Select Case baseType
					Case SdoIntervalBaseTypes.Left
						.Position = rrr.X1
					Case SdoIntervalBaseTypes.Right
						.Position = rrr.X2
					Case SdoIntervalBaseTypes.Top
						.Position = rrr.Y2
					Case Else
						.Position = rrr.Y1
				End Select
				.SahpeKey = currentShape.Key
			End With
			validCount += 1
		Next
		' .....................
		' 方向により整列
		For index As Integer = 0 To validCount - 2
			' Selection sort over the valid entries: ascending for Left and Bottom, descending for
			' Right and Top, which fall into Case Else. Equal positions may end up in any order,
			' which the callers tolerate because they treat them as one slot.
			Dim minPosition As Integer = index
			For index2 As Integer = index + 1 To validCount - 1
				Select Case baseType
					Case SdoIntervalBaseTypes.Left, SdoIntervalBaseTypes.Bottom
						If datas(index2).Position < datas(minPosition).Position Then
							minPosition = index2
						End If
					Case Else
						If datas(index2).Position > datas(minPosition).Position Then
							minPosition = index2
						End If
				End Select
			Next
			If index <> minPosition Then
				Dim temp As AlignDataType = datas(index)
				datas(index) = datas(minPosition)
				datas(minPosition) = temp
			End If
		Next
		' .....................
		' Return
		Return validCount
	End Function
End Class
