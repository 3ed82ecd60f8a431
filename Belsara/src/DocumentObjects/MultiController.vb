' Controller item drawn as an image shape on a tubing system's page, with a number, a zone number,
' a type and an address set, all written to XML and read back. LoadXml finds the tubing system by
' key in the document's TubingSystems, and only when the key is found does it rebuild the shape
' and pick its image from the type. Import copies the base data and can also copy the shape, which
' needs TubingSystem to be set first if no shape exists yet. IsVertical tells, for a point on the
' shape's outline, whether the segment it lies on is vertical.
#Region " Imports "
Imports System.Drawing
Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Belsara.Utilitys.ConvertValue
#End Region

Namespace DocumentObjects

	<System.Serializable()> _
	Friend Class MultiController
		Inherits SpgDocumentCountKeyObjectItemBase(Of MultiControllers, MultiController)

#Region "Member Variables"

		''' <summary>アドレス類</summary>
		Private _addresses As ControllerAddresses = Nothing

		Private _linkUnits As ArrayList = Nothing

		Private _number As Integer = 0

		Private _zoneNumber As Integer = 0

		''' <summary>
		''' Starts as None; LoadXml turns a stored 0 into MultiController.
		''' </summary>
		Private _type As MultiControllerKeys = MultiControllerKeys.None

		''' <summary>
		''' NonSerialized. It must be set, either through the property or by LoadXml, before Import
		''' has to create a shape.
		''' </summary>
		<NonSerialized()> _
		Private _tubingSystem As TubingSystem = Nothing

		''' <summary>
		''' Shape（作り変えたShape）
		''' </summary>
		Private _shape As SdoImageShape = Nothing

#End Region

#Region "Initialize Sub Routine Group"

		''' <summary>
		''' New
		''' </summary>
		''' <param name="ownerCollection">Ownerコレクション</param>
		''' <param name="key">キー値</param>
		Public Sub New(ByVal ownerCollection As MultiControllers, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
			' The address set is created once here and never replaced; LoadXml fills this same
			' object.
			Me._addresses = New ControllerAddresses(Me._ownerCollection.Document, Me)
		End Sub

#End Region

#Region "Import Sub Routine Group"

		Public Overloads Sub Import(ByVal item As MultiController)
			Me.Import(item, True)
		End Sub

		Public Overloads Sub Import(ByVal item As MultiController, ByVal shapeImport As Boolean)
			MyBase.Import(item)
			If shapeImport = True Then
				If Me._shape Is Nothing Then
					' Reads _tubingSystem.SdoPage, so TubingSystem must already be set.
					Me._shape = CType(Me._tubingSystem.SdoPage.Shapes.Add(SdoShapeTypes.イメージ, SdoShapeKeys.None, -1), SdoImageShape)
				End If
				Me._shape.Import(item.Shape, False)
				Me._shape.Refresh()
				Me._shape.Tag = Me
			End If
		End Sub
#End Region

#Region "Property Sub Routine Group"

#Region "API"

		Public Property Type() As MultiControllerKeys
			Get
				Return Me._type
			End Get
			Set(ByVal value As MultiControllerKeys)
				Me._type = value
			End Set
		End Property

		''' <summary>
		''' TubingSystem
		''' </summary>
		Public Property TubingSystem() As TubingSystem
			Get
				Return Me._tubingSystem
			End Get
			Set(ByVal value As TubingSystem)
				Me._tubingSystem = value
			End Set
		End Property

		''' <summary>
		''' アドレス類
		''' </summary>
		Public ReadOnly Property Addresses() As ControllerAddresses
			Get
				Return Me._addresses
			End Get
		End Property

		''' <summary>
		''' 番号
		''' </summary>
		Public Property Number() As Integer
			Get
				Return Me._number
			End Get
			Set(ByVal value As Integer)
				Me._number = value
			End Set
		End Property

		Public Property ZoneNumber() As Integer
			Get
				Return Me._zoneNumber
			End Get
			Set(ByVal value As Integer)
				Me._zoneNumber = value
			End Set
		End Property

		Public Property Shape() As SdoImageShape
			Get
				Return Me._shape
			End Get
			Set(ByVal value As SdoImageShape)
				Me._shape = value
			End Set
		End Property
#End Region

#End Region

#Region " Instance Sub Routine Group "

		''' <summary>
		''' Goes through consecutive vertex pairs, and the first segment that pt lies on decides the
		''' result: True when both ends share an X. For example, with vertices (0,0),(0,10),(5,10),
		''' the point (0,4) gives True and (2,10) gives False. A point on a shared corner is judged
		''' by the earlier segment. With no shape, fewer than two vertices or no match, the result
		''' is False.
		''' </summary>
		Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
			Dim booResult As Boolean = False
			If Me._shape IsNot Nothing Then
				For ii As Integer = 0 To Me.Shape.Vertexes.Count - 2
					If SdoTools.PointOnLine(pt, Me.Shape.Vertexes(ii), Me.Shape.Vertexes(ii + 1)) = True Then
						booResult = (Me.Shape.Vertexes(ii).X = Me.Shape.Vertexes(ii + 1).X)
						Exit For
					End If
				Next
			End If
			Return booResult
		End Function

#Region "Load/AppendXML"

		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)
			Me._number = ToInt(Utilitys.XmlTools.GetValue(parent, "Number"))
			Me._zoneNumber = ToInt(Utilitys.XmlTools.GetValue(parent, "ZoneNumber"))

			Dim typeValue As Integer = ToInt(Utilitys.XmlTools.GetValue(parent, "Type"))
			' A stored 0 means MultiController; any other number is cast to the enum without a
			' range check.
			If typeValue = 0 Then
				Me._type = MultiControllerKeys.MultiController
			Else
				Me._type = CType(typeValue, MultiControllerKeys)
			End If

			Dim tsKey As Integer = ToInt(Utilitys.XmlTools.GetValue(parent, "TubingSystemKey"))
			' If the key is not found, the controller is left with no tubing system and no shape,
			' but its addresses are still loaded below.
			If Me._ownerCollection.Document.TubingSystems.Contains(tsKey) Then
				Me._tubingSystem = Me._ownerCollection.Document.TubingSystems.Item(tsKey)
				Me._shape = CType(Me._tubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
				' The image is picked by type: MultiController gets "multi_controller" and every
				' other type gets "onoff_controller".
				If Me._type = MultiControllerKeys.MultiController Then
					Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage("multi_controller")
				Else
					Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage("onoff_controller")
				End If
				Me._shape.Tag = Me
				Me._shape.Refresh()
			End If

			' The Addresses element is optional when reading.
			Dim xeAddresses As System.Xml.XmlElement = parent.Item("Addresses")
			If xeAddresses IsNot Nothing Then
				Me._addresses.LoadXml(xeAddresses)
			End If
		End Sub

		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)
			Dim xe As System.Xml.XmlElement = Nothing
			Utilitys.XmlTools.AppendValue(parent, "Number", Me._number.ToString)
			Utilitys.XmlTools.AppendValue(parent, "ZoneNumber", Me._zoneNumber.ToString)
			' Written as the enum's integer so that LoadXml can cast it back.
			Utilitys.XmlTools.AppendValue(parent, "Type", CInt(Me._type).ToString)
			' The tubing system key is written only when _tubingSystem is set.
			If Me._tubingSystem IsNot Nothing Then
				Utilitys.XmlTools.AppendValue(parent, "TubingSystemKey", Me._tubingSystem.Key.ToString)
			End If
			If Me._shape IsNot Nothing Then
				xe = Utilitys.XmlTools.AppendElement(parent, "Shape")
				Me._shape.AppendXml(xe)
			End If
			' Written on every save, even when the address set is empty.
			xe = Utilitys.XmlTools.AppendElement(parent, "Addresses")
			Me._addresses.AppendXml(xe)
		End Sub

#End Region

#End Region

	End Class

End Namespace
