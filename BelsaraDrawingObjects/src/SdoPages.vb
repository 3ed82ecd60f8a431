' Keeps the document's pages and tracks which one is active. Assigning ActiveItem activates the
' new page, clears the old page's focus flag and raises ActiveItemChanged, with a flag that blocks
' nested assignments. Remove, Clear and Import each adjust the active page so it never points at a
' page outside the collection. Saved combines the saved state of every page's undo buffers.
Imports System.Drawing
Imports System.Drawing.Imaging.MetafileHeader
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

<Serializable()> _
Public Class SdoPages
	Inherits Belsara.DrawingObjects.BaseCollections.DataCountKeyCollectionBase(Of SdoPages, SdoPage)

	''' <summary>
	''' ActiveItemKey returns this value when no page is active.
	''' </summary>
	Public Const NoneKey As Integer = -1

	<NonSerialized()> _
	Protected _root As SdoRoot
	<NonSerialized()> _
	Protected _activeItem As SdoPage
	''' <summary>
	''' Set while the setter runs, so an assignment made from Activate or from an ActiveItemChanged
	''' handler is ignored rather than recursing.
	''' </summary>
	Protected _activeItemChanging As Boolean = False
	Protected _syncViewLocation As Boolean = False


	Public Sub New(ByRef root As SdoRoot)
		MyBase.New()
		Me._root = root
	End Sub

#Region " Dispose "
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If Not Me._disposed Then
			Me._activeItem = Nothing
			Me._root = Nothing
			MyBase.Dispose(disposing)
		End If
	End Sub
#End Region

	Protected Overrides Function CreateItem(ByVal key As Integer) As Object
		Return New SdoPage(Me, key)
	End Function

	Public ReadOnly Property Root() As SdoRoot
		Get
			Return Me._root
		End Get
	End Property

	Public Overrides Sub Clear()
		Me.ActiveItem = Nothing
		MyBase.Clear()
	End Sub

	Public Overrides Sub Remove(ByVal item As SdoPage)
		' The active page is switched before the base removal, to the first other page that has an
		' OwnerContainer; if there is none, ActiveItem becomes Nothing.
		If item Is Me._activeItem Then

			' ビューがあるものに対象を移す
			Dim activeViewItem As SdoPage = Nothing
			For Each item2 As SdoPage In Me
				If item2 IsNot item Then
					If item2.OwnerContainer IsNot Nothing Then
						activeViewItem = item2
						Exit For
					End If
				End If
			Next
			Me.ActiveItem = activeViewItem
		End If
		MyBase.Remove(item)
	End Sub

	''' <summary>
	''' インポートする。
	''' </summary>
	Public Overrides Sub Import(ByVal collection As SdoPages)
		MyBase.Import(collection)

		' After import the old active page may be gone, so the first page becomes active, or
		' Nothing when the collection is empty.
		If Not Me.Contains(Me._activeItem) Then
			If Me.Count > 0 Then
				Me.ActiveItem = Me._items(0)
			Else
				Me.ActiveItem = Nothing
			End If
		End If

	End Sub

	''' <summary>アクティブアイテム</summary>
	Public Overridable Property ActiveItem() As SdoPage
		Get
			Return Me._activeItem
		End Get
		Set(ByVal value As SdoPage)
			If value Is Me._activeItem OrElse Me._activeItemChanging Then Exit Property

			Me._activeItemChanging = True

			If value IsNot Nothing Then
				value.Activate()
			End If

			If Me._activeItem IsNot Nothing Then
				Me._activeItem.WindowPictureBoxFocus = False
			End If
			Me._activeItem = value
			Dim args As New EventArgs
			RaiseEvent ActiveItemChanged(Me, args)

			Me._activeItemChanging = False
		End Set
	End Property

	Public Overridable ReadOnly Property ActiveItemKey() As Integer
		Get
			If Me._activeItem Is Nothing Then
				Return NoneKey
			Else
				Return Me._activeItem.Key
			End If
		End Get
	End Property

	Public Sub RefreshEnvironmentColors()
		For Each item As SdoPage In Me._items
			item.RefreshEnvironmentColors()
		Next
	End Sub

	''' <summary>保存しているかどうか</summary>
	Public Overrides Property Saved() As Boolean
		Get
			' True only when every page's undo buffers report saved; an empty collection yields
			' True.
			Dim isSaved As Boolean = True
			For Each item As SdoPage In Me
				isSaved = (isSaved And item.UndoBuffers.Saved)
			Next
			Return isSaved
		End Get
		Set(ByVal value As Boolean)
			For Each item As SdoPage In Me
				item.UndoBuffers.Saved = value
			Next
		End Set
	End Property

	''' <summary>他ページにも同じ座標を表示するか</summary>
	Public Property SyncViewLocation() As Boolean
		Get
			Return Me._syncViewLocation
		End Get
		Set(ByVal value As Boolean)
			Me._syncViewLocation = value
		End Set
	End Property

	Public Event ActiveItemChanged(ByVal sender As Object, ByVal e As EventArgs)

End Class
