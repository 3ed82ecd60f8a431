' Reflection wrapper for a single item object of unknown generic type: it can construct new items
' and read or call their key, position and import members by name.
Option Explicit On
Imports System.Reflection

Namespace BaseCollections

	''' <summary>
	''' Beschreibt einen Invoke Wrapper zum Erstellen und Abrufen von Objekten 
	''' von vorhandenen CountKeyObjectItemBase Objekten.
	''' </summary>
	Friend Class CountKeyObjectItemInvoke

#Region " Konstruktor "
		Public Sub New(ByVal item As Object)
			MyBase.New()
			Me._item = item
			Me.itemType = item.GetType
		End Sub
#End Region

#Region " Create "
		Public Shared Function CreateInstance(ByVal itemType As Type, ByVal key As Integer) As Object
            ' Calls the (owner, key) constructor with Nothing as owner, so the new item belongs to
            ' no collection: its IndexOf reads 0 and SetIndex does nothing.
            Return itemType.InvokeMember(Nothing, BindingFlags.CreateInstance, Nothing, Nothing, New Object() {Nothing, key})
		End Function
#End Region

#Region " Variablen "
		Private _item As Object = Nothing
		Private itemType As Type = Nothing
#End Region

#Region " Eigenschaften "
		Public ReadOnly Property Item() As Object
			Get
				Return _item
			End Get
		End Property

		Public ReadOnly Property Key() As Integer
			Get
				Return itemType.InvokeMember("Key", BindingFlags.GetProperty, Nothing, _item, Nothing)
			End Get
		End Property
		Public ReadOnly Property IndexOf() As Integer
			Get
				' 0 when the item has no owner collection, otherwise its position in the owner's
				' list.
				Return itemType.InvokeMember("IndexOf", BindingFlags.GetProperty, Nothing, _item, Nothing)
			End Get
		End Property
#End Region

#Region " Methoden "
		Public Sub SetIndex(ByVal index As Integer)
			itemType.InvokeMember("SetIndex", BindingFlags.InvokeMethod, Nothing, _item, New Object() {index})
		End Sub
		Public Sub Import(ByVal item As Object)
			' The argument must be an item of the same concrete type, since the wrapped Import
			' takes TItem.
			itemType.InvokeMember("Import", BindingFlags.InvokeMethod, Nothing, _item, New Object() {item})
		End Sub
#End Region

	End Class

End Namespace
