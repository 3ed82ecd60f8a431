Namespace BaseCollections

    ''' <summary>
    ''' コレクションのイベントハンドラー
    ''' </summary>
    ''' <remarks></remarks>
    Public Delegate Sub CollectionBaseEventHandler(sender As Object, e As EventArgs)

End Namespace
