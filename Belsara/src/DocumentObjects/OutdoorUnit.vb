' Outdoor unit placed as an image shape on the owner collection's tubing system page. It holds a
' drawing number, water flow, ball valve and relay board flags, two addresses and a link to fixed
' master data. LoadXml finds the master by MasterKey in FixedDatas and takes the shape's image
' from it; AppendXml writes the key back. GetCapacity reads cooling or heating capacity from the
' master for the document's 50 or 60 Hz cycle. BlockIndex maps the shape's pin onto a grid of
' 200-unit cells.
#Region " Imports "
Imports System.Xml
Imports System.Drawing
Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Belsara.Utilitys
Imports Belsara.Utilitys.ConvertValue
#End Region

Namespace DocumentObjects

#Region " OutdoorUnit Class "

	''' <summary>
	''' OutdoorUnit class
	''' </summary>
	<System.Serializable()> _
	Partial Friend Class OutdoorUnit
		Inherits SpgDocumentCountKeyObjectItemBase(Of OutdoorUnits, OutdoorUnit)

#Region "Member Variables"
		Private _drawingNumber As String = ""
		Private _unitNumber As Integer = 0
		Private _waterFlow As Double = 0.0
		Private _ballvalve As Boolean = False
		Private _relayBoard As Boolean = False
		Private _outdoorUnitAddress As Integer = 0
		Private _systemAddress As Integer = 0
		Private _reducerConnected As Boolean = False
		Private _master As FixedOutdoorUnit = Nothing
		Private _masterDivision As FixedOutdoorUnitDivision = Nothing
		''' <summary>Shape（作り変えたShape）</summary>
		Private _shape As SdoImageShape = Nothing

#End Region

#Region "Initialize Sub Routine Group"

		''' <summary>
		''' New
		''' </summary>
		Public Sub New()
			' Leaves the item with no owner collection and key 0, so Import skips the shape.
			' GetCapacity with a master set, and LoadXml, both need an owner collection.
			MyBase.New(Nothing, 0)
		End Sub

		''' <summary>
		''' New
		''' </summary>
		''' <param name="ownerCollection">オーナーコレクション名</param>
		''' <param name="key">キー値</param>
		Public Sub New( _
					ByVal ownerCollection As OutdoorUnits, _
					ByVal key As Integer _
					)
			MyBase.New(ownerCollection, key)
		End Sub

#End Region

#Region " Import Sub Routine "

		''' <summary>
		''' Copies water flow, ball valve, drawing number, relay board, master and division. The
		''' unit number, both addresses and the reducer flag are left as they were. Unlike the
		''' controllers, the shape is copied only when asked for, since shapeImport defaults to
		''' False.
		''' </summary>
		Public Overloads Sub Import(ByVal item As OutdoorUnit, _
													 Optional ByVal shapeImport As Boolean = False)
			MyBase.Import(item)

			Me._waterFlow = item.WaterFlow
			Me._ballvalve = item.Ballvalve
			Me._drawingNumber = item.DrawingNumber
			Me._relayBoard = item.RelayBoard

			If shapeImport = True AndAlso Me._ownerCollection IsNot Nothing Then
				If Me._shape Is Nothing Then
					' The new shape takes item's pin, image and layer, so item.Shape must not be
					' Nothing.
					Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddImage( _
															item.Shape.Pin, _
															item.Shape.Image, _
															item.Shape.LayerKey _
															)
				End If
				Me._shape.Import(item.Shape, False)
				Me._shape.Refresh()
				Me._shape.Tag = Me
			End If

			' The master and its division are shared by reference, not copied.
			Me._master = item.Master
			Me._masterDivision = item.MasterDivision

		End Sub

#End Region

#Region "Property Sub Group"

