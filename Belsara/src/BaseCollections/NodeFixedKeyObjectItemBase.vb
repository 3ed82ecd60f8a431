Option Explicit On
Imports System.Xml

Namespace BaseCollections

	''' <summary>
	''' Beschreibt eine Eintrag eines Fließbandbaumes (Schlüssel vom Typ TKey).
	''' </summary>
	<Serializable()> _
	Friend MustInherit Class NodeFixedKeyObjectItemBase(Of TCollection As NodeFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As NodeFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Inherits DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem)

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

#Region " Methoden "
		''' <summary>
		''' The display string is the item's Text, not its key.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Text
		End Function
#End Region

#Region " Variablen "
		''' <summary>
		''' The default TKey means the item has no parent.
		''' </summary>
		Protected _parentItemKey As TKey = Nothing
#End Region

#Region " Eigenschaften "
		''' <summary>
		''' The setter only stores the key; it does not check that an item with that key exists in
		''' the collection.
		''' </summary>
		Public Property ParentItemKey() As TKey
			Get
				Return Me._parentItemKey
			End Get
			Set(ByVal Value As TKey)
				Me._parentItemKey = Value
			End Set
		End Property
#End Region

#Region " Methoden "
		''' <summary>
		''' The collection's Import copies each item under its source key, so a copied parent key
		''' still points to the matching copy.
		''' </summary>
		Public Overrides Sub Import(ByVal item As TItem)
			MyBase.Import(item)
			Me._parentItemKey = item.ParentItemKey
		End Sub
		Public Overrides Sub LoadXml(ByVal parent As XmlElement)
			MyBase.LoadXml(parent)
			' Read after the base values, under the same element name that AppendXml writes.
			Me._parentItemKey = ConvertStringToTKey(Utilitys.XmlTools.GetValue(parent, "ParentItemKey"))
		End Sub
		Public Overrides Sub AppendXml(ByVal parent As XmlElement)
			MyBase.AppendXml(parent)
			' The element name must match the one LoadXml reads.
			Utilitys.XmlTools.AppendValue(parent, "ParentItemKey", ConvertTKeyToString(Me._parentItemKey))
		End Sub
#End Region

	End Class

End Namespace
