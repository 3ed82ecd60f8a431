' Keeps items of a self-referencing item type both in an ordered list and in a dictionary by key.
' Every add, insert, remove and move updates the two together, so key lookup and list position
' stay in step. Derived classes supply new items through CreateItem. Each mutation marks the
' collection unsaved and raises Changed, and Saved combines the collection flag with every item's
' flag. Import, Clone and LoadXml rebuild the contents through Add, so subclass bookkeeping runs
' for each item.
Option Explicit On
Namespace BaseCollections
	''' <summary>
	''' Stellt eine Basis für Onjektlisten mit festem Schlüsseltyp bereit.
	''' </summary>
	''' <typeparam name="TItem">Objekttyp für die Liste.</typeparam>
	<Serializable()> _
	Friend MustInherit Class FixedKeyCollectionBase(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Implements IEnumerable, IDisposable

#Region " Variablen "
		Protected disposed As Boolean = False
		''' <summary>
		''' Holds the items in the order in which they are enumerated, indexed and written to XML.
		''' </summary>
		Protected items As ObjectModel.Collection(Of TItem) = Nothing
		''' <summary>
		''' Holds the same items by key. Dictionary keys are unique, so adding a second item with an
		''' existing key throws ArgumentException.
		''' </summary>
		Protected keyItems As Generic.Dictionary(Of TKey, TItem) = Nothing
		''' <summary>
		''' Collection-level dirty flag; the Saved property also takes every item's flag into
		''' account.
		''' </summary>
		Protected _saved As Boolean = True
#End Region

#Region " Ereignisse "
		Public Event Changed As CollectionBaseEventHandler
#End Region

#Region " Konstruktor "
		Public Sub New()
			MyBase.New()
			CreateObjects()
		End Sub
		''' <summary>
		''' Runs Dispose when no caller has done so.
		''' </summary>
		Protected Overrides Sub Finalize()
			If Not disposed Then
				Dispose()
			End If
			MyBase.Finalize()
		End Sub
		''' <summary>
		''' Read by name through reflection in CountKeyCollectionInvoke.ItemType.
		''' </summary>
		Public Overridable ReadOnly Property ItemType() As System.Type
			Get
				Return GetType(TItem)
			End Get
		End Property
#End Region

#Region " Erstellen von Objekten "
		''' <summary>
		''' Factory for a new item with the given key; the implementations shown pass Me as owner.
		''' Add calls it with the key, and LoadXml calls it with the default key before the real key
		''' is read from XML.
		''' </summary>
		Protected MustOverride Function CreateItem(ByVal key As TKey) As Object

		''' <summary>
		''' Runs from the base constructor, before the field initializers of derived classes, so an
		''' override must not depend on fields those initializers set.
		''' </summary>
		Protected Overridable Sub CreateObjects()
			items = New ObjectModel.Collection(Of TItem)
			keyItems = New Generic.Dictionary(Of TKey, TItem)
		End Sub
#End Region

#Region " Dispose "
		Public Overridable Sub Dispose() Implements IDisposable.Dispose
			' Disposes every item and then drops both containers, so members that use items or
			' keyItems, such as Count, cannot be used afterwards.
			If Not disposed Then
				If items IsNot Nothing Then
					Dim item As TItem
					For Each item In items
						item.Dispose()
					Next
					items = Nothing
					keyItems = Nothing
				End If
				disposed = True
			End If
		End Sub
#End Region

#Region " Count "
		Public Overridable ReadOnly Property Count() As Integer
			Get
				Return items.Count
			End Get
		End Property
#End Region

#Region " Contains "
		Public Overridable Function Contains(ByVal key As TKey) As Boolean
			Return keyItems.ContainsKey(key)
		End Function
#End Region

#Region " GetEnumerator "
		Public Overridable Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return items.GetEnumerator
		End Function
#End Region

#Region " OnChanged "
		Protected Overridable Sub OnChanged(ByVal e As EventArgs)
			RaiseEvent Changed(Me, e)
		End Sub
#End Region

#Region " Clear "
		Public Overridable Sub Clear()
			' An empty collection is left alone: no event is raised and the saved flag does not
			' change.
			If items.Count <> 0 Then
				Dim item As TItem
				For Each item In items
					' An item's Dispose clears its owner and image, so cleared items no longer
					' point back to this collection.
					item.Dispose()
				Next
				items.Clear()
				keyItems.Clear()
				_saved = False
				OnChanged(New EventArgs)
			End If
		End Sub
#End Region

#Region " Add "
		Protected Overridable Sub Add(ByVal item As TItem)
			' The dictionary is updated first: a duplicate key throws before the list is touched,
			' so list and dictionary keep the same items.
			keyItems.Add(item.Key, item)
			items.Add(item)
			_saved = False
			OnChanged(New EventArgs)
		End Sub
		Public Overridable Function Add(ByVal key As TKey) As TItem
			Return Add(key, Nothing)
		End Function
		Public Overridable Function Add(ByVal key As TKey, ByVal image As Drawing.Image) As TItem
			' Me.Add dispatches to the overridable Add(TItem), so overrides such as the key
			' counter in CountKeyCollectionBase also run.
			Add = CreateItem(key)
			Add.Image = image
			Me.Add(Add)
		End Function
#End Region

#Region " Insert "
		Protected Overridable Sub Insert(ByVal index As Integer, ByVal item As TItem)
			items.Insert(index, item)
			keyItems.Add(item.Key, item)
			_saved = False
			OnChanged(New EventArgs)
		End Sub
#End Region

#Region " Remove "
		Public Overridable Overloads Sub Remove(ByVal item As TItem)
			' Dispose clears only the owner and image, so the key is still readable for the
			' dictionary removal that follows.
			item.Dispose()
			keyItems.Remove(item.Key)
			items.Remove(item)
			_saved = False
			OnChanged(New EventArgs)
		End Sub
		Public Overridable Overloads Sub Remove(ByVal key As TKey)
			' A key that is not present makes the dictionary indexer throw KeyNotFoundException.
			Remove(keyItems.Item(key))
		End Sub
		Public Overridable Overloads Sub RemoveAt(ByVal Index As Integer)
			Remove(items.Item(Index))
		End Sub
#End Region

#Region " Item "
		Default Public Overridable ReadOnly Property Item(ByVal key As TKey) As TItem
			Get
				' Throws KeyNotFoundException for a missing key; Contains tests for a key without
				' throwing.
				Return keyItems.Item(key)
			End Get
		End Property
#End Region

#Region " IndexOf / ItemAt / SetIndex "
		Public Overridable Overloads Function IndexOf(ByVal item As TItem) As Integer
			' Returns -1 when the item is not in the list.
			Return items.IndexOf(item)
		End Function
		Public Overridable Overloads Function IndexOf(ByVal key As TKey) As Integer
			Return IndexOf(Item(key))
		End Function
		Public Overridable Function ItemAt(ByVal index As Integer) As TItem
			ItemAt = items.Item(index)
		End Function
		Public Overridable Overloads Sub SetIndex(ByVal item As TItem, ByVal index As Integer)
			' The same position, or an index at or past Count, leaves the order unchanged.
			' Otherwise the item is taken out of both containers and Insert puts it back at the
			' index, raising Changed and marking the collection unsaved.
			If Me.IndexOf(item) = index Then Exit Sub
			If index >= Me.Count Then Exit Sub
			keyItems.Remove(item.Key)
			items.Remove(item)
			Me.Insert(index, item)
		End Sub
		Public Overridable Overloads Sub SetIndex(ByVal key As TKey, ByVal index As Integer)
			SetIndex(Me.Item(key), index)
		End Sub
#End Region

#Region " MovePosition Before / After "
		Public Overridable Overloads Sub MovePositionBefore(ByVal item As TItem, ByVal afterKey As TKey)
			If Me.Contains(afterKey) Then
				MovePositionBefore(item, Me.Item(afterKey))
			Else
				' A key that is not in the collection moves the item to the end.
				MovePositionBefore(item, CType(Nothing, TItem))
			End If
		End Sub
		Public Overridable Overloads Sub MovePositionBefore(ByVal item As TItem, ByVal afterItem As TItem)
			' The default target is the last position. Example with A,B,C,D: moving A before C
			' gives index 2, and because A sits earlier its removal shifts C down, so index
			' becomes 1 and the result is B,A,C,D. Moving D before B keeps index 1 and gives
			' A,D,B,C.
			Dim index As Integer = Me.Count - 1
			If afterItem IsNot Nothing Then
				index = Me.IndexOf(afterItem)
				If Me.IndexOf(item) < index Then index -= 1
			End If
			Me.SetIndex(item, index)
		End Sub
		Public Overridable Overloads Sub MovePositionAfter(ByVal item As TItem, ByVal beforeKey As TKey)
			If Me.Contains(beforeKey) Then
				MovePositionAfter(item, Me.Item(beforeKey))
			Else
				' A key that is not in the collection moves the item to the front.
				MovePositionAfter(item, CType(Nothing, TItem))
			End If
		End Sub
		Public Overridable Overloads Sub MovePositionAfter(ByVal item As TItem, ByVal beforeItem As TItem)
			' The default target is the front. Example with A,B,C,D: moving D after A gives index
			' 1 and A,D,B,C. Moving A after C keeps index 2, since removing A shifts C to position
			' 1, and gives B,C,A,D.
			Dim index As Integer = 0
			If beforeItem IsNot Nothing Then
				If Me.IndexOf(item) > Me.IndexOf(beforeItem) Then
					index = Me.IndexOf(beforeItem) + 1
				Else
					index = Me.IndexOf(beforeItem)
				End If
			End If
			Me.SetIndex(item, index)
		End Sub
#End Region

#Region " Saved "
		''' <summary>
		''' Ruft ab oder legt fest, ob sich die Liste sowie deren Objekte seit 
		''' der letzten Veränderung gespeichert worden sind.
		''' </summary>
		Public Overridable Property Saved() As Boolean
			Get
				' True only when the collection flag and every item's flag are true.
				Saved = _saved
				For Each item As TItem In Me
					Saved = Saved And item.Saved
				Next
			End Get
			Set(ByVal Value As Boolean)
				' The new value is pushed down to every item, so marking the collection saved
				' clears all item flags at once.
				_saved = Value
				For Each item As TItem In Me
					item.Saved = Value
				Next
			End Set
		End Property
#End Region

#Region " Clone / Import / LoadXml / AppendXml "
		Public Overridable Function Clone() As TCollection
			' MemberwiseClone copies the Changed handler list, which is cleared so the clone does
			' not notify the original's subscribers. CreateObjects gives the clone its own
			' containers before items are copied in.
			Dim newList As TCollection = MemberwiseClone()
			DirectCast(newList, FixedKeyCollectionBase(Of TCollection, TKey, TItem)).ChangedEvent = Nothing
			newList.CreateObjects()
			newList.Import(Me)
			Return newList
		End Function
		Public Overridable Sub Import(ByVal collection As TCollection)
			' Clear disposes the current items. Each source item is then recreated through Add
			' with the same key and filled by its own Import.
			Clear()
			Dim tempSource As TItem
			Dim tempDestinatin As TItem
			For Each tempSource In collection
				tempDestinatin = Add(tempSource.Key)
				tempDestinatin.Import(tempSource)
			Next
			' Set last, because every Add above marked the collection unsaved.
			_saved = collection.Saved
		End Sub
		Public Overridable Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			Dim item As TItem
			Dim xml As Xml.XmlNode
			Clear()
			' Only element children are read; text, comment and CDATA nodes are skipped.
			For Each xml In parent.ChildNodes
				If Not TypeOf xml Is Xml.XmlElement Then Continue For
				' The item starts with the default key. Its LoadXml sets the real key, which has
				' to happen before Add stores the item in the dictionary.
				item = CreateItem(Nothing)
				item.LoadXml(xml)
				Add(item)
			Next
		End Sub
		Public Overridable Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			Dim item As TItem
			For Each item In Me
				' Each item writes into the element that AppendElement returns for the name
				' "Item", in list order.
				item.AppendXml(Utilitys.XmlTools.AppendElement(parent, "Item"))
			Next
		End Sub
#End Region

	End Class

End Namespace
