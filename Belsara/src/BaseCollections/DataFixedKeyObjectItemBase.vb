' Item base carrying a text label and a note for collections with a structure key. The two values
' follow the key through Import, LoadXml and AppendXml, and edits through the properties mark the
' item unsaved.
Option Explicit On

Namespace BaseCollections

	''' <summary>
	''' Beschreibt ein Dateneintrag
	''' </summary>
	<Serializable()> _
		Friend MustInherit Class DataFixedKeyObjectItemBase(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Inherits FixedKeyObjectItemBase(Of TCollection, TKey, TItem)

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

#Region " Variablen "
		Protected _text As String = ""
		Protected _note As String = ""
#End Region

#Region " Methoden "
		Public Overrides Function ToString() As String
			' Returns the field directly, so an override of Text does not change what ToString
			' shows.
			Return _text
		End Function
#End Region

#Region " Eigenschaften "
		Public Overridable Property Text() As String
			Get
				Return _text
			End Get
			Set(ByVal Value As String)
				' Unchanged values leave Saved untouched, so reassigning the same text does not
				' make the collection report unsaved changes.
				If _text <> Value Then
					_text = Value
					Saved = False
				End If
			End Set
		End Property
		Public Overridable Property Note() As String
			Get
				Return _note
			End Get
			Set(ByVal Value As String)
				If _note <> Value Then
					_note = Value
					Saved = False
				End If
			End Set
		End Property
#End Region

#Region " Methoden "
		Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
			GetUniqueText = prefixText
			' With no owner, for example after Dispose has cleared it, the prefix is returned as
			' given.
			If Me.OwnerCollection IsNot Nothing Then
				Dim collection As TCollection = Me.OwnerCollection
				GetUniqueText = collection.GetUniqueText(prefixText)
			End If
		End Function
		Public Overrides Sub Import(ByVal item As TItem)
			MyBase.Import(item)
			' Assigned to the fields so that the property setters do not reset the Saved value
			' MyBase.Import just copied.
			_text = item.Text
			_note = item.Note
		End Sub
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)
			' The base call reads Key first; Text and Note are then read under the names AppendXml
			' writes.
			_text = Utilitys.XmlTools.GetValue(parent, "Text")
			_note = Utilitys.XmlTools.GetValue(parent, "Note")
		End Sub
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)
			Utilitys.XmlTools.AppendValue(parent, "Text", _text)
			Utilitys.XmlTools.AppendValue(parent, "Note", _note)
		End Sub
#End Region

	End Class

End Namespace
