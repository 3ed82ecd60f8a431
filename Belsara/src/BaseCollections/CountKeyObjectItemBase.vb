Option Explicit On

Namespace BaseCollections

	''' <summary>
	''' Beschreibt ein Objekt einer Objektliste mit Zählschlüssel als Unique Identifier.
	''' </summary>
	<Serializable()> _
	Friend MustInherit Class CountKeyObjectItemBase(Of TCollection As CountKeyCollectionBase(Of TCollection, TItem), TItem As CountKeyObjectItemBase(Of TCollection, TItem))
		Inherits FixedKeyObjectItemBase(Of TCollection, Integer, TItem)

#Region " Konstruktor "
		''' <summary>
		''' The key is the integer counter key taken from the owning list.
		''' </summary>
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

	End Class

End Namespace
