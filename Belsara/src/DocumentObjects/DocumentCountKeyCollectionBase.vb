' Serves as the base for collections that belong to one Document and number their items with
' integer keys through the CountKey base. Items built on the matching item base read Document and
' Root through their owner collection, so this field is the only document link they share.
Namespace DocumentObjects

    '''<summary>CountKey検索可能なOwnerコレクション登録可能なコレクション基本クラス</summary>
    <Serializable()> Friend MustInherit Class DocumentCountKeyCollectionBase(Of TCollection As DocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As DocumentCountKeyObjectItemBase(Of TCollection, TItem))
        Inherits Belsara.BaseCollections.CountKeyCollectionBase(Of TCollection, TItem)

#Region "Initializeルーチン"
        Public Sub New(ByVal document As Document)
            Me.new(document, 1) 'Key値は1から
        End Sub
        Public Sub New(ByVal document As Document, ByVal startKey As Integer)
            MyBase.New(startKey)
            'Owner設定
            _document = document
        End Sub
#End Region

#Region "Disposeルーチン"
        '''<summary>Dispose</summary>
        Public Overrides Sub Dispose()
            ' The disposed flag makes a second Dispose call do nothing, so only the first call
            ' runs the base dispose and clears the link.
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
        ''' <summary>
        ''' Reads through _document, so it needs the link set by the constructor and not yet cleared
        ''' by Dispose.
        ''' </summary>
        ReadOnly Property Root() As Root
            Get
                Return _document.Root
            End Get
        End Property

    End Class
End Namespace
