' Integer-keyed collections that number their own items, plus collection and item variants that
' carry Text and Note. The collection keeps _newKey as the next key to hand out. CreateKey returns
' it and advances it. The protected Add(item), which the public Add overloads, LoadXml and Import
' all reach, moves it past any larger key that arrives. The text-bearing collection adds lookup by
' Text and builds unused names. Its item keeps Text and Note, marks itself unsaved when either
' changes, and copies and serialises both along with the base item state.
Option Strict On
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Public MustInherit Class CountKeyCollectionBase(Of TCollection As CountKeyCollectionBase(Of TCollection, TItem), TItem As CountKeyObjectItemBase(Of TCollection, TItem))
		Inherits FixedKeyCollectionBase(Of TCollection, Integer, TItem)

#Region " Declarations "

		Protected _startKey As Integer = 1
		''' <summary>
		''' Next key that CreateKey returns. Clear resets it to _startKey, Add(item) raises it and
		''' Import copies it.
		''' </summary>
		Protected _newKey As Integer = 1

#End Region

#Region " New/Dispose "

		Public Sub New()
			Me.New(1)
		End Sub

		Public Sub New(startKey As Integer)
			MyBase.New()

			_startKey = startKey
			_newKey = startKey
		End Sub

#End Region

#Region " Methods "

		Public Overrides Sub Clear()
			' The counter is reset even when the base clear finds nothing to remove, so keys
			' handed out after Clear start again at _startKey.
			MyBase.Clear()
			_newKey = _startKey
		End Sub

		Public Overridable Function GetNewKey() As Integer
			Return _newKey
		End Function

		''' <summary>
		''' Consumes a key: with _newKey at 5 it returns 5 and leaves 6. The key stays consumed even
		''' if the Add that follows throws.
		''' </summary>
		Public Overridable Function CreateKey() As Integer
			Dim ret As Integer

			ret = GetNewKey()
			_newKey += 1
			Return ret
		End Function

		Protected Overrides Sub Add(item As TItem)
			' The base Add throws on a duplicate key before the counter moves. Example: with the
			' counter at 3, an item with key 10 makes it 11, and a later item with key 2 leaves it
			' at 11.
			MyBase.Add(item)
			If item.Key >= _newKey Then
				_newKey = item.Key + 1
			End If
		End Sub

		Public Overridable Overloads Function Add() As TItem
			Return Me.Add(CreateKey())
		End Function

		Public Overrides Overloads Function Add(key As Integer) As TItem
			Return MyBase.Add(key)
		End Function

		Public Overrides Overloads Function Add(key As Integer, image As Image) As TItem
			Return MyBase.Add(key, image)
		End Function

		Public Overrides Sub Import(collection As TCollection)
			' The base import re-adds items and bumps the counter, then the source's counters
			' overwrite it, so both collections hand out the same next key.
			MyBase.Import(collection)

			_startKey = collection._startKey
			_newKey = collection._newKey
		End Sub

#End Region

	End Class

	<Serializable()> _
	Public MustInherit Class CountKeyObjectItemBase(Of TCollection As CountKeyCollectionBase(Of TCollection, TItem), TItem As CountKeyObjectItemBase(Of TCollection, TItem))
		Inherits FixedKeyObjectItemBase(Of TCollection, Integer, TItem)

