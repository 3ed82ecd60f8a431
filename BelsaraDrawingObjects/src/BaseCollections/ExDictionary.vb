' Dictionary that also remembers the order in which keys arrived, so values can be reached by
' position as well as by key. _keyItems holds the values and _items holds the keys in arrival
' order, and each mutator updates both. Enumeration walks the dictionary and yields KeyValuePair
' entries, so only KeyAt and ValueAt follow the _items order.
Option Strict On
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Public Class ExDictionary(Of TKey, TValue)
		Implements Collections.IEnumerable, IDisposable

#Region " Declarations "

		Protected _disposed As Boolean = False
		Protected _items As List(Of TKey) = Nothing
		Protected _keyItems As Dictionary(Of TKey, TValue) = Nothing

#End Region

#Region " New/Dispose "

		Public Sub New()
			MyBase.New()

			_items = New List(Of TKey)
			_keyItems = New Dictionary(Of TKey, TValue)
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Me._disposed = False Then
				' Only drops the containers; the stored keys and values are not disposed.
				_items = Nothing
				_keyItems = Nothing

				Me._disposed = True
			End If
		End Sub

#End Region

#Region " Properties "

		Public Overridable ReadOnly Property Count() As Integer
			Get
				Return _keyItems.Count
			End Get
		End Property

#End Region

#Region " Methods "

		Public Overridable Sub Import(exDic As ExDictionary(Of TKey, TValue))
			Dim key As TKey
			Dim item As KeyValuePair(Of TKey, TValue)

			Me.Clear()
			For Each key In exDic._items
				_items.Add(key)
			Next
			For Each item In exDic._keyItems
				_keyItems.Add(item.Key, item.Value)
			Next
		End Sub

		Public Overridable Sub Clear()
			_items.Clear()
			_keyItems.Clear()
		End Sub

		Public Overridable Sub Add(key As TKey, value As TValue)
			' The dictionary add comes first, so a duplicate key throws before the key list
			' changes.
			_keyItems.Add(key, value)
			_items.Add(key)
		End Sub

		Default Public Overridable Property Item(key As TKey) As TValue
			Get
				Return _keyItems.Item(key)
			End Get
			Set(value As TValue)
				' Only a new key is appended, so overwriting a value keeps its position.
				If Not _keyItems.ContainsKey(key) Then _items.Add(key)
				_keyItems.Item(key) = value
			End Set
		End Property

		Public Overridable Function ContainsKey(key As TKey) As Boolean
			Return _keyItems.ContainsKey(key)
		End Function

		Public Overridable Overloads Sub Remove(key As TKey)
			_items.Remove(key)
			_keyItems.Remove(key)
		End Sub

		Public Overridable Overloads Sub Remove(index As Integer)
			' The key is read by position before the list entry is removed. An out-of-range index
			' throws before either container changes.
			_keyItems.Remove(_items(index))
			_items.RemoveAt(index)
		End Sub

		Public Overridable Function KeyAt(index As Integer) As TKey
			Return _items(index)
		End Function

		Public Overridable Function ValueAt(index As Integer) As TValue
			Return _keyItems(_items(index))
		End Function

		Public Overridable Shadows Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return CType(_keyItems.GetEnumerator, System.Collections.IEnumerator)
		End Function

#End Region

	End Class

End Namespace
