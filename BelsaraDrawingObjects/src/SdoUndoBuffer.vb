' Records undo history for a page. SdoUndoBuffers keeps an ordered list of SdoUndoBuffer steps and
' an active index that marks how many of them are currently applied, and each SdoUndoBuffer holds
' the SdoUndoBufferItem snapshots for one step. A step is normally obtained from
' SdoUndoBuffers.Add, which drops any redo tail and trims the oldest steps to MaxUndoCount. The
' step is then filled through AddShape, AddSelectionAll or AddLayer, which serialize the current
' shape or layer state from the owner's Page. MoveBack and MoveNext only move the active index,
' and neither class applies snapshots itself. Every mutating call is skipped while the owner's
' Enabled is False.
Imports System.Collections.ObjectModel
Imports System.Collections.Generic

'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
''' <summary>Undo Buffer Item Collection</summary>
''' <remarks></remarks>
'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
Public Class SdoUndoBuffer
	Implements IDisposable
	Implements IEnumerable(Of SdoUndoBufferItem)

	Protected _disposed As Boolean = False
	''' <summary>
	''' Owning history; it supplies the Enabled switch checked by every add or remove and the Page
	''' whose shapes, selection and layers are snapshotted.
	''' </summary>
	Protected _ownerCollection As SdoUndoBuffers
	''' <summary>
	''' Snapshots in the order they were appended; enumeration and the indexer expose this order
	''' unchanged.
	''' </summary>
	Protected _items As List(Of SdoUndoBufferItem)
	''' <summary>
	''' Used as sets: every add in this class stores Nothing as the value, so only the keys matter,
	''' and ContainsShapeKey can answer without scanning _items.
	''' </summary>
	Protected _shapeKeys As Dictionary(Of SdoShapeKeys, String)
	Protected _layerKeys As Dictionary(Of Integer, String)

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>Constractor</summary>
	''' <param name="ownerCollection">Owner collection</param>
	''' <remarks></remarks>
	Public Sub New(ByVal ownerCollection As SdoUndoBuffers)

		MyBase.New()

		_ownerCollection = ownerCollection
		_items = New List(Of SdoUndoBufferItem)
		_shapeKeys = New Dictionary(Of SdoShapeKeys, String)
		_layerKeys = New Dictionary(Of Integer, String)

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>Dispose method</summary>
	''' <remarks></remarks>
	Public Overloads Sub Dispose() Implements IDisposable.Dispose

		Dispose(True)
		GC.SuppressFinalize(Me)

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>Actual dispose method</summary>
	'''  <param name="disposing">dispose flag</param>
	''' <remarks></remarks>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

		' Only the owner link is dropped; items and key sets stay in place, so enumerating a
		' disposed buffer still returns its snapshots.
		If _disposed Then Return
		_ownerCollection = Nothing
		_disposed = True

	End Sub

	Public Overridable Overloads Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of SdoUndoBufferItem) Implements System.Collections.Generic.IEnumerable(Of SdoUndoBufferItem).GetEnumerator

		' Items come back in insertion order, which for AddShape with children puts each
		' descendant ahead of its parent.
		Return _items.GetEnumerator()

	End Function
	Public Overridable Function GetEnumerator2() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

		Return _items.GetEnumerator()

	End Function

#Region " Properties "

	''' <summary>undo step count</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Count As Integer
		Get
			Return _items.Count
		End Get
	End Property

	''' <summary>
	''' Answers from the key set, so it covers shape keys recorded both by AddShape and by AddRange.
	''' </summary>
	Public Function ContainsShapeKey(ByVal shapeKey As SdoShapeKeys) As Boolean

		Return _shapeKeys.ContainsKey(shapeKey)

	End Function

	Public Function ContainsLayerKey(ByVal layerKey As Integer) As Boolean

		Return _layerKeys.ContainsKey(layerKey)

	End Function

#End Region

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undo item reference</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Default Public ReadOnly Property Item(ByVal index As Integer) As SdoUndoBufferItem
		Get

			' The List indexer throws ArgumentOutOfRangeException for an index outside 0 to Count
			' - 1.
			Return _items.Item(index)

		End Get
	End Property

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>add undo item collection</summary>
	''' <param name="itemRange"></param>
	''' <remarks></remarks>
	Public Sub AddRange(ByVal itemRange As SdoUndoBuffer)

		Dim item As SdoUndoBufferItem

		If Not _ownerCollection.Enabled Then Return
		' The other buffer's items are appended as the same references in its enumeration order,
		' and their keys are then registered below.
		_items.AddRange(itemRange)
		For Each item In itemRange
			' Any item whose ObjectType is not Shape, including None, is treated as a layer item,
			' so its LayerKey (default -1) goes into the layer key set.
			If item.ObjectType = SdoUndoObjectTypes.Shape Then
				If Not _shapeKeys.ContainsKey(item.ShapeKey) Then _shapeKeys.Add(item.ShapeKey, Nothing)
			Else
				If Not _layerKeys.ContainsKey(item.LayerKey) Then _layerKeys.Add(item.LayerKey, Nothing)
			End If
		Next

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>add undo item</summary>
	''' <param name="undoAction">undo action type</param>
	''' <param name="shapeKey">shape key</param>
	''' <param name="childAdd">add child shapes flag</param>
	''' <remarks></remarks>
	Public Sub AddShape(ByVal undoAction As SdoUndoActionTypes, ByVal shapeKey As SdoShapeKeys, ByVal childAdd As Boolean)

		Dim shapes As SdoShapes
		Dim item As SdoUndoBufferItem
		Dim i As Integer

		If Not _ownerCollection.Enabled Then Return
		' The item is built before the children are recursed into but appended after them, which
		' is what puts descendants ahead of their parent in _items.
		item = New SdoUndoBufferItem

		shapes = _ownerCollection.Page.Shapes
		With item
			.ObjectType = SdoUndoObjectTypes.Shape
			.Action = undoAction
			.ShapeKey = shapeKey
			' With the None key nothing is read from the page, so the item keeps its default
			' previous key, no snapshot bytes and ShapeSelect False; it is still appended and None
			' is recorded as a key.
			If Not shapeKey = SdoShapeKeys.None Then
				' ShapePrevKey stores whatever shapes.PreviousKey returns for this key, alongside
				' the serialized shape and whether the shape was in the page selection, all as
				' they are at call time.
				.ShapePrevKey = shapes.PreviousKey(shapeKey)
				.ShapeSerializeDatas = shapes(shapeKey).Serialize
				.ShapeSelect = _ownerCollection.Page.Selection.Contains(shapes.Item(shapeKey))
			End If
		End With

		If childAdd AndAlso Not shapeKey = SdoShapeKeys.None Then
			' Children are visited last to first, and each recursive call appends its own item
			' before returning; a parent P with children A then B, neither having children, yields
			' B, A, P.
			For i = shapes(shapeKey).ChildShapeKeys.Count - 1 To 0 Step -1
				AddShape(undoAction, shapes(shapeKey).ChildShapeKeys(i), childAdd)
			Next
		End If

		_items.Add(item)
		' Duplicate keys are tolerated: the item is appended every time, but the key set holds
		' each key once.
		If Not _shapeKeys.ContainsKey(item.ShapeKey) Then _shapeKeys.Add(item.ShapeKey, Nothing)

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>add selection all items</summary>
	''' <param name="undoAction">undo action type</param>
	''' <remarks></remarks>
	Public Sub AddSelectionAll(ByVal undoAction As SdoUndoActionTypes)

		Dim shape As SdoShape

		If Not _ownerCollection.Enabled Then Return
		' Each selected shape is recorded with its whole child tree, and items are not
		' deduplicated, so a shape reached both through its own selection and through a selected
		' parent is recorded twice.
		For Each shape In _ownerCollection.Page.Selection
			AddShape(undoAction, shape.Key, True)
		Next

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>add layer class item</summary>
	''' <param name="undoAction">undo action type</param>
	''' <param name="layerKey">layer key</param>
	''' <remarks></remarks>
	Public Sub AddLayer(ByVal undoAction As SdoUndoActionTypes, ByVal layerKey As Integer)

		Dim shapes As SdoShapes
		Dim item As SdoUndoBufferItem

		If Not _ownerCollection.Enabled Then Return
		item = New SdoUndoBufferItem
		shapes = _ownerCollection.Page.Shapes
		With item
			.ObjectType = SdoUndoObjectTypes.Layer
			.Action = undoAction
			.LayerKey = layerKey
			' Only LayerKey and the layer's serialized bytes are filled; the shape fields keep
			' their defaults.
			.LayerSerializeDatas = shapes.Layers(layerKey).Serialize
		End With
		_items.Add(item)
		If Not _layerKeys.ContainsKey(item.LayerKey) Then _layerKeys.Add(item.LayerKey, Nothing)

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>remove range item</summary>
	''' <param name="item">removing item</param>
	''' <remarks></remarks>
	Public Sub Remove(ByVal item As SdoUndoBufferItem)

		If Not _ownerCollection.Enabled Then Return
		' List.Remove takes out the first matching reference only and does nothing if the item is
		' absent.
		_items.Remove(item)

	End Sub

