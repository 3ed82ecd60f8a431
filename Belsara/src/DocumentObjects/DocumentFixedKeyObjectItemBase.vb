' Serves as the base for items of a DocumentFixedKeyCollectionBase, keyed by a TKey value instead
' of an integer. Document and Root are fetched through OwnerCollection on each read, so an item
' follows its collection's document link.
Namespace DocumentObjects

    '''<summary>FixedKey検索可能なOwnerコレクション登録可能なオブジェクト基本クラス</summary>
    <Serializable()> Friend MustInherit Class DocumentFixedKeyObjectItemBase(Of TCollection As DocumentFixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                                               TKey As Structure, _
                                                                               TItem As DocumentFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
        Inherits Belsara.BaseCollections.FixedKeyObjectItemBase(Of TCollection, TKey, TItem)

        ''' <summary>
        ''' The key is handed to the base as given; no range check is made here.
        ''' </summary>
        Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
            MyBase.New(ownerCollection, key)
        End Sub

        ReadOnly Property Document() As Document
            Get
                Return OwnerCollection.Document
            End Get
        End Property

        ReadOnly Property Root() As Root
            Get
                Return OwnerCollection.Root
            End Get
        End Property

    End Class

End Namespace
