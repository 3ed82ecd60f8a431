' Base for collections of value-type-keyed items that keep both an order and a key lookup. _items
' fixes the order used by enumeration, ItemAt, IndexOf and XML output, while _keyItems maps each
' item's Key to the same object. Add, Insert and Remove update both containers, set the
' collection's saved flag false and raise Changed. Derived classes supply items through
' CreateItem. Import rebuilds the collection to mirror another one, reusing item objects whose
' keys survive, and Clone builds on it.
Option Strict On
Option Explicit On

Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys.XmlTools

Namespace BaseCollections

	<Serializable()> _
	Public MustInherit Class FixedKeyCollectionBase(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Implements Collections.IEnumerable, IDisposable

#Region " Declarations "

		Public Event Changed As CollectionBaseEventHandler

		Protected _disposed As Boolean = False
		Protected _items As Collections.ObjectModel.Collection(Of TItem) = Nothing
		Protected _keyItems As Dictionary(Of TKey, TItem) = Nothing
		Protected _saved As Boolean = True

#End Region

#Region " New/Dispose "

		Public Sub New()
			MyBase.New()

			CreateObjects()
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Protected Overridable Sub Dispose(disposing As Boolean)
			Dim item As TItem

			If Me._disposed = False Then
				' Items are disposed only when disposing is True; the containers are dropped
				' either way.
				If disposing Then
					For Each item In Me._items
						item.Dispose()
					Next
				End If
				_items = Nothing
				_keyItems = Nothing

				Me._disposed = True
			End If
		End Sub

#End Region

#Region " Properties "

		Public Overridable ReadOnly Property ItemType() As Type
			Get
				Return GetType(TItem)
			End Get
		End Property

#End Region

#Region " Methods "

		Protected Overridable Sub CreateObjects()
			_items = New Collections.ObjectModel.Collection(Of TItem)
			_keyItems = New Dictionary(Of TKey, TItem)
		End Sub

		Public Overridable ReadOnly Property Count() As Integer
			Get
				Return _items.Count
			End Get
		End Property

		Public Overridable Function Contains(key As TKey) As Boolean
			Return _keyItems.ContainsKey(key)
		End Function

		Public Overridable Function Contains(item As TItem) As Boolean
			Return _items.Contains(item)
		End Function

		Public Overridable Shadows Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
			Return _items.GetEnumerator
		End Function

		Protected Overridable Sub OnChanged(e As EventArgs)
			RaiseEvent Changed(Me, e)
		End Sub

		Public Overridable Sub Clear()
			Dim item As TItem

			' An empty collection raises no Changed event. Items are disposed here, while
			' ClearNonItemDispose empties the containers and leaves the items alive.
			If Me._items.Count <> 0 Then
				For Each item In Me._items
					item.Dispose()
				Next
				_items.Clear()
				_keyItems.Clear()
				_saved = False

				OnChanged(New EventArgs())
			End If
		End Sub

		Public Overridable Sub ClearNonItemDispose()
			If Me._items.Count <> 0 Then
				_items.Clear()
				_keyItems.Clear()
				_saved = False

				OnChanged(New EventArgs())
			End If
		End Sub

		Protected Overridable Overloads Sub Add(item As TItem)
			' The dictionary add runs first, so a duplicate key throws before the item reaches the
			' list.
			_keyItems.Add(item.Key, item)
			_items.Add(item)
			_saved = False

			OnChanged(New EventArgs())
		End Sub

		Public Overridable Overloads Function Add(key As TKey) As TItem
			Dim ret As TItem

			ret = CType(Me.CreateItem(key), TItem)
			Me.Add(ret)
			Return ret
		End Function

		Public Overridable Overloads Function Add(key As TKey, image As Image) As TItem
			Dim ret As TItem

			ret = CType(Me.CreateItem(key), TItem)
			ret.Image = image
			Me.Add(ret)
			Return ret
		End Function

		Protected Overridable Sub Insert(index As Integer, item As TItem)
			If index < Me._items.Count Then
				_items.Insert(index, item)
			Else
				_items.Add(item)
			End If
			_keyItems.Add(item.Key, item)
			_saved = False

			OnChanged(New EventArgs())
		End Sub

		Public Overridable Overloads Sub Remove(item As TItem)
			' The item is disposed before it is unlinked, and its Key is still read afterwards to
			' find the dictionary entry.
			item.Dispose()

			_keyItems.Remove(item.Key)
			_items.Remove(item)
			_saved = False

			OnChanged(New EventArgs())
		End Sub

		Public Overridable Overloads Sub Remove(key As TKey)
			Me.Remove(_keyItems.Item(key))
		End Sub

		Public Overridable Overloads Sub RemoveAt(Index As Integer)
			Me.Remove(_items(Index))
		End Sub

		Default Public Overridable ReadOnly Overloads Property Item(key As TKey) As TItem
			Get
				Return _keyItems.Item(key)
			End Get
		End Property

		Public Overridable Overloads Function IndexOf(item As TItem) As Integer
			Return _items.IndexOf(item)
		End Function

		Public Overridable Overloads Function IndexOf(key As TKey) As Integer
			Return Me.IndexOf(Me.Item(key))
		End Function

		Public Overridable Function ItemAt(index As Integer) As TItem
			Return _items(index)
		End Function

		''' <summary>
		''' Moves the item so it sits just before whatever held the target index. Example: in
		''' [A,B,C,D], SetIndex(A,2) anchors on C and gives [B,A,C,D], while SetIndex(D,1) anchors
		''' on B and gives [A,D,B,C]. An index past the end appends the item, a negative index does
		''' nothing, and only the re-add raises Changed.
		''' </summary>
		Public Overridable Overloads Sub SetIndex(item As TItem, index As Integer)
			Dim afterItem As TItem

			If Me.IndexOf(item) <> index Then
				If index >= 0 Then
					afterItem = Nothing
					If index < Me._items.Count Then
						afterItem = Me.ItemAt(index)
					End If

					_keyItems.Remove(item.Key)
					_items.Remove(item)

					If afterItem IsNot Nothing Then
						Me.Insert(Me.IndexOf(afterItem), item)
					Else
						Me.Add(item)
					End If
				End If
			End If
		End Sub

		Public Overridable Overloads Sub SetIndex(key As TKey, index As Integer)
			Me.SetIndex(Me.Item(key), index)
		End Sub

		Public Overridable Overloads Sub MovePositionBefore(item As TItem, afterKey As TKey)
			If Me.Contains(afterKey) Then
				Me.MovePositionBefore(item, Me.Item(afterKey))
			Else
				Me.MovePositionBefore(item, CType(Nothing, TItem))
			End If
		End Sub

		Public Overridable Overloads Sub MovePositionBefore(item As TItem, afterItem As TItem)
			Dim index As Integer

			' With Nothing the index is Count, so the item goes to the end. An afterItem that is
			' not in the collection gives -1, and nothing moves.
			index = Me.Count
			If afterItem IsNot Nothing Then
				index = Me.IndexOf(afterItem)
			End If
			Me.SetIndex(item, index)
		End Sub

		Public Overridable Overloads Sub MovePositionAfter(item As TItem, beforeKey As TKey)
			If Me.Contains(beforeKey) Then
				Me.MovePositionAfter(item, Me.Item(beforeKey))
			Else
				Me.MovePositionAfter(item, CType(Nothing, TItem))
			End If
		End Sub

		Public Overridable Overloads Sub MovePositionAfter(item As TItem, beforeItem As TItem)
			Dim index As Integer

			' Nothing moves the item to the front. Example: in [A,B,C,D], moving A after C gives
			' index 3 and anchors on D, giving [B,C,A,D].
			index = 0
			If beforeItem IsNot Nothing Then
				index = Me.IndexOf(beforeItem) + 1
			End If
			Me.SetIndex(item, index)
		End Sub

		''' <summary>
		''' True only when the collection flag and each item's flag are true. Setting it pushes the
		''' value down to each item.
		''' </summary>
		Public Overridable Property Saved() As Boolean
			Get
				Dim ret As Boolean

				ret = Me._saved
				For Each item As TItem In Me
					ret = ret AndAlso item.Saved
				Next
				Return ret
			End Get
			Set(value As Boolean)
				Me._saved = value
				For Each item As TItem In Me
					item.Saved = value
				Next
			End Set
		End Property

		Public Overridable Function Clone() As TCollection
			Dim ret As TCollection

			' MemberwiseClone copies field references, so the clone drops the Changed handlers and
			' gets fresh containers. Import then fills them with new items from CreateItem instead
			' of sharing the original's.
			ret = CType(Me.MemberwiseClone, TCollection)
			DirectCast(ret, FixedKeyCollectionBase(Of TCollection, TKey, TItem)).ChangedEvent = Nothing
			ret.CreateObjects()
			ret.Import(CType(Me, TCollection))
			Return ret
		End Function

		Protected MustOverride Function CreateItem(key As TKey) As Object

		Public Overridable Sub Import(sourceCollection As TCollection)
			Dim i As Integer
			Dim oldKeyItems As Dictionary(Of TKey, TItem)
			Dim item As TItem
			Dim newItem As TItem
			Dim sourceItem As TItem

			' Walks backwards so removals don't shift unvisited indexes, and removes and disposes
			' items whose key the source lacks.
			For i = Me.Count - 1 To 0 Step -1
				item = Me.ItemAt(i)
				If Not sourceCollection.Contains(item.Key) Then
					Me.Remove(item.Key)
				End If
			Next

			' Surviving item objects are kept by key and re-added in the source's order, so
			' outside references to them stay valid. Unknown keys get new items through Add(key).
			oldKeyItems = New Dictionary(Of TKey, TItem)
			For Each pair As KeyValuePair(Of TKey, TItem) In _keyItems
				oldKeyItems.Add(pair.Key, pair.Value)
			Next
			_items.Clear()
			_keyItems.Clear()
			For Each sourceItem In sourceCollection
				newItem = Nothing
				If oldKeyItems.ContainsKey(sourceItem.Key) Then
					newItem = oldKeyItems.Item(sourceItem.Key)
					Me.Add(newItem)
				Else
					newItem = Me.Add(sourceItem.Key)
				End If
				newItem.Import(sourceItem)
			Next
			' Copied last because each Add above sets _saved to False.
			_saved = sourceCollection._saved
		End Sub

		Public Overridable Sub LoadXml(ByVal parent As Xml.XmlElement)
			Dim elem As XmlNode
			Dim item As TItem

			Me.Clear()
			For Each elem In parent.ChildNodes
				If TypeOf elem Is XmlElement AndAlso elem.Name = "Item" Then
					' Add indexes the item by its Key, so only the key that item.LoadXml reads
					' takes effect.
					item = CType(Me.CreateItem(Nothing), TItem)
					item.LoadXml(DirectCast(elem, XmlElement))
					Me.Add(item)
				End If
			Next
		End Sub

		Public Overridable Sub AppendXml(ByVal parent As Xml.XmlElement)
			Dim item As TItem

			For Each item In Me
				' Writes one Item child per item in collection order, which LoadXml reads back in
				' the same order.
				item.AppendXml(AppendElement(parent, "Item"))
			Next
		End Sub

#End Region

	End Class

End Namespace
