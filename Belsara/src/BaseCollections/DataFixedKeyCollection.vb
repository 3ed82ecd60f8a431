' Concrete collection and item pair for data entries with any structure key, closing the
' self-referencing generic parameters so no item class of one's own is needed. The base Add and
' LoadXml obtain each new item through CreateItem.
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Friend Class DataFixedKeyCollection(Of TCollection As DataFixedKeyCollection(Of TCollection, TKey), TKey As Structure)
		Inherits DataFixedKeyCollectionBase(Of TCollection, TKey, DataFixedKeyObjectItem(Of TCollection, TKey))

#Region " Konstruktor "
		Public Sub New()
			MyBase.New()
		End Sub
#End Region

#Region " Methoden "
		Protected Overrides Function CreateItem(ByVal key As TKey) As Object
			' Passes Me as owner, so the item's position and move members reach this collection.
			Return New DataFixedKeyObjectItem(Of TCollection, TKey)(Me, key)
		End Function
#End Region

	End Class

	<Serializable()> _
	Friend Class DataFixedKeyObjectItem(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, DataFixedKeyObjectItem(Of TCollection, TKey)), TKey As Structure)
		Inherits DataFixedKeyObjectItemBase(Of TCollection, TKey, DataFixedKeyObjectItem(Of TCollection, TKey))

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

	End Class

End Namespace
