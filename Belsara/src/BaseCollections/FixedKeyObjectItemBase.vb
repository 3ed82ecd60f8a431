' Base for items kept by FixedKeyCollectionBase: each item holds its key, an image, a saved flag
' and a reference to the owning collection. Position queries and moves are forwarded to that owner
' with the item itself as argument, and do nothing while the owner is Nothing. Import copies the
' item data, while LoadXml and AppendXml read and write the key as an Int32 string.
Option Explicit On
Imports System.Xml

Namespace BaseCollections

	''' <summary>
	''' Beschreibt ein Objekt einer Objektliste mit festem Schlüsseltyp als Unique Identifier.
	''' </summary>
	''' <typeparam name="TItem">Eigenes Objekt von der Basisklasse erben!</typeparam>
	<Serializable()> _
		Friend MustInherit Class FixedKeyObjectItemBase(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Implements IDisposable

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
			MyBase.New()
			Me._ownerCollection = ownerCollection
			Me._key = key
		End Sub
		Protected Overrides Sub Finalize()
			If Not Me._disposed Then
				Me.Dispose()
			End If
			MyBase.Finalize()
		End Sub
#End Region

#Region " Variablen "
		''' <summary>
		''' Marked NonSerialized, so after deserialization the field is Nothing and the position
		''' members fall back to their no-owner behaviour.
		''' </summary>
		<NonSerialized()> Protected _ownerCollection As TCollection = Nothing ' Enthält die Objekt-Collection, in der das Objekt vorhanden ist.
		Protected _disposed As Boolean = False
		''' <summary>
		''' Set by the constructor or by LoadXml. The collection's dictionary is keyed by this value
		''' at add time, so it must not change while the item is in a collection.
		''' </summary>
		Protected _key As TKey = Nothing ' Identifikationsschlüssel für das Element.
		Protected _image As Drawing.Image = Nothing ' Icon für die Anzeige
		Protected _saved As Boolean = True ' beinhaltet Kennzeichnung, ob Änderungen noch gespeichert werden müssen.
#End Region

#Region " Dispose "
		Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
			If Not _disposed Then
				' Only the owner and image references are cleared. The key stays readable, which
				' FixedKeyCollectionBase.Remove relies on after disposing the item.
				_disposed = True
				Me._ownerCollection = Nothing
				Me._image = Nothing
			End If
		End Sub
#End Region

#Region " Eigenschaften "
		Public Overridable ReadOnly Property OwnerCollection() As TCollection
			Get
				Return Me._ownerCollection
			End Get
		End Property
		Public Overridable ReadOnly Property Key() As TKey
			Get
				Return Me._key
			End Get
		End Property
		Public Overridable ReadOnly Property IndexOf() As Integer
			Get
				' Returns 0 without an owner, which is also the value for the first position. An
				' owner that does not hold the item reports -1.
				IndexOf = 0
				If Not Me._ownerCollection Is Nothing Then
					IndexOf = Me._ownerCollection.IndexOf(Me)
				End If
			End Get
		End Property
		Public Overridable Sub SetIndex(ByVal index As Integer)
			If Not Me._ownerCollection Is Nothing Then
				' Passes Me, so the owner's rules apply: the same index, or an index at or past
				' Count, does nothing.
				Me._ownerCollection.SetIndex(Me, index)
			End If
		End Sub
		Public Overridable Sub MovePositionBefore(ByVal afterKey As TKey)
			If Not Me._ownerCollection Is Nothing Then
				Me._ownerCollection.MovePositionBefore(Me, afterKey)
			End If
		End Sub
		Public Overridable Sub MovePositionBefore(ByVal afterItem As TItem)
			If Not Me._ownerCollection Is Nothing Then
				Me._ownerCollection.MovePositionBefore(Me, afterItem)
			End If
		End Sub
		Public Overridable Sub MovePositionAfter(ByVal beforeKey As TKey)
			If Not Me._ownerCollection Is Nothing Then
				Me._ownerCollection.MovePositionAfter(Me, beforeKey)
			End If
		End Sub
		Public Overridable Sub MovePositionAfter(ByVal beforeItem As TItem)
			If Not Me._ownerCollection Is Nothing Then
				Me._ownerCollection.MovePositionAfter(Me, beforeItem)
			End If
		End Sub

		''' <summary>
		''' Plain flag. The Text and Note setters of derived items and the collection's Saved setter
		''' change it.
		''' </summary>
		Public Overridable Property Saved() As Boolean
			Get
				Saved = Me._saved
			End Get
			Set(ByVal Value As Boolean)
				Me._saved = Value
			End Set
		End Property

		Public Overridable Property Image() As Drawing.Image
			Get
				Return Me._image
			End Get
			Set(ByVal Value As Drawing.Image)
				Me._image = Value
			End Set
		End Property
#End Region

#Region " Import / LoadXml / AppendXml "
		Public Overridable Sub Import(ByVal item As TItem)
			' The key is not copied, because the collection's Import creates the destination with
			' the source key already in place.
			Me._image = item.Image
			Me._saved = item.Saved
		End Sub
		Public Overridable Sub LoadXml(ByVal parent As XmlElement)
			' FixedKeyCollectionBase.LoadXml calls this before adding the item, so the key is in
			' place when the dictionary stores it.
			Me._key = ConvertStringToTKey(Utilitys.XmlTools.GetValue(parent, "Key"))
		End Sub
		Public Overridable Sub AppendXml(ByVal parent As XmlElement)
			Utilitys.XmlTools.AppendValue(parent, "Key", ConvertTKeyToString(Me._key))
		End Sub

		Protected Overridable Function ConvertStringToTKey(ByVal keyString As String) As TKey
			' Parses the text as Int32 and converts the boxed value to TKey; for example, "42"
			' becomes key 42. This must stay the inverse of ConvertTKeyToString so that saved keys
			' load back unchanged.
			Return CType(CObj(Convert.ToInt32(keyString)), TKey)
		End Function
		Protected Overridable Function ConvertTKeyToString(ByVal key As TKey) As String
			' Keys that Convert.ToInt32 cannot handle throw here, so other key types need both
			' conversion methods overridden together.
			Return Convert.ToInt32(key).ToString
		End Function
#End Region

	End Class

End Namespace
