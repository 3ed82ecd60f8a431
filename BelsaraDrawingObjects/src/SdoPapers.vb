' Builds the fixed list of paper sizes: A1 to A4 in portrait millimetres, plus a user-defined
' entry created with an empty size.
Imports System.Drawing

''' <summary>
''' 用紙
''' </summary>
Public Class SdoPapers
	Inherits Belsara.DrawingObjects.BaseCollections.DataFixedKeyCollectionBase(Of SdoPapers, SdoPaperKeys, SdoPaper)

	Public Sub New()
		MyBase.New()
		Add(SdoPaperKeys.A1, "A1", SdoPaperOrientations.Portrait, New Size(594, 841))
		Add(SdoPaperKeys.A2, "A2", SdoPaperOrientations.Portrait, New Size(420, 594))
		Add(SdoPaperKeys.A3, "A3", SdoPaperOrientations.Portrait, New Size(297, 420))
		Add(SdoPaperKeys.A4, "A4", SdoPaperOrientations.Portrait, New Size(210, 297))
		' The user-defined entry starts as 0 × 0 until SetSize is called on it.
		Add(SdoPaperKeys.Original, "ユーザー定義", SdoPaperOrientations.Portrait, New Size)
	End Sub
	''' <summary>
	''' 追加直後は存在しない値で作成する
	''' </summary>
	Protected Overrides Function CreateItem(ByVal key As SdoPaperKeys) As Object
		Return New SdoPaper(Me, key)
	End Function

	Public Overloads Overridable Function Add( _
						ByVal key As SdoPaperKeys, _
						ByVal text As String, _
						ByVal orientation As SdoPaperOrientations, _
						ByVal size As Size _
						) As SdoPaper
		Dim item As SdoPaper

		' The base Add creates the item through CreateItem with no size, so SetSize must follow to
		' fill in orientation and size.
		item = Add(key, text)
		item.SetSize(orientation, size)

		Return item
	End Function
End Class
