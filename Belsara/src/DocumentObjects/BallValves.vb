' Keyed collection of BallValve items for one tubing system. CreateItem builds each item bound to
' this collection, so items reach the page, the tubes and the image manager through its
' TubingSystem.
Imports System
Imports Belsara.SpgDocumentObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects
Imports Belsara.DocumentObjects


Namespace DocumentObjects
    <Serializable> Friend Class BallValves
        Inherits SpgDocumentCountKeyCollectionBase(Of BallValves, BallValve)

#Region "メンバー変数及びメソッド"

#Region "メンバー変数"

        ''' <summary>
        ''' Marked NonSerialized, so after binary deserialization this field is Nothing and
        ''' TubingSystem returns Nothing.
        ''' </summary>
        <NonSerialized()> _
        Private _ts As TubingSystem = Nothing

#End Region 'メンバー変数

#Region "コンストラクタ"

        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)

            MyBase.New(document)
            Me._objectType = ObjectTypeKeys.ヘッダー
            Me._ts = ts

        End Sub

#End Region 'コンストラクタ

#Region "メソッド"

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New BallValve(Me, key)
        End Function

#End Region 'メソッド

#End Region 'メンバー変数及びメソッド

#Region "プロパティー"

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

#End Region 'プロパティー

#Region "IXmlSerializable Interface"

#End Region 'IXmlSerializable Interface

    End Class


End Namespace
