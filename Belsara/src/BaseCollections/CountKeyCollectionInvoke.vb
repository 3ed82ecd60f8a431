' Wraps a collection object whose generic type is not known at compile time and reaches its
' members by name through Type.InvokeMember, using the type captured in the constructor. Contains,
' Item, Add and Remove each forward one call with the key as argument and hand back the member's
' result, typed as Object where the wrapper declares Object.
Option Explicit On
Imports System.Reflection

Namespace BaseCollections

    ''' <summary>
    ''' Beschreibt einen Invoke Wrapper zum Erstellen und Abrufen von Objekten 
    ''' von vorhandenen CountKeyCollectionBase Objekten.
    ''' </summary>
    Friend Class CountKeyCollectionInvoke

#Region " Konstruktor "
        Public Sub New(ByVal collection As Object)
            MyBase.New()
            Me.collection = collection
            Me.collectionType = collection.GetType
        End Sub
#End Region

#Region " Variablen "
        Private collection As Object = Nothing
        Private collectionType As Type = Nothing
#End Region

#Region " Eigenschaften "
        Public ReadOnly Property ItemType() As Type
            Get
                ' Reads the collection's ItemType property, which FixedKeyCollectionBase answers
                ' with GetType(TItem). The result can be passed to
                ' CountKeyObjectItemInvoke.CreateInstance.
                Return collectionType.InvokeMember("ItemType", BindingFlags.GetProperty, Nothing, collection, Nothing)
            End Get
        End Property
#End Region

#Region " Methoden "
        Public Function Contains(ByVal key As Integer) As Boolean
            Return collectionType.InvokeMember("Contains", BindingFlags.InvokeMethod, Nothing, collection, New Object() {key})
        End Function
        Default Public ReadOnly Property Item(ByVal key As Integer) As Object
            Get
                ' Reads the default Item property with the key as index. On FixedKeyCollectionBase
                ' a missing key throws KeyNotFoundException from the dictionary, which reflection
                ' wraps in a TargetInvocationException.
                Return collectionType.InvokeMember("Item", BindingFlags.GetProperty, Nothing, collection, New Object() {key})
            End Get
        End Property
        Public Function Add() As Object
            ' With no arguments this binds the parameterless Add overload, which on
            ' CountKeyCollectionBase uses the running key counter.
            Return collectionType.InvokeMember("Add", BindingFlags.InvokeMethod, Nothing, collection, Nothing)
        End Function
        Public Sub Remove(ByVal key As Integer)
            collectionType.InvokeMember("Remove", BindingFlags.InvokeMethod, Nothing, collection, New Object() {key})
        End Sub
#End Region

    End Class

End Namespace
