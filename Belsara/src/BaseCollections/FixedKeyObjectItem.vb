' Concrete item that closes the self-referencing generic parameters of FixedKeyObjectItemBase
' without adding members, for collections that need only a key, an image and a saved flag.
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Friend Class FixedKeyObjectItem(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, FixedKeyObjectItem(Of TCollection, TKey)), TKey As Structure)
		Inherits FixedKeyObjectItemBase(Of TCollection, TKey, FixedKeyObjectItem(Of TCollection, TKey))

		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
			MyBase.New(ownerCollection, key)
		End Sub

	End Class

End Namespace
