' Serves as the base for items of a DocumentDataCountKeyCollectionBase, with no state of its own
' beyond the base. Document and Root are looked up through OwnerCollection on each read.
Imports System.ComponentModel

Namespace DocumentObjects

    '''<summary>DataCountKey検索可能なOwnerコレクション登録可能なオブジェクト基本クラス</summary>
    <Serializable()> Friend MustInherit Class DocumentDataCountKeyObjectItemBase(Of TCollection As DocumentDataCountKeyCollectionBase(Of TCollection, TItem), _
                                                                                TItem As DocumentDataCountKeyObjectItemBase(Of TCollection, TItem))
        Inherits Belsara.BaseCollections.DataCountKeyObjectItemBase(Of TCollection, TItem)

        Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        ReadOnly Property Document() As Document
            Get
                Return OwnerCollection.Document
            End Get
        End Property

        ''' <summary>
        ''' Depends on the owner collection's document link, which that collection's Dispose clears.
        ''' </summary>
        ReadOnly Property Root() As Root
            Get
                Return OwnerCollection.Root
            End Get
        End Property

    End Class

End Namespace
