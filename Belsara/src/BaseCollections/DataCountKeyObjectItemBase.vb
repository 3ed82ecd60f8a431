' Item base with a text label and a note for count-keyed collections. Both values take part in
' Import and in the XML round trip after the key written by the base class, and edits through the
' properties mark the item unsaved.
Option Explicit On
Imports System.Xml

Namespace BaseCollections

	''' <summary>
	''' Beschreibt ein Dateneintrag
	''' </summary>
	<Serializable()> _
		Friend MustInherit Class DataCountKeyObjectItemBase(Of TCollection As DataCountKeyCollectionBase(Of TCollection, TItem), TItem As DataCountKeyObjectItemBase(Of TCollection, TItem))
		Inherits CountKeyObjectItemBase(Of TCollection, TItem)

#Region " Konstruktor "
		Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub
#End Region

#Region " Variablen "
		''' <summary>
		''' Both start as empty strings, so ToString on a new item returns "" rather than Nothing.
		''' </summary>
		Protected _text As String = ""
		Protected _note As String = ""
#End Region

#Region " Methoden "
		Public Overrides Function ToString() As String
			Return Me._text
		End Function
#End Region

#Region " Eigenschaften "
		Public Overridable Property Text() As String
			Get
				Return Me._text
			End Get
			Set(ByVal Value As String)
				' Only a real change marks the item unsaved, so assigning the same text leaves
				' Saved as it is. VB string comparison treats Nothing as "", so assigning Nothing
				' to an empty text is also no change.
				If Me._text <> Value Then
					Me._text = Value
					Me.Saved = False
				End If
			End Set
		End Property
		Public Overridable Property Note() As String
			Get
				Return Me._note
			End Get
			Set(ByVal Value As String)
				If Me._note <> Value Then
					Me._note = Value
					Me.Saved = False
				End If
			End Set
		End Property
#End Region

#Region " Methoden "
		Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
			GetUniqueText = prefixText
			' Without an owner collection the prefix comes back unchanged. This applies to an item
			' made by CountKeyObjectItemInvoke.CreateInstance or to one already disposed.
			If Me.OwnerCollection IsNot Nothing Then
				Dim collection As TCollection = Me.OwnerCollection
				GetUniqueText = collection.GetUniqueText(prefixText)
			End If
		End Function
		Public Overrides Sub Import(ByVal item As TItem)
			MyBase.Import(item)
			' The fields are written directly, not through the properties, so Saved keeps the
			' value the base Import just copied from the source.
			Me._text = item.Text
			Me._note = item.Note
		End Sub
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)
			' Reads the Text and Note values under the same names that AppendXml writes.
			Me._text = Utilitys.XmlTools.GetValue(parent, "Text")
			Me._note = Utilitys.XmlTools.GetValue(parent, "Note")
		End Sub
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)
			Utilitys.XmlTools.AppendValue(parent, "Text", Me._text)
			Utilitys.XmlTools.AppendValue(parent, "Note", Me._note)
		End Sub
#End Region

	End Class

End Namespace