End Class

'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
''' <summary>undo item object</summary>
''' <remarks></remarks>
'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
Public Class SdoUndoBufferItem

	''' <summary>
	''' ObjectType decides which field group is meaningful: the Shape fields for Shape items and the
	''' Layer fields for layer items.
	''' </summary>
	Public ObjectType As SdoUndoObjectTypes
	Public Action As SdoUndoActionTypes
	Public ShapeKey As SdoShapeKeys
	Public ShapePrevKey As SdoShapeKeys
	Public ShapeSerializeDatas As Byte()
	Public ShapeSelect As Boolean
	Public LayerKey As Integer
	Public LayerSerializeDatas As Byte()

	Public Sub New()

		MyBase.New()

		ObjectType = SdoUndoObjectTypes.None
		Action = SdoUndoActionTypes.None

		ShapeKey = SdoShapeKeys.None
		ShapePrevKey = SdoShapeKeys.None
		ShapeSelect = False

		' -1 marks an item that carries no layer.
		LayerKey = -1

	End Sub

End Class

'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
''' <summary>Undo Buffer Collection</summary>
''' <remarks></remarks>
'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
Public Class SdoUndoBuffers
	Implements IEnumerable(Of SdoUndoBuffer)
	Implements IDisposable

	Protected _disposed As Boolean = False
	Private _page As SdoPage = Nothing
	''' <summary>
	''' Upper bound on stored steps, enforced by Add before appending and by the MaxUndoCount setter
	''' when the limit changes.
	''' </summary>
	Private _maxUndoCount As Integer = 50
	Private _items As List(Of SdoUndoBuffer) = Nothing
	''' <summary>
	''' Number of steps currently applied, kept within 0 to Count; steps below it can be undone and
	''' steps at or above it can be redone.
	''' </summary>
	Private _activeIndex As Integer = 0
	Private _enabled As Boolean = True
	''' <summary>
	''' Add and Clear set this False; only the Saved setter turns it back on.
	''' </summary>
	Private _saved As Boolean = True

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>constructor</summary>
	''' <param name="page">owner page object</param>
	''' <remarks></remarks>
	Public Sub New(ByRef page As SdoPage)

		MyBase.New()

		_page = page
		_items = New List(Of SdoUndoBuffer)

	End Sub

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>dispose method</summary>
	''' <remarks></remarks>
	Public Overloads Sub Dispose() Implements IDisposable.Dispose

		Dispose(True)
		GC.SuppressFinalize(Me)

	End Sub

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>actual dispose method</summary>
	''' <param name="disposing">dispose flag</param>
	''' <remarks></remarks>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

		Dim buf As SdoUndoBuffer

		If _disposed Then Return
		' Child buffers are disposed only on explicit disposal, while the list and page links are
		' dropped in either case.
		If disposing Then
			For Each buf In _items
				buf.Dispose()
			Next
		End If
		_items = Nothing
		_page = Nothing
		_disposed = True

	End Sub

	Public Overridable Overloads Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of SdoUndoBuffer) Implements System.Collections.Generic.IEnumerable(Of SdoUndoBuffer).GetEnumerator

		Return _items.GetEnumerator()

	End Function
	Public Overridable Function GetEnumerator2() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

		Return _items.GetEnumerator()

	End Function

