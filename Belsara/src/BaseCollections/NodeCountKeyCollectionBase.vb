' Count-keyed data collection whose items form a tree through a parent key: each Add records the
' parent's key on the new item, or 0 for a root item. NodeCountKeyObjectItem closes the generic
' parameters so the tree can be used without an item class of one's own.
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Friend MustInherit Class NodeCountKeyCollectionBase(Of TCollection As NodeCountKeyCollectionBase(Of TCollection, TItem), TItem As NodeCountKeyObjectItemBase(Of TCollection, TItem))
		Inherits DataCountKeyCollectionBase(Of TCollection, TItem)

#Region " Konstruktor "
		Protected Sub New()
			MyBase.New()
		End Sub
#End Region

#Region " Methoden "
		Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal text As String) As TItem
			' newKey from CountKeyCollectionBase supplies the next free key.
			Return Add(parentItem, newKey, text)
		End Function
		Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As Integer, ByVal text As String) As TItem
			Return Add(parentItem, key, text, Nothing)
		End Function
		Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As Integer, ByVal text As String, ByVal image As Drawing.Image) As TItem
			' Changed fires inside MyBase.Add, before the parent key and the text are set.
			Add = MyBase.Add(key, image)
			If parentItem Is Nothing Then
				' 0 marks a root. The parameterless constructor starts keys at 1, so the keys
				' Add() hands out from there do not collide with it.
				Add.ParentItemKey = 0
			Else
				Add.ParentItemKey = parentItem.Key
			End If
			Add.Text = text
		End Function
#End Region

	End Class

	<Serializable()> _
	Friend Class NodeCountKeyObjectItem(Of TCollection As NodeCountKeyCollectionBase(Of TCollection, NodeCountKeyObjectItem(Of TCollection)))
		Inherits NodeCountKeyObjectItemBase(Of TCollection, NodeCountKeyObjectItem(Of TCollection))

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

	End Class

End Namespace
