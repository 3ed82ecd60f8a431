' Document-level keyed collection of MultiController items; CreateItem lets the base class build
' items owned by it. It holds no tubing system, so each item keeps its own.
Namespace DocumentObjects

	<System.Serializable()> _
	Friend Class MultiControllers
		Inherits SpgDocumentCountKeyCollectionBase(Of MultiControllers, MultiController)

#Region "Initialize Sub Routine Group"

#Region "New"

		Public Sub New(ByVal document As Document)
			MyBase.New(document)
		End Sub
#End Region

#End Region

#Region "Instance Sub Routine Group"

		''' <summary>
		''' CreateItem
		''' </summary>
		''' <param name="key">キー値</param>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			Return New MultiController(Me, key)
		End Function

#End Region

	End Class

End Namespace
