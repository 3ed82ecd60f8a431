' Holds a link's direction, its tubing system key and a right-angle polyline shape on the owner
' collection's tubing system page, and writes them to XML and reads them back. Import and LoadXml
' both reach the page through the owner collection, so that collection's TubingSystem must be set
' before either of them creates a shape. LoadXml reads only the key; the TubingSystem reference is
' NonSerialized and stays Nothing until the property is set. AppendXml writes TubingSystemKey only
' when that reference is set.
#Region " Imports "
Imports System.Xml
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.Utilitys
Imports Belsara.Utilitys.ConvertValue
#End Region

Namespace DocumentObjects

#Region " LinkSystem Class "

	''' <summary>
	''' LinkSystemコレクション自身
	''' </summary>
	<System.Serializable()> _
	Friend Class LinkSystem
		Inherits SpgDocumentCountKeyObjectItemBase(Of LinkSystems, LinkSystem)

#Region "Member Variables"

		'SpgDocumentCountKeyObjectItemBaseで定義済み---------------------------------------------------------------
		'This classes parent _ownerCollection As LinkSystems
		'キー値										_key As Integer					
		'----------------------------------------------------------------------------------------------------------

		''' <summary>方向性</summary>
		Private _direction As Integer = 0

		''' <summary>配管システム：キー値</summary>
		Private _tubingSystemKey As Integer = 0

		''' <summary>ラインシェイプ</summary>
		Private _shape As SdoPolylineShape = Nothing

		''' <summary>配管システム</summary>
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

#End Region

#Region "Initialize Sub Routine Group"

#Region "New"

		''' <summary>
		''' New
		''' </summary>
		''' <param name="ownerCollection">Ownerコレクション</param>
		''' <param name="key">キー値</param>
		Public Sub New(ByVal ownerCollection As LinkSystems, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

#End Region

#End Region

#Region "Import Sub Routine"

		''' <summary>
		''' Same as calling the two-argument Import with shapeImport True.
		''' </summary>
		Public Overloads Sub Import(ByVal item As LinkSystem)
			Call Me.Import(item, True)
		End Sub

		''' <summary>
		''' With shapeImport False only the base data is copied. Otherwise a new polyline is made
		''' only when none exists yet, so a second import reuses the same shape. Tag is pointed back
		''' at this link so the shape can find its owner.
		''' </summary>
		Public Overloads Sub Import(ByVal item As LinkSystem, ByVal shapeImport As Boolean)
			MyBase.Import(item)
			If shapeImport = True Then
				If Me._shape Is Nothing Then
					Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
				End If
				Me._shape.Import(item.Shape, False)
				Me._shape.Refresh()
				Me._shape.Tag = Me
			End If
		End Sub

#End Region

#Region "Property Sub Routine Group"

#Region "API"

		''' <summary>
		''' 配管システム
		''' </summary>
		Public Property TubingSystem() As TubingSystem
			Get
				Return Me._ts
			End Get
			Set(ByVal value As TubingSystem)
				' The value must not be Nothing because its Key is read at once. Setting the
				' reference also keeps the stored key in step with it.
				Me._ts = value
				Me._tubingSystemKey = Me._ts.Key
			End Set
		End Property

		Public ReadOnly Property TubingSystemKey() As Integer
			Get
				Return Me._tubingSystemKey
			End Get
		End Property

		Public Property Direction() As Integer
			Get
				Return Me._direction
			End Get
			Set(ByVal value As Integer)
				Me._direction = value
			End Set
		End Property

		Public Property Shape() As SdoPolylineShape
			Get
				Return Me._shape
			End Get
			Set(ByVal value As SdoPolylineShape)
				Me._shape = value
			End Set
		End Property

#End Region

#End Region

#Region "Instance Sub Routine Group"

#Region "Load/AppendXML"

		''' <summary>
		''' Load Xml Sub Routine
		''' </summary>
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)
			' Only the key is restored here; the TubingSystem property is not resolved from it.
			Me._tubingSystemKey = XmlTools.GetValue(parent, "TubingSystemKey").ToInt
			Me._direction = XmlTools.GetValue(parent, "Direction").ToInt
			' Needs a "Shape" child element, and it builds a new shape on every call.
			Me._shape = CType(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoPolylineShape)
			Me._shape.Tag = Me
			' The shape is registered with the main window's wrapper in InputModeTypes.操作配線 mode,
			' with 0 as the last argument.
			Me._ownerCollection.Root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(Me._shape, InputModeTypes.操作配線, 0)
		End Sub

		''' <summary>
		''' AppendXML
		''' </summary>
		''' <param name="parent">親要素</param>
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)

			' The key comes from _ts, not from _tubingSystemKey.
			If Me._ts IsNot Nothing Then
				XmlTools.AppendValue(parent, "TubingSystemKey", Me._ts.Key.ToString)
			End If
			XmlTools.AppendValue(parent, "Direction", Me._direction.ToString)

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
