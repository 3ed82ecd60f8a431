' Declares the handler signatures for the page's events and implements undo and redo by replaying
' the entries of the page's undo buffer collection. Each buffer holds items that record an add,
' delete or edit of either a shape or a layer. Undo walks the active buffer backwards and inverts
' each item, while Redo first advances the active buffer and then walks it forwards to reapply the
' items. Edit items are swapped in place, so the same item serves both directions. Both methods
' then restore stacking order from remembered neighbour keys, refresh the affected shapes, raise
' add and restore events, clear the selection and redraw.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Partial Public Class SdoPage
	Inherits Belsara.DrawingObjects.BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)


#Region "Event定義"
	''' <summary>
	''' Most handlers take the sender plus an Sdo-specific argument type; the adding, deleting,
	''' moving and vertex-editing shape handlers and the mouse zoom handler take cancelable types.
	''' Undo and Redo below raise ShapeDeleting, ShapeDeleted, ShapeAdding, ShapeAdded and
	''' ShapeRestoring, always with action type UndoRedo.
	''' </summary>
	Public Delegate Sub ActionModeChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ActiveLayerChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ActiveRegionFindLayersChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ConnectPointHitedEventHandler(ByVal sender As Object, ByVal e As SdoConnectPointHitEventArgs)
	Public Delegate Sub ConnectPointNonEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub MeasuringEventHandler(ByVal sender As Object, ByVal e As SdoMeasuringEventArgs)
	Public Delegate Sub MouseDoubleClickEventHandler(ByVal sender As Object, ByVal e As SdoMouseEventArgs)
	Public Delegate Sub MouseDownEventHandler(ByVal sender As Object, ByVal e As SdoMouseEventArgs)
	Public Delegate Sub MouseMoveEventHandler(ByVal sender As Object, ByVal e As SdoMouseEventArgs)
	Public Delegate Sub MouseUpEventHandler(ByVal sender As Object, ByVal e As SdoMouseEventArgs)
	Public Delegate Sub MouseZoomEventHandler(ByVal sender As Object, ByVal e As SdoCancelMouseEventArgs)
	Public Delegate Sub OperationModeChangeEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub PageScrollEventHandler(ByVal sender As Object, ByVal ea As SdoPageScrollEventArgs)
	Public Delegate Sub PreviewKeyDownEventHandler(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
	Public Delegate Sub ProgressEventHandler(ByVal sender As Object, ByVal e As SdoProgressEventArgs)
	Public Delegate Sub ResizeEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ShapeAddOperatedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ShapeAddedEventHandler(ByVal sender As Object, ByVal e As SdoShapesEventArgs)
	Public Delegate Sub ShapeAddingEventHandler(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs)
	Public Delegate Sub ShapeDeletedEventHandler(ByVal sender As Object, ByVal e As SdoShapesEventArgs)
	Public Delegate Sub ShapeDeletingEventHandler(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs)
	Public Delegate Sub ShapeMovedEventHandler(ByVal sender As Object, ByVal e As SdoShapesEventArgs)
	Public Delegate Sub ShapeMovingEventHandler(ByVal sender As Object, ByVal e As SdoOffsetCancelShapesEventArgs)
	Public Delegate Sub ShapePointSearchingEventHandler(ByVal sender As Object, ByVal e As SdoPointSearchingEventArgs)
	Public Delegate Sub ShapeQueryContinueInputEventHandler(ByVal sender As Object, ByVal e As SdoShapeQueryContinueInputEventArgs)
	Public Delegate Sub ShapeRestoringEventHandler(ByVal sender As Object, ByVal e As SdoShapesEventArgs)
	Public Delegate Sub ShapeSelectedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ShapeVertexEditingEventHandler(ByVal sender As Object, ByVal e As SdoCancelShapeEventArgs)
	Public Delegate Sub ShowMessageEventHandler(ByVal sender As Object, ByVal e As SdoShowMessage)
	Public Delegate Sub WindowClientGotFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub WindowClientLostFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub ZoomChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

	''' -------------------------------------------------------------------------------
	''' <summary>
	''' 元に戻す
	''' </summary>
	''' -------------------------------------------------------------------------------
	Public Sub Undo()
		' The active buffer is the most recently applied group of changes, so Undo inverts it and
		' only then moves the pointer back; Redo does the mirror image by moving forward before
		' applying.
		Dim buffer As SdoUndoBuffer = Me._undoBuffers.ActiveItem
		' Maps each recreated or edited shape to the key of the shape it should sit in front of,
		' so stacking order can be fixed once every item has been processed.
		Dim prevKeys As New Dictionary(Of SdoShape, SdoShapeKeys)
		Dim addedShapes As New SdoShapeCollection
		Dim restoredShapes As New SdoShapeCollection
		' Items are inverted newest first, so an add followed by an edit of the same shape in one
		' buffer is undone as edit first, then add, which leaves the shape removed.
		For i As Integer = buffer.Count - 1 To 0 Step -1
			Dim item As SdoUndoBufferItem = buffer(i)
			If item.ObjectType = SdoUndoObjectTypes.Shape Then
				Select Case item.Action
					Case SdoUndoActionTypes.Add
						' 追加した形を元に戻す（コレクション内のオブジェクトを削除する）

						Dim shape As SdoShape = Me._shapes(item.ShapeKey)
						Dim canceldargs As New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, shape, Nothing)
						RaiseEvent ShapeDeleting(Me, canceldargs)
						' The key leaves the selection before the shape leaves the collection, so
						' the selection never names a removed shape.
						Me._selection.Remove(item.ShapeKey)
						Me._shapes.Remove(item.ShapeKey, False)
						RaiseEvent ShapeDeleted(Me, New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, shape, Nothing))
						' A removed shape must not be reordered afterwards, so any pending order
						' entry for it is dropped.
						If prevKeys.ContainsKey(shape) Then prevKeys.Remove(shape)

					Case SdoUndoActionTypes.Delete
						' 削除した形を元に戻す

						Dim deserialize As SdoShape = SdoShape.Deserialize(item.ShapeSerializeDatas)
						' The shape is rebuilt under its original key, so later items that name
						' that key resolve to it; its type is taken from the deserialized copy.
						Dim shape As SdoShape = Me._shapes.Add(deserialize.ShapeType, item.ShapeKey, -1)
						shape.Import(deserialize, True)
						' For a recreated shape the first entry is kept here, but an Edit item of
						' the same shape processed later overwrites it.
						If Not prevKeys.ContainsKey(shape) Then prevKeys.Add(shape, item.ShapePrevKey)
						addedShapes.Add(shape)
					Case SdoUndoActionTypes.Edit
						' 編集した形を元に戻す

						Dim shapeKey As SdoShapeKeys = item.ShapeKey
						Dim shape As SdoShape = Me._shapes(shapeKey)
						' The current state is captured before the stored state is imported and
						' then written back into the item; if an edit turned state A into B, the
						' item holds A, Undo imports A and stores B, and Redo imports B and stores
						' A again.
						Dim memory As Byte() = shape.Serialize()
						' The current stacking neighbour is swapped into ShapePrevKey the same
						' way, so the opposite operation can put the shape back where it is now.
						Dim prevShapeKey As SdoShapeKeys = Me._shapes.PreviousKey(shapeKey)

						Dim deserialize As SdoShape = SdoShape.Deserialize(item.ShapeSerializeDatas)
						shape.Import(deserialize, True)
						Me._selection.Remove(shapeKey)
						item.ShapeSerializeDatas = memory
						If Not prevKeys.ContainsKey(shape) Then
							prevKeys.Add(shape, item.ShapePrevKey)
						Else
							' When one shape has several items, the neighbour from the last item
							' processed wins.
							prevKeys(shape) = item.ShapePrevKey
						End If
						item.ShapePrevKey = prevShapeKey
						restoredShapes.Add(shape)
				End Select
			Else
				Select Case item.Action
					Case SdoUndoActionTypes.Add
						' 追加したレイヤーを元に戻す

						Me._layers.Remove(item.LayerKey)

					Case SdoUndoActionTypes.Delete
						' 削除したレイヤーを元に戻す

						Dim deserialize As SdoLayer = SdoLayer.Deserialize(item.LayerSerializeDatas)
						' The layer is recreated under its recorded key and filled from the stored
						' serialized data.
						Dim layer As SdoLayer = Me._layers.Add(item.LayerKey)
						layer.Import(deserialize)
					Case SdoUndoActionTypes.Edit
						' 編集したレイヤーを元に戻す

						Dim memory As Byte() = Me._layers(item.LayerKey).Serialize()

						Dim deserialize As SdoLayer = SdoLayer.Deserialize(item.LayerSerializeDatas)
						Me._layers(item.LayerKey).Import(deserialize)
						' Layer edits are swapped like shape edits, so the item now holds the
						' state that was just replaced.
						item.LayerSerializeDatas = memory
				End Select
			End If
		Next
		' Each shape is moved in front of its remembered neighbour, or Nothing is passed when that
		' neighbour is no longer in the collection.
		If prevKeys.Count > 0 Then
			For Each kvp As KeyValuePair(Of SdoShape, SdoShapeKeys) In prevKeys
				Me._shapes.SetOrderFront(kvp.Key, If(Me._shapes.Contains(kvp.Value), Me._shapes(kvp.Value), Nothing))
			Next
		End If

		' もし追加された図形があればイベントを飛ばす
		If addedShapes.Count > 0 Then
			For Each shape As SdoShape In addedShapes
				' For a recreated child, the parent object is read, the stored key is cleared and
				' the object is assigned back, so the link is made again through the ParentShape
				' setter.
				If shape.ParentShapeKey <> SdoShapeKeys.None Then
					Dim parent As SdoShape = shape.ParentShape
					shape.ParentShapeKey = SdoShapeKeys.None
					shape.ParentShape = parent
				End If
				shape.Refresh()
			Next
			' Shapes are refreshed before the events are raised, so handlers see their rebuilt
			' state; all added shapes go in one event pair.
			RaiseEvent ShapeAdding(Me, New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, addedShapes, Nothing))
			RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, addedShapes, Nothing))
		End If
		If restoredShapes.Count > 0 Then
			For Each shape As SdoShape In restoredShapes
				shape.Refresh()
			Next
			RaiseEvent ShapeRestoring(Me, New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, restoredShapes, Nothing))
		End If

		' The selection is emptied because it may name shapes that were just removed or rewritten;
		' listeners are then told the selection changed.
		Me._undoBuffers.MoveBack()
		Me._selection.Clear()
		Me.Draw()
		Me.OnShapeSelected(New EventArgs)
	End Sub

	''' <summary>
	''' やり直し
	''' </summary>
	Public Sub Redo()
		' アクティブバッファーを進める
		Me._undoBuffers.MoveNext()

		' Items are reapplied oldest first, the reverse of Undo: Add rebuilds from stored data,
		' Delete removes, and Edit swaps states exactly as in Undo, so each edit item toggles
		' between its two states.
		Dim buffer As SdoUndoBuffer = Me._undoBuffers.ActiveItem
		Dim prevKeys As New Dictionary(Of SdoShape, SdoShapeKeys)
		Dim addedShapes As New SdoShapeCollection
		Dim restoredShapes As New SdoShapeCollection
		For i As Integer = 0 To buffer.Count - 1
			Dim item As SdoUndoBufferItem = buffer(i)
			If item.ObjectType = SdoUndoObjectTypes.Shape Then
				Select Case item.Action
					Case SdoUndoActionTypes.Add
						' 追加した形を適用する（コレクションに追加する）

						Dim deserialize As SdoShape = SdoShape.Deserialize(item.ShapeSerializeDatas)
						' The shape is rebuilt under the key it was first added with, so later
						' items in the buffer that name it resolve.
						Dim shape As SdoShape = Me._shapes.Add(deserialize.ShapeType, item.ShapeKey, -1)
						shape.Import(deserialize, True)
						If Not prevKeys.ContainsKey(shape) Then prevKeys.Add(shape, item.ShapePrevKey)
						addedShapes.Add(shape)

					Case SdoUndoActionTypes.Delete
						' 削除した形を適用する（対象を削除して登録を消す）

						Dim shape As SdoShape = Me._shapes(item.ShapeKey)
						RaiseEvent ShapeDeleting(Me, New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, shape, Nothing))
						Me._selection.Remove(item.ShapeKey)
						Me._shapes.Remove(item.ShapeKey, False)
						RaiseEvent ShapeDeleted(Me, New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, shape, Nothing))
						' A deleted shape gets no reordering, so a pending order entry from an
						' earlier Add in this buffer is discarded.
						If prevKeys.ContainsKey(shape) Then prevKeys.Remove(shape)

					Case SdoUndoActionTypes.Edit
						' 編集した形を適用する

						Dim shapeKey As SdoShapeKeys = item.ShapeKey
						Dim shape As SdoShape = Me._shapes(shapeKey)
						Dim memory As Byte() = shape.Serialize()
						Dim prevShapeKey As SdoShapeKeys = Me._shapes.PreviousKey(shapeKey)

						Dim deserialize As SdoShape = SdoShape.Deserialize(item.ShapeSerializeDatas)
						shape.Import(deserialize, True)
						Me._selection.Remove(shapeKey)
						item.ShapeSerializeDatas = memory
						If Not prevKeys.ContainsKey(shape) Then
							prevKeys.Add(shape, item.ShapePrevKey)
						Else
							prevKeys(shape) = item.ShapePrevKey
						End If
						item.ShapePrevKey = prevShapeKey
						restoredShapes.Add(shape)
				End Select

			Else
				Select Case item.Action
					Case SdoUndoActionTypes.Add
						' 追加したレイヤーを適用する

						Dim deserialize As SdoLayer = SdoLayer.Deserialize(item.LayerSerializeDatas)
						Dim layer As SdoLayer = Me._layers.Add(item.LayerKey)
						layer.Import(deserialize)
					Case SdoUndoActionTypes.Delete
						' 削除したレイヤーを適用する

						Me._layers.Remove(item.LayerKey)
					Case SdoUndoActionTypes.Edit
						' 編集したレイヤーを適用する

						Dim memory As Byte() = Me._layers(item.LayerKey).Serialize()

						Dim deserialize As SdoLayer = SdoLayer.Deserialize(item.LayerSerializeDatas)
						Me._layers(item.LayerKey).Import(deserialize)
						item.LayerSerializeDatas = memory
				End Select
			End If
		Next

		If prevKeys.Count > 0 Then
			For Each kvp As KeyValuePair(Of SdoShape, SdoShapeKeys) In prevKeys
				' The same stacking restore as in Undo, using the neighbours gathered while
				' replaying.
				Me._shapes.SetOrderFront(kvp.Key, If(Me._shapes.Contains(kvp.Value), Me._shapes(kvp.Value), Nothing))
			Next
		End If

		' もし追加された図形があればイベントを飛ばす
		If addedShapes.Count > 0 Then
			For Each shape As SdoShape In addedShapes
				If shape.ParentShapeKey <> SdoShapeKeys.None Then
					Dim parent As SdoShape = shape.ParentShape
					shape.ParentShapeKey = SdoShapeKeys.None
					shape.ParentShape = parent
				End If
				shape.Refresh()
			Next
			RaiseEvent ShapeAdding(Me, New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, addedShapes, Nothing))
			RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, addedShapes, Nothing))
		End If
		If restoredShapes.Count > 0 Then
			For Each shape As SdoShape In restoredShapes
				shape.Refresh()
			Next
			RaiseEvent ShapeRestoring(Me, New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, restoredShapes, Nothing))
		End If

		' No pointer move follows here because Redo already advanced before applying.
		Me._selection.Clear()
		Me.Draw()
		Me.OnShapeSelected(New EventArgs)
	End Sub


End Class
