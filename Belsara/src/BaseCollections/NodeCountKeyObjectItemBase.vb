' Count-keyed data item extended by the key of its parent item, which Import copies and XML stores
' next to Key, Text and Note.
Option Explicit On
Imports System.Xml

Namespace BaseCollections

	''' <summary>
	''' Beschreibt eine Eintrag eines Verbundsbaumes.
	''' </summary>
	<Serializable()> _
	Friend MustInherit Class NodeCountKeyObjectItemBase(Of TCollection As NodeCountKeyCollectionBase(Of TCollection, TItem), TItem As NodeCountKeyObjectItemBase(Of TCollection, TItem))
		Inherits DataCountKeyObjectItemBase(Of TCollection, TItem)

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

#Region " Methoden "
		Public Overrides Function ToString() As String
			' Goes through the overridable Text property rather than the field, so a subclass
			' override of Text is what gets displayed.
			Return Text
		End Function
#End Region

#Region " Variablen "
		''' <summary>
		''' 0 for a root item, as NodeCountKeyCollectionBase.Add writes it when no parent is given.
		''' </summary>
		Protected _parentItemKey As Integer = 0
#End Region

#Region " Eigenschaften "
		Public Property ParentItemKey() As Integer
			Get
				Return Me._parentItemKey
			End Get
			Set(ByVal Value As Integer)
				Me._parentItemKey = Value
			End Set
		End Property
#End Region

#Region " Methoden "
		Public Overrides Sub Import(ByVal item As TItem)
			MyBase.Import(item)
			Me._parentItemKey = item.ParentItemKey
		End Sub
		Public Overrides Sub LoadXml(ByVal parent As XmlElement)
			MyBase.LoadXml(parent)
			' Uses the same Int32 conversion as the key. TKey is Integer here, so the result fits
			' the field directly.
			Me._parentItemKey = ConvertStringToTKey(Utilitys.XmlTools.GetValue(parent, "ParentItemKey"))
		End Sub
		Public Overrides Sub AppendXml(ByVal parent As XmlElement)
			MyBase.AppendXml(parent)
			' Written after the base values, under the name LoadXml reads.
			Utilitys.XmlTools.AppendValue(parent, "ParentItemKey", ConvertTKeyToString(Me._parentItemKey))
		End Sub
#End Region

	End Class

End Namespace
