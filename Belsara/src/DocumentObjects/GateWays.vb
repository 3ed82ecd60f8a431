' Holds a document's gateways; CreateItem builds each one bound to this collection with the key it
' is given.
Namespace DocumentObjects

    '''<summary>GateWayコレクション</summary>
    <Serializable()> Friend Class GateWays
        Inherits SpgDocumentCountKeyCollectionBase(Of GateWays, GateWay)

        Public Sub New(ByVal document As Document)
            MyBase.New(document)
        End Sub

#Region "Accessor Functions"
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Dim item As Object
            item = New GateWay(Me, key)
            Return item
        End Function


#End Region

    End Class
End Namespace