#Region " Properties "

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>owner page object</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Page As SdoPage
		Get
			Return _page
		End Get
	End Property

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undo step count</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Count As Integer
		Get
			Return _items.Count
		End Get
	End Property

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undo enabled flag</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Enabled As Boolean
		Get
			Return _enabled
		End Get
		Set(ByVal value As Boolean)
			_enabled = value
		End Set
	End Property

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>maximum undo step count</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property MaxUndoCount As Integer
		Get
			Return _maxUndoCount
		End Get
		Set(ByVal value As Integer)
			' The oldest steps are trimmed first, and the active index shifts down with them but
			' not below 0; 30 steps with active index 30 and a new limit of 10 lose 20 steps and
			' leave index 10, while active index 5 ends at 0.
			If Not value = _maxUndoCount Then
				_maxUndoCount = value
				While _items.Count > _maxUndoCount AndAlso _items.Count > 0
					_items.RemoveAt(0)
					If _activeIndex > 0 Then _activeIndex -= 1
				End While
			End If
		End Set
	End Property

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undoable status return</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CanUndo() As Boolean
		' True once at least one applied step lies below the active index.
		Return (Not _activeIndex <= 0)
	End Function

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>redo able status return</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CanRado() As Boolean
		' True while steps remain at or after the active index, so MoveNext has something to redo.
		Return (Not _activeIndex >= _items.Count)
	End Function

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>saved status change</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Saved As Boolean
		Get
			Return _saved
		End Get
		Set(ByVal value As Boolean)
			_saved = value
		End Set
	End Property

