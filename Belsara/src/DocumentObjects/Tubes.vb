' Keeps the tubes of one tubing system in a keyed collection and creates each new tube with this
' collection as its owner. It can also check whether every tube is connected on both its in and
' out sides.
Namespace DocumentObjects
    <Serializable()> _
    Friend Class Tubes
        Inherits SpgDocumentCountKeyCollectionBase(Of Tubes, Tube)

        ''' <summary>
        ''' Because this field is not serialized, a deserialized collection returns Nothing from
        ''' TubingSystem.
        ''' </summary>
        <NonSerialized()> Private _ts As TubingSystem = Nothing

        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            _objectType = Talvato.SpgGlobalModule.ObjectTypeKeys.配管
            _ts = ts
        End Sub

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            ' Each tube gets this collection and its key.
            Return New Tube(Me, key)
        End Function

        ''' <summary>
        ''' An empty collection returns True. Otherwise the loop stops at the first tube with no in
        ''' items or no out items; with three tubes where the second has no out items, the third is
        ''' never checked and the result is False.
        ''' </summary>
        Public Function CheckConnectionAllTubes() As Boolean
            Dim result As Boolean = True
            For Each tube As Tube In items
                If tube.InItems.Count = 0 OrElse tube.OutItems.Count = 0 Then
                    result = False
                    Exit For
                End If
            Next
            Return result
        End Function
    End Class
End Namespace
