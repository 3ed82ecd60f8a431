' Carries one Document to event handlers; Documents raises its ItemAdded and ActiveItemChanged
' events with it.
Namespace DocumentObjects

    '''<summary>Documentイベント引数</summary>
    <Serializable()> Friend Class DocumentEventArgs
        Inherits EventArgs


#Region "Initializeルーチン"
        Public Sub New(ByVal document As Document)
            MyBase.New()
            _document = document
        End Sub
#End Region

        ''' <summary>
        ''' Set only in the constructor; nothing shown reassigns it.
        ''' </summary>
        Protected _document As Document = Nothing
        ReadOnly Property Document() As Document
            Get
                Return _document
            End Get
        End Property

    End Class

End Namespace
