' Extends the keyed collection with Integer keys handed out by a running counter. newKey is one
' more than the largest key added so far, or startKey when that is larger, so the parameterless
' Add() always picks a key above every existing one. Every add path raises the counter, Clear
' resets it, and Import copies it from the source.
Option Explicit On
Imports System.Xml

Namespace BaseCollections
	''' <summary>
	''' Stellt eine Basis für Onjektlisten mit Zählschlüssel bereit, die durch
	''' XML geladen und gespeichert werden kann.
	''' </summary>
	''' <typeparam name="TItem">Objekttyp für die Liste.</typeparam>
	<Serializable()> _
	Friend MustInherit Class CountKeyCollectionBase(Of TCollection As CountKeyCollectionBase(Of TCollection, TItem), TItem As CountKeyObjectItemBase(Of TCollection, TItem))
		Inherits FixedKeyCollectionBase(Of TCollection, Integer, TItem)

#Region " Variablen "
		Protected startKey As Integer = 0
		''' <summary>
		''' Next key for Add(). Removing an item never lowers it, so Add() does not hand out a
		''' removed key again until Clear.
		''' </summary>
		Protected newKey As Integer = 0
#End Region

#Region " Konstruktor "
		Public Sub New()
			Me.New(1)
		End Sub
		Public Sub New(ByVal startKey As Integer)
			MyBase.New()
			Me.startKey = startKey
			newKey = startKey
		End Sub
#End Region

#Region " Methoden "
		Public Overrides Sub Clear()
			MyBase.Clear()
			newKey = startKey
		End Sub

		Protected Overrides Sub Add(ByVal item As TItem)
			MyBase.Add(item)
			' LoadXml in the base class also reaches this override, so loaded keys move the
			' counter too. Example: with newKey 2, adding key 10 sets it to 11, and a later key 5
			' leaves it at 11.
			If item.Key >= newKey Then
				newKey = item.Key + 1
			End If
		End Sub
		Public Overloads Function Add() As TItem
			Return Add(newKey)
		End Function
		Public Overloads Overrides Function Add(ByVal key As Integer) As TItem
			Return Add(key, CType(Nothing, Drawing.Image))
		End Function
		Public Overloads Overrides Function Add(ByVal key As Integer, ByVal image As Drawing.Image) As TItem
			Add = MyBase.Add(key, image)
			If key >= newKey Then
				newKey = key + 1
			End If
		End Function

		Public Overrides Sub Import(ByVal collection As TCollection)
			MyBase.Import(collection)
			' Runs after MyBase.Import, whose Clear and Adds have already changed the counter, so
			' the source's values overwrite them.
			startKey = collection.startKey
			newKey = collection.newKey
		End Sub
#End Region

	End Class

End Namespace
