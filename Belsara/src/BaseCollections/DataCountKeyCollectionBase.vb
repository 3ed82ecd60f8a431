' Adds a text label to count-keyed collections: items can be added by text with an automatic key,
' found by their text, and given unique labels derived from a prefix.
Option Explicit On

Namespace BaseCollections
	''' <summary>
	''' Beschreibt eine Liste von Dateneinträge nach dem Zählschlüssel.
	''' </summary>
	''' <typeparam name="TItem">Objekttyp für die Liste.</typeparam>
	<Serializable()> _
		Friend MustInherit Class DataCountKeyCollectionBase(Of TCollection As DataCountKeyCollectionBase(Of TCollection, TItem), TItem As DataCountKeyObjectItemBase(Of TCollection, TItem))
		Inherits CountKeyCollectionBase(Of TCollection, TItem)

#Region " Konstruktor "
		Protected Sub New()
			MyBase.New()
		End Sub
#End Region

#Region " Methoden "
		Public Overridable Overloads Function Add(ByVal text As String) As TItem
			' newKey is the counter kept by CountKeyCollectionBase.
			Return Add(Me.newKey, text)
		End Function
		Public Overridable Overloads Function Add(ByVal key As Integer, ByVal text As String) As TItem
			Return Add(key, text, Nothing)
		End Function
		Public Overridable Overloads Function Add(ByVal key As Integer, ByVal text As String, ByVal image As Drawing.Image) As TItem
			' The Changed event fires inside MyBase.Add before Text is set, so handlers see the
			' item with empty text. Setting Text afterwards marks the item unsaved.
			Add = MyBase.Add(key, image)
			Add.Text = text
		End Function

		Public Overridable Overloads Function ItemOfText(ByVal text As String) As TItem
			Dim temp As TItem
			ItemOfText = Nothing
			' Linear scan in list order. The first match wins when several items share the text,
			' and Nothing is returned when none has it.
			For Each temp In Me
				If temp.Text = text Then
					ItemOfText = temp
					Exit For
				End If
			Next
		End Function
		Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
			GetUniqueText = prefixText
			' Returns prefixText unchanged when no item has it. Otherwise it feeds the text
			' through NumberIncrement until no item carries the result.
			Do While ItemOfText(GetUniqueText) IsNot Nothing
				GetUniqueText = Utilitys.TextTools.NumberIncrement(GetUniqueText)
			Loop
		End Function
#End Region

	End Class

End Namespace
