' Serves as the base for items held in a DocumentCountKeyCollectionBase. The item keeps no
' document reference of its own; Document and Root are read through OwnerCollection each time, so
' they follow whatever that collection holds.
Imports System.ComponentModel

Namespace DocumentObjects

    '''<summary>CountKey検索可能なOwnerコレクション登録可能なオブジェクト基本クラス</summary>
    <Serializable()> Friend MustInherit Class DocumentCountKeyObjectItemBase(Of TCollection As DocumentCountKeyCollectionBase(Of TCollection, TItem), _
                                                                                TItem As DocumentCountKeyObjectItemBase(Of TCollection, TItem))
        Inherits Belsara.BaseCollections.CountKeyObjectItemBase(Of TCollection, TItem)


#Region " Public Constractors and Destractors "

        ''' <summary>
        ''' Both values go straight to the CountKey base; this class adds no state of its own.
        ''' </summary>
        Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

#End Region ' Public Constractors and Destractors

#Region " Public Properties "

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
#End Region ' Public Properties

    End Class

End Namespace
