' RelationItem wraps one document object together with a key from its ObjectRelationManager and
' two dictionaries of linked items, one inside and one outside. The manager hands out keys from a
' pool of 500 bits, registers items through Add, and on Remove first drops the removed key from
' every other item's links before freeing its bit. Each RelationItem reserves its key in the
' constructor; Add is the path that reserves a key and also registers the item, so only keys
' listed in Items can be freed again by Remove.
Option Explicit On
Imports System.Drawing
Imports System.Collections.Generic
Imports Talvato
Imports Belsara.Utilitys
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports System.Collections

Friend Class RelationItem

#Region "Enum"
	''' <summary>
	''' LinkClear and LinkRemove treat Both as both sides; LinkAdd treats any value other than
	''' InSide, Both included, as OutSide.
	''' </summary>
	Public Enum RelationInOutKeys
		Both
		InSide
		OutSide
	End Enum
#End Region

#Region "メンバ変数"
	Private _manager As ObjectRelationManager = Nothing
	Private _key As Integer = 0
	Private _inItems As Dictionary(Of Integer, RelationItem)
	Private _outItems As Dictionary(Of Integer, RelationItem)
	Private _objectKey As SpgGlobalModule.ObjectTypeKeys = SpgGlobalModule.ObjectTypeKeys.None
	Private _object As Object = Nothing
	Private _point() As SdoPoint
#End Region

#Region "イニシャライズサブルーチン群"
	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="manager">管理オブジェクト</param>
	''' <param name="obj">リンク設定するオブジェクト</param>
	Public Sub New( _
				ByVal manager As ObjectRelationManager, _
				ByVal obj As Object _
				)
		MyBase.New()

		_manager = manager

		' Reserved at construction time; throws InvalidOperationException when all pool bits are
		' taken.
		_key = _manager.GenerateFreeKey

		_inItems = New Dictionary(Of Integer, RelationItem)
		_outItems = New Dictionary(Of Integer, RelationItem)

		_object = obj

		_objectKey = SpgGlobalModule.GetObjectType(obj)

		' Only tubes fill _point, with the first two vertices of their shape, so the shape needs
		' at least two; for every other type _point stays Nothing.
		Select Case _objectKey
			Case SpgGlobalModule.ObjectTypeKeys.配管
				Dim tube As Belsara.DocumentObjects.Tube = DirectCast(_object, Belsara.DocumentObjects.Tube)
				ReDim Preserve _point(1)
				_point(0) = tube.Shape.Vertexes(0)
				_point(1) = tube.Shape.Vertexes(1)

			Case SpgGlobalModule.ObjectTypeKeys.室外機
				Dim shp As SdoShape = DirectCast(_object, Belsara.DocumentObjects.OutdoorUnit).Shape
			Case SpgGlobalModule.ObjectTypeKeys.室内機
				Dim shp As SdoShape = DirectCast(_object, Belsara.DocumentObjects.IndoorUnit).Shape
			Case SpgGlobalModule.ObjectTypeKeys.分岐菅
				Dim shp As SdoShape = DirectCast(_object, Belsara.DocumentObjects.Branch).Shape
			Case SpgGlobalModule.ObjectTypeKeys.ヘッダー
				Dim shp As SdoShape = DirectCast(_object, Belsara.DocumentObjects.HeaderJoint).Shape
		End Select

	End Sub
#End Region

#Region "プロパティー"
	Public ReadOnly Property Key() As Integer
		Get
			Return Me._key
		End Get
	End Property

	Public ReadOnly Property LinkedObject() As Object
		Get
			Return Me._object
		End Get
	End Property

	Public ReadOnly Property LinkedObjectType() As SpgGlobalModule.ObjectTypeKeys
		Get
			Return Me._objectKey
		End Get
	End Property

	Public Sub LinkClear(Optional ByVal inout As RelationInOutKeys = RelationInOutKeys.Both)
		If inout = RelationInOutKeys.Both Or inout = RelationInOutKeys.InSide Then
			Me._inItems.Clear()
		End If
		If inout = RelationInOutKeys.Both Or inout = RelationInOutKeys.OutSide Then
			Me._outItems.Clear()
		End If
	End Sub

	''' <summary>
	''' Dictionary.Add throws ArgumentException if the same key is linked twice on one side.
	''' </summary>
	Public Sub LinkAdd(ByVal inout As RelationInOutKeys, ByVal item As RelationItem)
		If inout = RelationInOutKeys.InSide Then
			Me._inItems.Add(item.Key, item)
		Else
			Me._outItems.Add(item.Key, item)
		End If
	End Sub

	''' <summary>
	''' Keys that are not present are ignored, so removing a key twice does nothing.
	''' </summary>
	Public Sub LinkRemove(ByVal inout As RelationInOutKeys, ByVal key As Integer)
		If inout = RelationInOutKeys.Both Or inout = RelationInOutKeys.InSide Then
			If Me._inItems.ContainsKey(key) = True Then
				Me._inItems.Remove(key)
			End If
		End If
		If inout = RelationInOutKeys.Both Or inout = RelationInOutKeys.OutSide Then
			If Me._outItems.ContainsKey(key) = True Then
				Me._outItems.Remove(key)
			End If
		End If
	End Sub
#End Region
End Class

Friend Class ObjectRelationManager

#Region "メンバ変数"
	''' <summary>
	''' Size of the key pool, so keys run from 0 to 499.
	''' </summary>
	Private _maxKeyBits As Integer = 500
	Private _root As Root = Nothing
	Private _doc As Belsara.DocumentObjects.Document = Nothing
	Private _ts As Belsara.DocumentObjects.TubingSystem = Nothing
	Private _bitArray As BitArray = Nothing
	Private _items As Dictionary(Of Integer, RelationItem)
