' Keyed collection of LinkSystem items that belong to a single tubing system. Each item reaches
' that tubing system's page through this collection whenever it creates its shape. CreateItem is
' the hook the base class uses to build items bound to this collection.
Namespace DocumentObjects

	<System.Serializable()> _
	Friend Class LinkSystems
		Inherits SpgDocumentCountKeyCollectionBase(Of LinkSystems, LinkSystem)

#Region "Member Variables"

		''' <summary>配管システム</summary>
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

#End Region

#Region "Initialize Sub Routine Group"

#Region "New"

		''' <summary>
		''' New
		''' </summary>
		''' <param name="document">ドキュメント</param>
		''' <param name="ts">配管システム</param>
		Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
			MyBase.New(document)
			' The field is NonSerialized, so after deserialization it is Nothing.
			Me._ts = ts
		End Sub
#End Region

#End Region

#Region "Property Sub Routine Group"

		''' <summary>
		''' 配管システム
		''' </summary>
		Public ReadOnly Property TubingSystem() As TubingSystem
			Get
				Return Me._ts
			End Get
		End Property

#End Region

#Region "Instance Sub Routine Group"

		''' <summary>
		''' CreateItem
		''' </summary>
		''' <param name="key">キー値</param>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			' Each new item gets this collection as its owner, which gives it access to
			' TubingSystem and Root.
			Return New LinkSystem(Me, key)
		End Function

#End Region

	End Class

End Namespace
