' Serves as the base for document-owned collections built on the DataCountKey base. Like the
' CountKey variant, it stores the owning Document in a NonSerialized field, exposes it and its
' Root to the items, and clears the link in Dispose.
Namespace DocumentObjects

    '''<summary>DataCountKey検索可能なOwnerコレクション登録可能なコレクション基本クラス</summary>
    <Serializable()> Friend MustInherit Class DocumentDataCountKeyCollectionBase(Of TCollection As DocumentDataCountKeyCollectionBase(Of TCollection, TItem), _
                                                                                   TItem As DocumentDataCountKeyObjectItemBase(Of TCollection, TItem))
        Inherits Belsara.BaseCollections.DataCountKeyCollectionBase(Of TCollection, TItem)

#Region "Initializeルーチン"
        ''' <summary>
        ''' Unlike the CountKey variant there is no start key; the base is built with its default
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal document As Document)
            'Owner設定
            _document = document
        End Sub

#End Region

#Region "Disposeルーチン"
        '''<summary>Dispose</summary>
        Public Overrides Sub Dispose()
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
