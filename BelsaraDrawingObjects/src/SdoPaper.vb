' Holds one paper size in portrait width and height, labelled in millimetres, and hands out an
' orientation-adjusted size and a display label.
Imports System.Drawing

''' <summary>
''' 用紙
''' </summary>
Public Class SdoPaper
	Inherits Belsara.DrawingObjects.BaseCollections.DataFixedKeyObjectItemBase(Of SdoPapers, SdoPaperKeys, SdoPaper)

	''' <summary>用紙方向 更新するたびに変わる</summary>
	Protected _orientation As SdoPaperOrientations
	''' <summary>用紙サイズ 更新するたびに変わる</summary>
	Protected _size As Size

	Public Sub New(ByVal ownerCollection As SdoPapers, ByVal key As SdoPaperKeys)
		MyBase.New(ownerCollection, key)
	End Sub

#Region " 公開 "
	Public Function GetSize(ByVal orientation As SdoPaperOrientations) As Size
		' Any orientation other than Portrait swaps the sides: a stored 210 × 297 comes back as
		' 297 × 210.
		If orientation <> SdoPaperOrientations.Portrait Then
			Return New Size(_size.Height, _size.Width)
		End If
		Return _size
	End Function
	Public Sub SetSize(ByVal orientation As SdoPaperOrientations, ByVal size As Size)
		' The orientation is stored, but GetSize uses its argument, and Width and Height always
		' return the stored portrait size.
		_orientation = orientation
		_size = size
	End Sub
	Public Function GetViewText(ByVal size As Size) As String
		' For A4 with the size 210 × 297 this gives "A4 (210mm × 297mm)", using the item's own
		' text.
		Return _text & " (" & size.Width & "mm × " & size.Height & "mm)"
	End Function
#End Region

#Region " プロパティ "
	''' <summary>用紙方向=縦用紙方向での用紙サイズ幅</summary>
	Public ReadOnly Property Width() As Integer
		Get
			Return _size.Width
		End Get
	End Property
	''' <summary>用紙方向=縦用紙方向での用紙サイズ高さ</summary>
	Public ReadOnly Property Height() As Integer
		Get
			Return _size.Height
		End Get
	End Property
#End Region

End Class
