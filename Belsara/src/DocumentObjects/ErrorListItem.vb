' Describes one entry of an error list: a type key, a message with two extra message lines, a
' level and an optional related object. ErrorListItems creates these entries and fills them in,
' and TubingSystem is read back through the owning collection.
Namespace DocumentObjects
    Friend Class ErrorListItem
        Inherits DocumentDataCountKeyObjectItemBase(Of ErrorListItems, ErrorListItem)

#Region "Initializeルーチン"
        ''' <summary>
        ''' The optional obj is stored only when given; ErrorListItems passes none and sets
        ''' RelatedObject afterwards.
        ''' </summary>
        Public Sub New(ByVal ownerCollection As ErrorListItems, ByVal key As Integer, Optional ByVal obj As Object = Nothing)
            MyBase.New(ownerCollection, key)

            If Not obj Is Nothing Then
                _relatedObject = obj
            End If
            _subMessage = ""
            _subMessage2 = ""
        End Sub
#End Region

#Region "Accessor Properties"
        ''' <summary>
        ''' ErrorTypeKey and ErrorLevel hold their enum's default value until set;
        ''' ErrorListItems.Add sets both.
        ''' </summary>
        Public Property ErrorTypeKey() As ErrorListTypeKeys
            Get
                Return _errorTypeKey
            End Get
            Set(ByVal Value As ErrorListTypeKeys)
                _errorTypeKey = Value
            End Set
        End Property
        Public Property ErrorMessage() As String
            Get
                Return _errorMessage
            End Get
            Set(ByVal Value As String)
                _errorMessage = Value
            End Set
        End Property
        Public Property SubMessage() As String
            Get
                Return _subMessage
            End Get
            Set(ByVal Value As String)
                _subMessage = Value
            End Set
        End Property
        Public Property SubMessage2() As String
            Get
                Return _subMessage2
            End Get
            Set(ByVal Value As String)
                _subMessage2 = Value
            End Set
        End Property
        Public Property ErrorLevel() As ErrorLevelKeys
            Get
                Return _errorLevel
            End Get
            Set(ByVal Value As ErrorLevelKeys)
                _errorLevel = Value
            End Set
        End Property
        ''' <summary>
        ''' Typed as Object, so any value can be attached; the item itself neither checks nor uses
        ''' it.
        ''' </summary>
        Public Property RelatedObject() As Object
            Get
                Return _relatedObject
            End Get
            Set(ByVal Value As Object)
                _relatedObject = Value
            End Set
        End Property
        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                ' An item with no owner collection reports no tubing system instead of failing.
                If _ownerCollection Is Nothing Then
                    Return Nothing
                Else
                    Return _ownerCollection.TubingSystem
                End If
            End Get
        End Property
#End Region

#Region "Private Declarations"
        Private _errorTypeKey As ErrorListTypeKeys
        Private _errorMessage As String = ""
        Private _subMessage As String = ""
        Private _subMessage2 As String = ""
        Private _errorLevel As ErrorLevelKeys
        Private _relatedObject As Object = Nothing
#End Region

    End Class
End Namespace
