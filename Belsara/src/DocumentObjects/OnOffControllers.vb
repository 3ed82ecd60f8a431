' Document-level keyed collection of OnOffController items; CreateItem lets the base class build
' items owned by it. It holds no tubing system, so each item keeps its own.
Namespace DocumentObjects

	<System.Serializable()> _
	Friend Class OnOffControllers
		Inherits SpgDocumentCountKeyCollectionBase(Of OnOffControllers, OnOffController)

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
			Return New OnOffController(Me, key)
		End Function

#End Region

	End Class

End Namespace
