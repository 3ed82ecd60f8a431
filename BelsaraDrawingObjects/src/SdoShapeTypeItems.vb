Option Explicit On
Option Strict On

''' <summary>
''' Builds a fixed table keyed by SdoShapeTypes that pairs each shape type with a Japanese display
''' name and an icon from the project resources. SdoShapeTypeItems fills the whole table in its
''' constructor, so an instance already holds every listed type, and CreateItem supplies the
''' SdoShapeTypeItem object for a key, bound to its owning collection. Each item carries only its
''' owner and key.
''' </summary>
<Serializable> _
Public Class SdoShapeTypeItem
	Inherits BaseCollections.DataFixedKeyObjectItemBase(Of SdoShapeTypeItems, SdoShapeTypes, SdoShapeTypeItem)
	'**************************************************************************************************
	'		初期化処理
	'**************************************************************************************************
	Public Sub New(ByVal ownerCollection As SdoShapeTypeItems, ByVal key As SdoShapeTypes)
		MyBase.New(ownerCollection, key)
	End Sub
End Class

<Serializable> _
Public Class SdoShapeTypeItems
	Inherits BaseCollections.DataFixedKeyCollectionBase(Of SdoShapeTypeItems, SdoShapeTypes, SdoShapeTypeItem)
	'**************************************************************************************************
	'		初期化処理
	'**************************************************************************************************
	Public Sub New()
		' Each call passes the key, the display name and the icon for one shape type.
		Add(SdoShapeTypes.線分, "線分", My.Resources.ShapeLine)
		Add(SdoShapeTypes.円弧, "円弧", My.Resources.ShapeArc)
		Add(SdoShapeTypes.スプライン, "スプライン", My.Resources.ShapeSpline)
		Add(SdoShapeTypes.ポリライン, "ポリライン", My.Resources.ShapePolyline)
		' The right-angle polyline uses the same icon as the plain polyline.
		Add(SdoShapeTypes.直角ポリライン, "直角ポリライン", My.Resources.ShapePolyline)
		Add(SdoShapeTypes.長方形, "長方形", My.Resources.ShapeRectangle)
		Add(SdoShapeTypes.円, "円", My.Resources.ShapeCircle)
		Add(SdoShapeTypes.楕円, "楕円", My.Resources.ShapeEllipse)
		Add(SdoShapeTypes.点, "点", My.Resources.ShapePoint)
		Add(SdoShapeTypes.図面基準点, "図面基準点", My.Resources.ShapeStartingPoint)
		Add(SdoShapeTypes.領域, "領域", My.Resources.ShapeRegion)
		Add(SdoShapeTypes.テキスト, "テキスト", My.Resources.ShapeText)
		Add(SdoShapeTypes.イメージ, "イメージ", My.Resources.ShapeImage)
		Add(SdoShapeTypes.グループ, "グループ", My.Resources.ShapeGroup)
	End Sub
	''' <summary>
	''' Declared As Object to match the base override; each item is tied to this collection and the
	''' requested key.
	''' </summary>
	Protected Overrides Function CreateItem(ByVal key As SdoShapeTypes) As Object
		Return New SdoShapeTypeItem(Me, key)
	End Function
End Class
