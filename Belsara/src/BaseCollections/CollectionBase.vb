' Declares a Friend collection event delegate and a key enum whose only member is None (0).
Namespace BaseCollections
    Friend Delegate Sub CollectionBaseEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Enum ObjectItemKey
        None
    End Enum

End Namespace
