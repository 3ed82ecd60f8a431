' Abstract generic base for master-data collections keyed by a value type; it only forwards
' construction to FixedKeyCollectionBase.
Imports Belsara.BaseCollections

Namespace FixedDataObjects
    ''' <summary>
    ''' TCollection must be the deriving collection class itself, and TItem an item built on the
    ''' same three type arguments.
    ''' </summary>
    Friend MustInherit Class MasterDataFixedKeyCollectionBase(Of TCollection As MasterDataFixedKeyCollectionBase(Of TCollection, TKey, TItem),
                                                                 TKey As Structure, TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
        Inherits FixedKeyCollectionBase(Of TCollection, TKey, TItem)

        Sub New()
            MyBase.New()
        End Sub
    End Class
End Namespace