#Region " New/Dispose "

		Public Sub New(ownerCollection As TCollection, key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

#End Region

	End Class

	<Serializable()> _
	Public MustInherit Class DataCountKeyCollectionBase(Of TCollection As DataCountKeyCollectionBase(Of TCollection, TItem), TItem As DataCountKeyObjectItemBase(Of TCollection, TItem))
		Inherits CountKeyCollectionBase(Of TCollection, TItem)

#Region " New/Dispose "

		Public Sub New()
			Me.New(1)
		End Sub

		Public Sub New(startKey As Integer)
			MyBase.New(startKey)
		End Sub

#End Region

#Region " Methods "

		Public Overridable Overloads Function Add(text As String) As TItem
			Return Me.Add(CreateKey(), text)
		End Function

		Public Overridable Overloads Function Add(text As String, image As Image) As TItem
			Return Me.Add(CreateKey(), text, image)
		End Function

		Public Overridable Overloads Function Add(key As Integer, text As String) As TItem
			Dim ret As TItem

			' The item is added, and Changed is raised, before Text is set, so Changed handlers
			' see the item without its text. A differing text then also clears the item's saved
			' flag.
			ret = MyBase.Add(key)
			ret.Text = text
			Return ret
		End Function

		Public Overridable Overloads Function Add(key As Integer, text As String, image As Image) As TItem
			Dim ret As TItem

			ret = MyBase.Add(key, image)
			ret.Text = text
			Return ret
		End Function

		''' <summary>
		''' Linear scan in collection order that returns the first match or Nothing. VB string
		''' equality treats Nothing and empty text as equal.
		''' </summary>
		Public Overridable Function ItemOfText(text As String) As TItem
			Dim item As TItem
			Dim ret As TItem = Nothing

			For Each item In Me
				If item.Text = text Then
					ret = item
					Exit For
				End If
			Next
			Return ret
		End Function

		''' <summary>
		''' Returns prefixText unchanged when no item uses it. Otherwise it keeps passing the
		''' candidate through NumberIncrement until no item in this collection has that text.
		''' </summary>
		Public Overridable Function GetUniqueText(prefixText As String) As String
			Dim ret As String

			ret = prefixText
			While Me.ItemOfText(ret) IsNot Nothing
				ret = Utilitys.TextTools.NumberIncrement(ret)
			End While
			Return ret
		End Function

#End Region

	End Class

	<Serializable()> _
	Public MustInherit Class DataCountKeyObjectItemBase(Of TCollection As DataCountKeyCollectionBase(Of TCollection, TItem), TItem As DataCountKeyObjectItemBase(Of TCollection, TItem))
		Inherits CountKeyObjectItemBase(Of TCollection, TItem)

#Region " Declarations "

		Protected _text As String = ""
		Protected _note As String = ""

#End Region

#Region " New/Dispose "

		Public Sub New(ownerCollection As TCollection, key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

#End Region

#Region " Properties "

		Public Overloads Overrides Function ToString() As String
			Return Me._text
		End Function

		Public Overridable Overloads Property Text() As String
			Get
				Return Me._text
			End Get
			Set(value As String)
				' Only a real change clears the saved flag, so assigning the same text keeps the
				' item saved.
				If Me._text <> value Then
					Me._text = value
					Me._saved = False
				End If
			End Set
		End Property

		Public Overridable Overloads Property Note() As String
			Get
				Return Me._note
			End Get
			Set(value As String)
				If Me._note <> value Then
					Me._note = value
					Me._saved = False
				End If
			End Set
		End Property

#End Region

#Region " Methods "

		''' <summary>
		''' Asks the owner collection, which counts this item's own text as taken. With no owner the
		''' prefix comes back unchanged.
		''' </summary>
		Public Overridable Function GetUniqueText(prefixText As String) As String
			Dim ret As String

			ret = prefixText
			If Me._ownerCollection IsNot Nothing Then
				ret = Me._ownerCollection.GetUniqueText(prefixText)
			End If
			Return ret
		End Function

		Public Overloads Overrides Sub Import(item As TItem)
			MyBase.Import(item)

			' Copying the fields directly bypasses the setters, so Import leaves the saved flag
			' alone.
			Me._text = item._text
			Me._note = item._note
		End Sub

		Public Overloads Overrides Sub LoadXml(parent As Xml.XmlElement)
			MyBase.LoadXml(parent)

			' Reads the same attribute names that AppendXml writes onto the item element; a round
			' trip works only while the two match.
			Me._text = Utilitys.XmlTools.GetAttributeValueString(parent, "Text")
			Me._note = Utilitys.XmlTools.GetAttributeValueString(parent, "Note")
		End Sub

		Public Overloads Overrides Sub AppendXml(parent As Xml.XmlElement)
			MyBase.AppendXml(parent)

			Utilitys.XmlTools.AppendAttribute(parent, "Text", Me._text)
			Utilitys.XmlTools.AppendAttribute(parent, "Note", Me._note)
		End Sub

#End Region

	End Class

End Namespace
