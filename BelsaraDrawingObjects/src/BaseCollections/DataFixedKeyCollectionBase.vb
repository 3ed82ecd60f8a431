' Text-bearing fixed-key collection for any value-type key. The Add overloads let the base create
' and add the item and then set its Text. ItemOfText finds the first item in collection order with
' a given text. GetUniqueText passes a prefix through NumberIncrement until no item uses it.
Option Strict On
Option Explicit On

Namespace BaseCollections

	<Serializable()> _
	Public MustInherit Class DataFixedKeyCollectionBase(Of TCollection As DataFixedKeyCollectionBase(Of TCollection, TKey, TItem), TKey As Structure, TItem As DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
		Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

#Region " Declarations "

#End Region

#Region " New/Dispose "

		Protected Sub New()
			MyBase.New()
		End Sub

#End Region

#Region " Methods "

		Public Overridable Overloads Function Add(key As TKey, text As String) As TItem
			Dim ret As TItem

			' Changed is raised inside the base Add, before Text is assigned.
			ret = MyBase.Add(key)
			ret.Text = text
			Return ret
		End Function

		Public Overridable Overloads Function Add(key As TKey, text As String, image As Image) As TItem
			Dim ret As TItem

			ret = MyBase.Add(key, image)
			ret.Text = text
			Return ret
		End Function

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

End Namespace
