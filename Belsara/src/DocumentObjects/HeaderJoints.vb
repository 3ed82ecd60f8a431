Imports System.ComponentModel
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects

    '''<summary>HeaderJointコレクション</summary>
    <Serializable()> Friend Class HeaderJoints
        Inherits SpgDocumentCountKeyCollectionBase(Of HeaderJoints, HeaderJoint)

#Region "Initializeルーチン"

        ''' <summary>
        ''' Holds the header joints of one tubing system, marking the collection with the header
        ''' object type and keeping a reference to that system. New items come from CreateItem, each
        ''' built with this collection as its owner.
        ''' </summary>
        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            ' Marks this collection as holding headers. _ts is not serialized, so TubingSystem is
            ' Nothing after deserialization.
            _objectType = Talvato.SpgGlobalModule.ObjectTypeKeys.ヘッダー
            _ts = ts
        End Sub

#End Region

#Region "Accessor Functions"

        ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Each new HeaderJoint is built with this collection as its owner and the key passed in.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Dim item As Object
            item = New HeaderJoint(Me, key)
            Return item
        End Function


#Region "Condition Declarations"
        <NonSerialized()> Private _ts As TubingSystem = Nothing
#End Region

    End Class 'HeaderJoints

End Namespace
