' Item base that adds Text and Note strings to a fixed-key item. Changing either one clears the
' saved flag, and ToString returns Text. Import copies both from another item. LoadXml and
' AppendXml round-trip them as the Text and Note attributes of the item element.
Option Strict On
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Public MustInherit Class DataFixedKeyObjectItemBase(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Inherits FixedKeyObjectItemBase(Of TCollection, TKey, TItem)

#Region " Declarations "

		Protected _text As String = ""
		Protected _note As String = ""

#End Region

#Region " New/Dispose "

		Public Sub New(ownerCollection As TCollection, key As TKey)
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
				' Only a differing value marks the item unsaved. VB string inequality treats
				' Nothing and empty as equal, so switching between them changes nothing.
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

		Public Overridable Function GetUniqueText(prefixText As String) As String
			Dim ret As String

			ret = prefixText
			' With no owner collection there is nothing to check against, so the prefix is
			' returned as is.
			If Me._ownerCollection IsNot Nothing Then
				ret = Me._ownerCollection.GetUniqueText(prefixText)
			End If
			Return ret
		End Function

		Public Overloads Overrides Sub Import(item As TItem)
			MyBase.Import(item)

			' The fields are set directly, so the import does not touch the saved flag.
			Me._text = item._text
			Me._note = item._note
		End Sub

		Public Overloads Overrides Sub LoadXml(parent As Xml.XmlElement)
			MyBase.LoadXml(parent)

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