#End Region

#Region " Undo key method "

	Public Function ContainsShapeKey(ByVal shapeKey As SdoShapeKeys) As Boolean

		Dim ret As Boolean = False
		Dim i As Integer

		' Only applied steps, those below _activeIndex, are searched, and redo steps are ignored;
		' after MoveBack past the only step that recorded a key, this returns False.
		For i = 0 To _activeIndex - 1
			If _items(i).ContainsShapeKey(shapeKey) Then
				ret = True
				Exit For
			End If
		Next

		Return ret

	End Function

	Public Function ContainsLayerKey(ByVal layerKey As Integer) As Boolean

		Dim ret As Boolean = False
		Dim i As Integer

		For i = 0 To _activeIndex - 1
			If _items(i).ContainsLayerKey(layerKey) Then
				ret = True
				Exit For
			End If
		Next

		Return ret

	End Function

#End Region
	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undo buffer clear</summary>
	''' <remarks></remarks>
	Public Sub Clear()
		Dim u As SdoUndoBuffer

		' Does nothing while disabled; otherwise disposes every step, empties the list, marks the
		' history unsaved and rewinds the active index to 0.
		If Not _enabled Then Return
		If Not _items Is Nothing Then
			For Each u In _items
				u.Dispose()
			Next
			_items.Clear()
			_saved = False
		End If
		_activeIndex = 0
	End Sub

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>child create method</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Create() As SdoUndoBuffer

		' The new buffer is linked to this history but not stored; it appears in the list only
		' after Add(buffer).
		Return New SdoUndoBuffer(Me)

	End Function

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>add undo history item</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Function Add() As SdoUndoBuffer

		Dim buf As SdoUndoBuffer

		buf = Create()
		' When disabled, the returned buffer is not stored, and its own add methods also do
		' nothing because they check the same Enabled flag.
		Add(buf)
		Return buf

	End Function

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>add collection item</summary>
	''' <param name="item">appending object</param>
	''' <remarks></remarks>
	Public Overloads Sub Add(ByVal item As SdoUndoBuffer)

		If Not _enabled Then Return
		' Adding after an undo discards the redo tail: with 5 steps and active index 3, the last
		' two steps are removed, leaving 3.
		While _activeIndex < _items.Count
			_items.RemoveAt(_items.Count - 1)
		End While

		' The oldest steps are then dropped to make room; at the default limit of 50 with 50
		' steps, one step goes and the active index falls to 49 before the new step lifts it to
		' 50.
		While _items.Count >= _maxUndoCount
			_items.RemoveAt(0)
			_activeIndex -= 1
		End While

		_items.Add(item)
		' The new step becomes the latest applied one, so ActiveItem returns it and the next
		' MoveBack steps over it.
		_activeIndex = _items.Count
		_saved = False

	End Sub

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>remove last item</summary>
	''' <remarks></remarks>
	Public Overloads Sub RemoveLast()

		If Not _enabled OrElse _items.Count <= 0 Then Return

		' The tail step is removed even when it is in the redo range; the active index is then
		' clamped so it never exceeds Count.
		_items.RemoveAt(_items.Count - 1)
		If _activeIndex > _items.Count Then
			_activeIndex = _items.Count
		End If

	End Sub

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>next undo item reference</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property ActiveItem As SdoUndoBuffer
		Get
			Dim ret As SdoUndoBuffer = Nothing

			' Returns the latest applied step, the one an undo would revert, or Nothing when the
			' active index is 0.
			If _activeIndex > 0 Then ret = _items(_activeIndex - 1)

			Return ret
		End Get
	End Property

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undo item reference</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Default Public ReadOnly Property Item(ByVal index As Integer) As SdoUndoBuffer
		Get
			Return _items.Item(index)
		End Get
	End Property

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>redo execute method</summary>
	''' <remarks></remarks>
	Public Sub MoveNext()

		If Not _enabled Then Return
		' Only the index moves, stopping at Count; no snapshot is applied here.
		If _activeIndex < _items.Count Then _activeIndex += 1

	End Sub

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>undo execute method</summary>
	''' <remarks></remarks>
	Public Sub MoveBack()

		If Not _enabled Then Return
		' Only the index moves, stopping at 0; the caller restores state from the step that was
		' active before the move.
		If _activeIndex > 0 Then _activeIndex -= 1

	End Sub

End Class