#End Region

#Region "イニシャライズサブルーチン群"
	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="root">管理オブジェクト</param>
	''' <param name="ts">管轄配管システム</param>
	Public Sub New(
				ByVal root As Root, _
				ByVal ts As Belsara.DocumentObjects.TubingSystem)
		MyBase.New()

		Me._root = root
		' The document is read from the root once, when the manager is built.
		Me._doc = Me._root.ActiveDocument
		Me._ts = ts
		Me._bitArray = New BitArray(Me._maxKeyBits, False)
		Me._items = New Dictionary(Of Integer, RelationItem)
	End Sub
#End Region

#Region "その他サブルーチン群"
	''' <summary>
	''' 新規キー発行（キープールの中で一番若い空いているキー番号を
	''' 取得します）
	''' </summary>
	''' <returns>キー番号（キーがいっぱいのときは InvalidOperationException）</returns>
	Public Function GenerateFreeKey() As Integer
		' Returns the lowest free index and marks it as used. For example, with bits 0 and 1 set,
		' the call returns 2; after Remove(0), the next call returns 0 again.
		For i As Integer = 0 To Me._bitArray.Length - 1
			If Me._bitArray(i) = False Then
				Me._bitArray(i) = True
				Return i
			End If
		Next i
		Throw New InvalidOperationException("空いているキーがありません。")
	End Function

	''' <summary>
	''' 新規リアオブジェクト登録 
	''' </summary>
	''' <param name="obj">登録するオブジェクト</param>
	''' <returns>登録済みのRelationItem</returns>
	Public Function Add(ByVal obj As Object) As RelationItem
		Dim oRelationItem As New RelationItem(Me, obj)
		Me._items.Add(oRelationItem.Key, oRelationItem)
		Return oRelationItem
	End Function

	''' <summary>
	''' リアオブジェクト削除 
	''' </summary>
	''' <param name="key">削除するオブジェクトのキー</param>
	Public Sub Remove(ByVal key As Integer)
		' Only the inner link dictionaries change while this loop runs, so enumerating _items
		' stays valid.
		For Each oKvp As KeyValuePair(Of Integer, RelationItem) In Me._items
			If oKvp.Key <> key Then
				oKvp.Value.LinkRemove(RelationItem.RelationInOutKeys.Both, key)
			End If
		Next
		' The bit is freed only for a registered key, but links to an unknown key have already
		' been removed from the other items above.
		If Me._items.Remove(key) Then
			Me._bitArray(key) = False
		End If
	End Sub

	''' <summary>
	''' 登録済みのリアオブジェクト一覧
	''' </summary>
	Public ReadOnly Property Items() As Dictionary(Of Integer, RelationItem)
		Get
			' Returns the live dictionary; entries added to it directly do not reserve a key bit.
			Return Me._items
		End Get
	End Property

	''' <summary>
	''' クリア 
	''' </summary>
	Public Sub Clear()
		' Resets the whole pool. RelationItems still held elsewhere keep their old keys and links,
		' which new items can now be given again.
		Me._items.Clear()
		Me._bitArray.SetAll(False)
	End Sub
#End Region

End Class
