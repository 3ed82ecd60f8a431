' Serves as the base for document-owned collections whose items are found by a fixed key of a
' value type TKey rather than a counted integer. It keeps the owning Document in a NonSerialized
' field for its items, reads Root through it, and drops the link on Dispose.
Namespace DocumentObjects

    '''<summary>FixedKey検索可能なOwnerコレクション登録可能なコレクション基本クラス</summary>
    <Serializable()> Friend MustInherit Class DocumentFixedKeyCollectionBase(Of TCollection As DocumentFixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                                               TKey As Structure, _
                                                                               TItem As Belsara.BaseCollections.FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
        Inherits Belsara.BaseCollections.FixedKeyCollectionBase(Of TCollection, TKey, TItem)

#Region "Initializeルーチン"
        Public Sub New(ByVal document As Document)
            'Owner設定
            _document = document
        End Sub
#End Region

#Region "Disposeルーチン"
        '''<summary>Dispose</summary>
        Public Overrides Sub Dispose()
            ' Only the first call runs the base dispose and clears the link.
            If Not disposed Then
                MyBase.Dispose()
                _document = Nothing
            End If
        End Sub
#End Region

        '親プロパティ
        <NonSerialized()> Protected _document As Document = Nothing
        ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property
        ReadOnly Property Root() As Root
            Get
                Return _document.Root
            End Get
        End Property

    End Class
End Namespace
