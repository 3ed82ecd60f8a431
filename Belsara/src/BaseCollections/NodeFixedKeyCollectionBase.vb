' Data collection with a structure key whose items form a tree: each Add stores the parent's key
' on the new item, or the default TKey value for a root item. NodeFixedKeyObjectItem closes the
' generic parameters so the tree can be used without an item class of one's own.
Option Explicit On

Namespace BaseCollections

	''' <summary>
	''' Beschreibt einen Fließbandbaum via Schlüssel aufgebaut.
	''' </summary>
	<Serializable()> _
	Friend MustInherit Class NodeFixedKeyCollectionBase(Of TCollection As NodeFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As NodeFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Inherits DataFixedKeyCollectionBase(Of TCollection, TKey, TItem)

#Region " Konstruktor "
		Protected Sub New()
			MyBase.New()
		End Sub
#End Region

#Region " Methoden "
		Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As TKey, ByVal text As String) As TItem
			Return Add(parentItem, key, text, Nothing)
		End Function
		Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As TKey, ByVal text As String, ByVal image As Drawing.Image) As TItem
			' Changed fires inside MyBase.Add, before the parent key and the text are assigned. A
			' duplicate key throws before anything is stored.
			Add = MyBase.Add(key, image)
			If parentItem Is Nothing Then
				' The default of TKey marks a root, for example 0 when TKey is Integer.
				Dim defaultOfTKey As TKey = Nothing
				Add.ParentItemKey = defaultOfTKey
			Else
				Add.ParentItemKey = parentItem.Key
			End If
			Add.Text = text
		End Function
#End Region

	End Class

	<Serializable()> _
	Friend Class NodeFixedKeyObjectItem(Of TCollection As NodeFixedKeyCollectionBase(Of TCollection, TKey, NodeFixedKeyObjectItem(Of TCollection, TKey)), TKey As Structure)
		Inherits NodeFixedKeyObjectItemBase(Of TCollection, TKey, NodeFixedKeyObjectItem(Of TCollection, TKey))

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

	End Class

End Namespace
