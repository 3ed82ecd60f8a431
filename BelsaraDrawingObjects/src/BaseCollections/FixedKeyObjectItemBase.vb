Option Strict On
Option Explicit On

Imports System.Xml

Namespace BaseCollections

	''' <summary>
	''' An item of a FixedKeyCollectionBase, identified by a fixed key. The key is saved as the XML
	''' attribute "Key".
	''' </summary>
	<Serializable()> _
	Public MustInherit Class FixedKeyObjectItemBase(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Implements IDisposable

#Region " Declarations "

		''' <summary>
		''' Not serialized: after deserialization the owner is Nothing and the index and move
		''' methods do nothing.
		''' </summary>
		<NonSerialized()> Protected _ownerCollection As TCollection = Nothing
		Protected _disposed As Boolean = False
		Protected _key As TKey = Nothing
		Protected _image As Image = Nothing
		Protected _saved As Boolean = True

#End Region

#Region " New/Dispose "

		Public Sub New(ownerCollection As TCollection, key As TKey)
			MyBase.New()

			Me._ownerCollection = ownerCollection
			Me._key = key
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not Me._disposed Then
				' Only references are dropped; the image itself is not disposed.
				Me._disposed = True
				Me._ownerCollection = Nothing
				Me._image = Nothing
			End If
		End Sub

#End Region

#Region " Properties "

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
				' 0 without an owner; -1 when the owner does not hold this item.
				Dim ret As Integer = 0
				If Me._ownerCollection IsNot Nothing Then
					ret = Me._ownerCollection.IndexOf(CType(Me, TItem))
				End If
				Return ret
			End Get
		End Property

		Public Overridable Property Saved() As Boolean
			Get
				Return Me._saved
			End Get
			Set(value As Boolean)
				Me._saved = value
			End Set
		End Property

		Public Overridable Property Image() As Image
			Get
				Return Me._image
			End Get
			Set(value As Image)
				Me._image = value
			End Set
		End Property

#End Region

#Region " Methods "

		Public Overridable Sub SetIndex(index As Integer)
			If Me._ownerCollection IsNot Nothing Then
				Me._ownerCollection.SetIndex(CType(Me, TItem), index)
			End If
		End Sub

		Public Overridable Sub MovePositionBefore(afterKey As TKey)
			If Me._ownerCollection IsNot Nothing Then
				Me._ownerCollection.MovePositionBefore(CType(Me, TItem), afterKey)
			End If
		End Sub

		Public Overridable Sub MovePositionBefore(afterItem As TItem)
			If Me._ownerCollection IsNot Nothing Then
				Me._ownerCollection.MovePositionBefore(CType(Me, TItem), afterItem)
			End If
		End Sub

		Public Overridable Sub MovePositionAfter(beforeKey As TKey)
			If Me._ownerCollection IsNot Nothing Then
				Me._ownerCollection.MovePositionAfter(CType(Me, TItem), beforeKey)
			End If
		End Sub

		Public Overridable Sub MovePositionAfter(beforeItem As TItem)
			If Me._ownerCollection IsNot Nothing Then
				Me._ownerCollection.MovePositionAfter(CType(Me, TItem), beforeItem)
			End If
		End Sub

		Public Overridable Sub Import(item As TItem)
			' The key is not copied; the target keeps its own key.
			Me._image = item.Image
			Me._saved = item.Saved
		End Sub

		Public Overridable Sub LoadXml(parent As XmlElement)
			' Keys travel as Int32 text.
			Me._key = CType(CObj(Utilitys.XmlTools.GetAttributeValueInteger(parent, "Key")), TKey)
		End Sub

		Public Overridable Sub AppendXml(parent As XmlElement)
			Utilitys.XmlTools.AppendAttribute(parent, "Key", Convert.ToInt32(Me._key).ToString)
		End Sub

#End Region

	End Class

End Namespace
