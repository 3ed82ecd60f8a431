' Adds a text label to collections with a caller-chosen structure key: items are added with key
' and text, found by their text, and given unique labels derived from a prefix. Unlike the
' count-keyed variant there is no key counter, so every Add needs an explicit key.
Option Explicit On

Namespace BaseCollections

	''' <summary>
	''' Beschreibt eine Liste von Dateneinträgen nach dem angegebenen Schlüsseltyp.
	''' </summary>
	<Serializable()> _
		Friend MustInherit Class DataFixedKeyCollectionBase(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

#Region " Konstruktor "
		Protected Sub New()
			MyBase.New()
		End Sub
#End Region

#Region " Methoden "
		Public Overridable Overloads Function Add(ByVal key As TKey, ByVal text As String) As TItem
			Return Add(key, text, Nothing)
		End Function
		Public Overridable Overloads Function Add(ByVal key As TKey, ByVal text As String, ByVal image As Drawing.Image) As TItem
			' Changed fires inside MyBase.Add before Text is assigned. A key that is already
			' present makes the dictionary throw before the item enters the list.
			Add = MyBase.Add(key, image)
			Add.Text = text
		End Function

		Public Overridable Overloads Function ItemOfText(ByVal text As String) As TItem
			Dim temp As TItem
			ItemOfText = Nothing
			' The first match in list order wins, and Nothing is returned when no item has the
			' text.
			For Each temp In Me
				If temp.Text = text Then
					ItemOfText = temp
					Exit For
				End If
			Next
		End Function
		Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
			GetUniqueText = prefixText
			' Returns prefixText itself when no item uses it. Otherwise it keeps applying
			' NumberIncrement until the text is free.
			Do While ItemOfText(GetUniqueText) IsNot Nothing
				GetUniqueText = Utilitys.TextTools.NumberIncrement(GetUniqueText)
			Loop
		End Function
#End Region

	End Class

End Namespace
