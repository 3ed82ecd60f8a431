' Collects the error entries of one tubing system in a document. Add takes a new keyed item from
' the base Add and then fills in its type, message, level and related object.
Namespace DocumentObjects
    Friend Class ErrorListItems
        Inherits DocumentDataCountKeyCollectionBase(Of ErrorListItems, ErrorListItem)

#Region "Initializeルーチン	"
        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            _tubingSystem = ts
        End Sub
#End Region

        ''' <summary>
        ''' When omitted, the level defaults to Exclamation and the related object to Nothing; both
        ''' sub messages stay empty.
        ''' </summary>
        Public Function Add(ByVal errorTypeKey As ErrorListTypeKeys, ByVal message As String, Optional ByVal errorLevel As ErrorLevelKeys = ErrorLevelKeys.Exclamation, Optional ByVal obj As Object = Nothing) As ErrorListItem
            Dim anItem As ErrorListItem = MyBase.Add()
            anItem.ErrorTypeKey = errorTypeKey
            anItem.ErrorMessage = message
            anItem.ErrorLevel = errorLevel
            anItem.RelatedObject = obj
            Return anItem
        End Function

#Region "Accessor Functions"
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Dim item As Object
            ' Built without a related object; Add sets it afterwards.
            item = New ErrorListItem(Me, key)
            Return item
        End Function

        ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _tubingSystem
            End Get
        End Property
#End Region

#Region "Private Declarations"
        Private _tubingSystem As TubingSystem = Nothing
#End Region

    End Class
End Namespace