#Region "API"

		''' <summary>
		''' マスターデータ
		''' </summary>
		Public Property Master() As FixedOutdoorUnit
			Get
				Return Me._master
			End Get
			Set(ByVal Value As FixedOutdoorUnit)
				Me._master = Value
			End Set
		End Property

		''' <summary>
		''' マスターデータの分類
		''' </summary>
		Public Property MasterDivision() As FixedOutdoorUnitDivision
			Get
				Return Me._masterDivision
			End Get
			Set(ByVal Value As FixedOutdoorUnitDivision)
				Me._masterDivision = Value
			End Set
		End Property

		''' <summary>
		''' Shape
		''' </summary>
		Public Property Shape() As SdoImageShape
			Get
				Return Me._shape
			End Get
			Set(ByVal value As SdoImageShape)
				Me._shape = value
			End Set
		End Property

		''' <summary>
		''' Cell index along each axis. For example, a pin at (450.7, 199) gives CInt values 451 and
		''' 199, so the cell is (2, 0). Integer division truncates toward zero, so coordinates from
		''' -199 to 199 all fall in cell 0. With no shape the result is (0, 0).
		''' </summary>
		Public ReadOnly Property BlockIndex() As Point
			Get
				Dim ii As Integer = 0
				Dim jj As Integer = 0
				If Me._shape IsNot Nothing Then
					ii = CInt(Me._shape.Pin.X) \ 200

					jj = CInt(Me._shape.Pin.Y) \ 200
				End If
				Return New Point(ii, jj)
			End Get
		End Property
		''' <summary>
		''' 機器No.
		''' </summary>
		Public Property DrawingNumber() As String
			Get
				Return Me._drawingNumber
			End Get
			Set(ByVal value As String)
				Me._drawingNumber = value
			End Set
		End Property

		''' <summary>
		''' 台数
		''' </summary>
		Public Property UnitNumber() As Integer
			Get
				Return Me._unitNumber
			End Get
			Set(ByVal value As Integer)
				Me._unitNumber = value
			End Set
		End Property

		''' <summary>
		''' 冷却水流量
		''' </summary>
		Public Property WaterFlow() As Double
			Get
				Return Me._waterFlow
			End Get
			Set(ByVal value As Double)
				Me._waterFlow = value
			End Set
		End Property

		Public Property Ballvalve() As Boolean
			Get
				Return Me._ballvalve
			End Get
			Set(ByVal value As Boolean)
				Me._ballvalve = value
			End Set
		End Property

		Public Property RelayBoard() As Boolean
			Get
				Return Me._relayBoard
			End Get
			Set(ByVal value As Boolean)
				Me._relayBoard = value
			End Set
		End Property

		Public Property OutdoorUnitAddress() As Integer
			Get
				Return Me._outdoorUnitAddress
			End Get
			Set(ByVal value As Integer)
				Me._outdoorUnitAddress = value
			End Set
		End Property

		''' <summary>
		''' システムアドレス
		''' </summary>
		Public Property SystemAddress() As Integer
			Get
				Return Me._systemAddress
			End Get
			Set(ByVal value As Integer)
				Me._systemAddress = value
			End Set
		End Property

		Public Property ReducerConnected() As Boolean
			Get
				Return Me._reducerConnected
			End Get
			Set(ByVal value As Boolean)
				Me._reducerConnected = value
			End Set
		End Property

#End Region

#End Region

#Region " Instance Function Group "
		''' <summary>
		''' CoolHeatKeys.冷房 selects the cooling columns and any other key selects heating. Hz50
		''' selects the 50 Hz value and any other cycle selects 60 Hz; for example, 冷房 at Hz50
		''' returns Cool50Hz. With no master the result is 0, and with a master the owner
		''' collection's Document must be reachable.
		''' </summary>
		Public Function GetCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
			Dim grandResult As Decimal = 0
			If Me._master IsNot Nothing Then
				If reiDan = CoolHeatKeys.冷房 Then
					grandResult = If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Me._master.Cool50Hz, Me._master.Cool60Hz)
				Else
					grandResult = If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Me._master.Hot50Hz, Me._master.Hot60Hz)
				End If
			End If
			Return grandResult
		End Function

#End Region

#Region "Instance Sub Routine Group"

#Region "Load/AppendXML"

		''' <summary>
		''' Load Xml Sub Routine
		''' </summary>
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)
			Me._drawingNumber = XmlTools.GetValue(parent, "DrawingNumber")
			Me._waterFlow = XmlTools.GetValue(parent, "WaterFlow").ToDouble
			Me._ballvalve = XmlTools.GetValue(parent, "Ballvalve").ToBool
			Me._relayBoard = XmlTools.GetValue(parent, "RelayBoard").ToBool
			Me._outdoorUnitAddress = XmlTools.GetValue(parent, "OutdoorUnitAddress").ToInt
			Me._systemAddress = XmlTools.GetValue(parent, "SystemAddress").ToInt
			Dim mastkey As Integer = XmlTools.GetValue(parent, "MasterKey").ToInt
			' A key of 0 or below leaves both master and division unchanged.
			If mastkey > 0 Then
				Me._master = FixedDatas.OutdoorUnits.Item(mastkey)
				Me._masterDivision = Me._master.Division
			End If
			' A "Shape" element is needed on every load, because the shape is rebuilt whether or
			' not a master was found.
			Me._shape = CType(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
			' The image comes from the master's ImageKey; a unit without master data gets the
			' "exclamation" image.
			If Me._master IsNot Nothing Then
				Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage(Me._master.ImageKey)
			Else
				Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage("exclamation")
			End If
			Me._shape.Tag = Me
			Me.ResetImageShapeSize(Me._shape)
		End Sub

		''' <summary>
		''' AppendXML
		''' </summary>
		''' <param name="parent">親要素</param>
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)
			XmlTools.AppendValue(parent, "DrawingNumber", Me._drawingNumber)
			XmlTools.AppendValue(parent, "WaterFlow", Me._waterFlow.ToString)
			' Boolean.ToString writes "True" or "False", and LoadXml reads this with ToBool.
			XmlTools.AppendValue(parent, "Ballvalve", Me._ballvalve.ToString)
			XmlTools.AppendValue(parent, "RelayBoard", Me._relayBoard.ToString)
			XmlTools.AppendValue(parent, "OutdoorUnitAddress", Me._outdoorUnitAddress.ToString)
			XmlTools.AppendValue(parent, "SystemAddress", Me._systemAddress.ToString)
			' Not written when there is no master data.
			If Me._master IsNot Nothing Then
				XmlTools.AppendValue(parent, "MasterKey", Me._master.Key.ToString)
			End If
			If Me._shape IsNot Nothing Then
				Dim xeShape As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
				Me._shape.AppendXml(xeShape)
			End If
		End Sub

#End Region

#End Region

	End Class

#End Region

End Namespace
