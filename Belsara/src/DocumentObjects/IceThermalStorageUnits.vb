Imports System.ComponentModel
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects

    '''<summary>IceThermalStorageUnitコレクション</summary>
    <Serializable()> Friend Class IceThermalStorageUnits
        Inherits SpgDocumentCountKeyCollectionBase(Of IceThermalStorageUnits, IceThermalStorageUnit)


#Region "Initializeルーチン"

        ''' <summary>
        ''' Holds the ice thermal storage units of one tubing system and marks the collection with
        ''' their object type. Each unit is created with this collection as its owner, and it
        ''' reaches the system's drawing page and the root through that owner when it imports or
        ''' loads. Typical gives the first unit.
        ''' </summary>
        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            ' Marks this collection as holding ice thermal storage units. Unlike in HeaderJoints,
            ' _ts here is not marked NonSerialized.
            _objectType = Talvato.SpgGlobalModule.ObjectTypeKeys.氷蓄熱ユニット
            _ts = ts
        End Sub

#End Region

#Region "Accessor Functions"

        ''' <summary>
        ''' Units place their shapes on this system's SdoPage, so it must be set before units load
        ''' from XML or import shapes.
        ''' </summary>
        ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Dim item As Object
            item = New IceThermalStorageUnit(Me, key)
            Return item
        End Function


#End Region

#Region "Condition Declarations"
        Private _ts As TubingSystem = Nothing
        ''' <summary>
        ''' The unit is chosen by position, not by key.
        ''' </summary>
        ReadOnly Property Typical() As IceThermalStorageUnit
            Get
                ' An empty collection gives Nothing rather than throwing.
                If Count > 0 Then
                    Return ItemAt(0)
                Else
                    Return Nothing
                End If
            End Get
        End Property
#End Region

    End Class 'IceThermalStorageUnits

End Namespace
