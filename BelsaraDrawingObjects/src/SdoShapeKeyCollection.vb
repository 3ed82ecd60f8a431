' Keeps a duplicate-free list of SdoShapeKeys in insertion order, mirrors every member in a
' dictionary for membership tests, and reads and writes itself as XML child elements. The list and
' the dictionary stay matched only while changes go through the shadowing members here. Calls made
' through a List(Of SdoShapeKeys) reference reach the base methods instead.
Option Explicit On

Imports System.Collections.Generic
Imports System.Xml


<System.Serializable()> _
Public Class SdoShapeKeyCollection : Inherits List(Of SdoShapeKeys)

    ''' <summary>
    ''' Only the keys are used; each value is stored as Nothing.
    ''' </summary>
    Protected keys As Dictionary(Of SdoShapeKeys, String)

    Public Sub New()
        MyBase.New()
        keys = New Dictionary(Of SdoShapeKeys, String)
    End Sub

    Public Shadows Function Contains(ByVal key As SdoShapeKeys) As Boolean
        Contains = keys.ContainsKey(key)
    End Function

    Public Shadows Sub Clear()
        MyBase.Clear()
        keys.Clear()
    End Sub

    Public Shadows Sub Add(ByVal key As SdoShapeKeys)
        ' A key already present is ignored.
        If keys.ContainsKey(key) = False Then
            MyBase.Add(key)
            keys.Add(key, Nothing)
        End If
    End Sub

    Public Shadows Sub AddRange(ByVal collection As IEnumerable(Of SdoShapeKeys))
        For Each key As SdoShapeKeys In collection
            Me.Add(key)
        Next
    End Sub

    Public Shadows Sub Remove(ByVal key As SdoShapeKeys)
        MyBase.Remove(key)
        keys.Remove(key)
    End Sub

    Public Shadows Sub RemoveAt(ByVal index As Integer)
        ' The key is read before removal, since afterwards the index no longer points at it.
        Dim key As SdoShapeKeys = Me(index)
        MyBase.RemoveAt(index)
        keys.Remove(key)
    End Sub

    <Obsolete("使用不可", True)> _
    Public Shadows Sub RemoveAll(ByVal match As Predicate(Of SdoShapeKeys))
    End Sub

    Public Overridable Sub Import(ByVal collection As SdoShapeKeyCollection)
        ' Clearing first makes the result a copy of the given collection's keys, in its order,
        ' with duplicates dropped.
        Me.Clear()
        For Each key As SdoShapeKeys In collection
            Me.Add(key)
        Next
    End Sub

    Public Overridable Sub LoadXml(ByVal parent As XmlElement)
        Me.Clear()
        Dim element As XmlNode
        Dim key As SdoShapeKeys
        ' Only element children are read; any other node type is skipped.
        For Each element In parent.ChildNodes
            If Not TypeOf element Is XmlElement Then Continue For
            key = Utilitys.XmlTools.GetAttributeValueInteger(element, "Key")
            Me.Add(key)
        Next
    End Sub

    Public Overridable Sub AppendXml(ByVal parent As XmlElement)
        Dim element As XmlElement
        Dim key As SdoShapeKeys
        For Each key In Me
            ' Writes one Item element per key, holding its integer value, which LoadXml reads
            ' back; existing children of parent stay.
            element = Utilitys.XmlTools.AppendElement(parent, "Item")
            Utilitys.XmlTools.AppendAttribute(element, "Key", CInt(key).ToString)
        Next
    End Sub

End Class
