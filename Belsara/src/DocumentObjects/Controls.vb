' Defines the document objects for control equipment in a tubing system drawing: communication
' adapters with the controller addresses they serve, control wires, and compound solenoid valves.
' Each kind is held in a count-keyed collection whose CreateItem builds an item that knows its
' owning collection and key. Adapters, wires and valves each pair data with a drawing shape on a
' tubing system's page. LoadXml restores their fields and rebuilds the shape on that page,
' AppendXml writes them back, and Import copies another item and, optionally, its shape.
' Controller addresses find their indoor units through the document by tubing-system key and
' indoor-unit key, so tubing systems and their indoor units must be loaded before addresses are
' read.
Imports System.Xml
Imports Belsara.Utilitys
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Belsara.Framework
Imports Talvato.SpgGlobalModule
Imports Talvato.CalculationObjects

Namespace DocumentObjects

#Region "コントローラアドレス集合オブジェクト"
    ''' <summary>
    ''' Collection of controller addresses belonging to one controller object; the base collection
    ''' creates new entries through CreateItem with a count key.
    ''' </summary>
    <Serializable()> Friend Class ControllerAddresses
        Inherits SpgDocumentCountKeyCollectionBase(Of ControllerAddresses, ControllerAddress)

        ''' <summary>
        ''' The owner passed at construction, typed as Object; ComunicationAdapter passes itself
        ''' here.
        ''' </summary>
        Private _controller As Object = Nothing

        Public Sub New(ByVal document As Document, ByVal controller As Object)
            MyBase.New(document)
            _controller = controller
        End Sub

        ''' <summary>
        ''' Factory hook for the base collection; each new address gets this collection as its
        ''' owner, which LoadXml later uses to reach the Document.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New ControllerAddress(Me, key)
        End Function

        ''' <summary>
        ''' Linear scan that returns True at the first address whose indoor unit belongs to tubing
        ''' system systemKey and has key indoorUnitKey. Addresses without an indoor unit are
        ''' skipped, and an empty collection gives False.
        ''' </summary>
        Public Function Contains(ByVal systemKey As Integer, ByVal indoorUnitKey As Integer) As Boolean
            Dim result As Boolean = False
            For Each item As ControllerAddress In Me
                If item.IndoorUnit IsNot Nothing AndAlso (item.IndoorUnit.OwnerCollection.TubingSystem.Key = systemKey And item.IndoorUnit.Key = indoorUnitKey) Then
                    result = True
                    Exit For
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Uses the same match rule as Contains but returns the first matching address, or Nothing
        ''' when no address matches or the collection is empty.
        ''' </summary>
        Public Function Search(ByVal systemKey As Integer, ByVal indoorUnitKey As Integer) As ControllerAddress
            Dim result As ControllerAddress = Nothing
            For Each item As ControllerAddress In Me
                If item.IndoorUnit IsNot Nothing AndAlso (item.IndoorUnit.OwnerCollection.TubingSystem.Key = systemKey And item.IndoorUnit.Key = indoorUnitKey) Then
                    result = item
                    Exit For
                End If
            Next
            Return result
        End Function

        Public ReadOnly Property Controller() As Object
            Get
                Return _controller
            End Get
        End Property
    End Class
#End Region

#Region "コントローラアドレスオブジェクト"
    ''' <summary>
    ''' One controller address entry: an optional link to an indoor unit plus zone and group
    ''' numbering, system and unit numbers, and a unit name.
    ''' </summary>
    <Serializable()> Friend Class ControllerAddress
        Inherits SpgDocumentCountKeyObjectItemBase(Of ControllerAddresses, ControllerAddress)

        Private _indoorUnit As IndoorUnit = Nothing
        Private _zoneNumber As Integer = 0
        Private _groupNumber As Integer = 0
        Private _unitName As String = ""
        Private _tenant As Integer = 0
        ''' <summary>
        ''' _tenant and _devide are not read by LoadXml or written by AppendXml below, so after an
        ''' XML reload they are back at 0.
        ''' </summary>
        Private _devide As Integer = 0

        Private _systemNumber As Integer = 0
        Private _indoorUnitNumber As Integer = 0

        Public Sub New(ByVal ownerCollection As ControllerAddresses, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        ''' <summary>
        ''' Copies only what the base Import copies; none of the fields declared in this class are
        ''' assigned here.
        ''' </summary>
        Public Overloads Overrides Sub Import(ByVal item As ControllerAddress)
            MyBase.Import(item)
        End Sub

        Public Property IndoorUnit() As IndoorUnit
            Get
                Return _indoorUnit
            End Get
            Set(ByVal value As IndoorUnit)
                _indoorUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Flattens zone and group into one number with 16 groups per zone: zone 2 with group 3
        ''' gives (2-1)*16+3 = 19. While the zone is still 0 the result is negative; group 5 then
        ''' gives -11.
        ''' </summary>
        Public ReadOnly Property Address() As Integer
            Get
                Return ((_zoneNumber - 1) * 16) + _groupNumber
            End Get
        End Property

        Public Property ZoneNumber() As Integer
            Get
                Return _zoneNumber
            End Get
            Set(ByVal value As Integer)
                _zoneNumber = value
            End Set
        End Property

        Public Property GroupNumber() As Integer
            Get
                Return _groupNumber
            End Get
            Set(ByVal value As Integer)
                _groupNumber = value
            End Set
        End Property

        Public Property SystemNumber() As Integer
            Get
                Return _systemNumber
            End Get
            Set(ByVal value As Integer)
                _systemNumber = value
            End Set
        End Property

        Public Property IndoorUnitNumber() As Integer
            Get
                Return _indoorUnitNumber
            End Get
            Set(ByVal value As Integer)
                _indoorUnitNumber = value
            End Set
        End Property

        Public Property UnitName() As String
            Get
                Return _unitName
            End Get
            Set(ByVal value As String)
                _unitName = value
            End Set
        End Property

        Public Property Devide() As Integer
            Get
                Return _devide
            End Get
            Set(ByVal value As Integer)
                _devide = value
            End Set
        End Property

        '戸数
        Public Property Tenant() As Integer
            Get
                Return _tenant
            End Get
            Set(ByVal value As Integer)
                _tenant = value
            End Set
        End Property

        ''' <summary>
        ''' Restores the indoor unit link by looking up TubingSystemKey and then IndoorUnitKey in
        ''' the document. If either key is unknown, for example because AppendXml wrote no keys for
        ''' an unlinked address, the link stays Nothing.
        ''' </summary>
        Public Overrides Sub LoadXml(ByVal parent As XmlElement)
            MyBase.LoadXml(parent)

            Dim ikey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "TubingSystemKey"))
            Dim ck As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "IndoorUnitKey"))
            ' Both Contains checks guard the two indexer lookups that follow.
            If _ownerCollection.Document.TubingSystems.Contains(ikey) AndAlso _ownerCollection.Document.TubingSystems(ikey).IndoorUnits.Contains(ck) Then
                _indoorUnit = _ownerCollection.Document.TubingSystems(ikey).IndoorUnits(ck)
            End If
            _zoneNumber = ConvertValue.ToInt(XmlTools.GetValue(parent, "ZoneNumber"))
            _groupNumber = ConvertValue.ToInt(XmlTools.GetValue(parent, "GroupNumber"))
            _systemNumber = ConvertValue.ToInt(XmlTools.GetValue(parent, "SystemNumber"))
            _indoorUnitNumber = ConvertValue.ToInt(XmlTools.GetValue(parent, "IndoorUnitNumber"))
            _unitName = XmlTools.GetValue(parent, "UnitName")
        End Sub

        ''' <summary>
        ''' The two keys are written only when an indoor unit is linked, which mirrors the lookup in
        ''' LoadXml; the numbering fields and the unit name are always written.
        ''' </summary>
        Public Overrides Sub AppendXml(ByVal parent As XmlElement)
            MyBase.AppendXml(parent)

            If _indoorUnit IsNot Nothing Then
                XmlTools.AppendValue(parent, "TubingSystemKey", _indoorUnit.OwnerCollection.TubingSystem.Key.ToString)
                XmlTools.AppendValue(parent, "IndoorUnitKey", _indoorUnit.Key.ToString)
            End If
            XmlTools.AppendValue(parent, "ZoneNumber", _zoneNumber.ToString)
            XmlTools.AppendValue(parent, "GroupNumber", _groupNumber.ToString)
            XmlTools.AppendValue(parent, "SystemNumber", _systemNumber.ToString)
            XmlTools.AppendValue(parent, "IndoorUnitNumber", _indoorUnitNumber.ToString)
            XmlTools.AppendValue(parent, "UnitName", _unitName.ToString)
        End Sub
    End Class
#End Region

#Region "通信アダプター集合オブジェクト"
    ''' <summary>
    ''' Collection of communication adapters, owned directly by the document, with no tubing system
    ''' reference of its own.
    ''' </summary>
    <Serializable()> Friend Class ComunicationAdapters
        Inherits SpgDocumentCountKeyCollectionBase(Of ComunicationAdapters, ComunicationAdapter)

        Public Sub New(ByVal document As Document)
            MyBase.New(document)
        End Sub

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New ComunicationAdapter(Me, key)
        End Function
    End Class
#End Region

#Region "通信アダプターオブジェクト"
    ''' <summary>
    ''' Communication adapter: a numbered device drawn as an image shape on a tubing system's page
    ''' that owns the controller addresses it serves.
    ''' </summary>
    <Serializable()> Friend Class ComunicationAdapter
        Inherits SpgDocumentCountKeyObjectItemBase(Of ComunicationAdapters, ComunicationAdapter)

        Private _addresses As ControllerAddresses = Nothing
        Private _linkUnits As ArrayList = Nothing
        Private _number As Integer = 0
        Private _zoneNumber As Integer = 0
        ''' <summary>
        ''' NonSerialized, so binary serialization drops this link; the XML path restores it from
        ''' TubingSystemKey in LoadXml.
        ''' </summary>
        <NonSerialized()> Private _tubingSystem As TubingSystem = Nothing
        Private _shape As SdoImageShape = Nothing

        Public Sub New(ByVal ownerCollection As ComunicationAdapters, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
            ' The address collection is created at construction with this adapter as its
            ' controller, so Addresses is never Nothing afterwards.
            _addresses = New ControllerAddresses(Me._ownerCollection.Document, Me)
        End Sub

        ''' <summary>
        ''' The single-argument overload always imports the shape as well.
        ''' </summary>
        Public Overloads Sub Import(ByVal item As ComunicationAdapter)
            Import(item, True)
        End Sub

        ''' <summary>
        ''' When shapeImport is set and this adapter has no shape yet, _tubingSystem must already be
        ''' assigned, because the new image shape is added to that system's page. The shape is then
        ''' filled from item.Shape, redrawn and tagged with this adapter so the drawing can find its
        ''' owner.
        ''' </summary>
        Public Overloads Sub Import(ByVal item As ComunicationAdapter, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            If shapeImport Then
                If _shape Is Nothing Then _shape = _tubingSystem.SdoPage.Shapes.Add(SdoShapeTypes.イメージ, -1, -1)
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me
            End If
        End Sub

        Public Property TubingSystem() As TubingSystem
            Get
                Return _tubingSystem
            End Get
            Set(ByVal value As TubingSystem)
                _tubingSystem = value
            End Set
        End Property

        Public ReadOnly Property Addresses() As ControllerAddresses
            Get
                Return _addresses
            End Get
        End Property

        Public Property Number() As Integer
            Get
                Return _number
            End Get
            Set(ByVal value As Integer)
                _number = value
            End Set
        End Property

        Public Property Shape() As SdoImageShape
            Get
                Return _shape
            End Get
            Set(ByVal value As SdoImageShape)
                _shape = value
            End Set
        End Property

        ''' <summary>
        ''' Finds the first shape segment, between consecutive vertexes, that contains pt and
        ''' reports whether that segment is vertical, meaning both ends share the same X. For
        ''' example, with vertexes (0,0), (0,10) and (5,10), pt (0,4) hits the first segment and the
        ''' result is True. The result is False when there is no shape or pt lies on no segment.
        ''' </summary>
        Public Function IsVertical(ByVal pt As SdoPoint) As Boolean

            Dim result As Boolean = False

            If _shape IsNot Nothing Then
                ' n vertexes form n-1 segments, hence the upper bound Count-2; with zero or one
                ' vertex the loop body never runs.
                For i As Integer = 0 To Shape.Vertexes.Count - 2
                    If SdoTools.PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1)) Then
                        result = (Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X)
                        Exit For
                    End If
                Next
            End If

            Return result

        End Function

        ''' <summary>
        ''' Order matters here: the tubing system must be resolved before the shape, since the shape
        ''' is added to that system's page. If the key is unknown, neither the link nor the shape is
        ''' restored. The image is set by name instead of being read from XML.
        ''' </summary>
        Public Overrides Sub LoadXml(ByVal parent As XmlElement)
            MyBase.LoadXml(parent)
            _number = ConvertValue.ToInt(XmlTools.GetValue(parent, "Number"))

            Dim tkey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "TubingSystemKey"))
            'システムキーからTubingSystemのオブジェクト取得
            If _ownerCollection.Document.TubingSystems.Contains(tkey) Then
                _tubingSystem = _ownerCollection.Document.TubingSystems(tkey)
                _shape = _tubingSystem.SdoPage.Shapes.Add(parent("Shape"))
                _shape.Image = _ownerCollection.Root.ImageManager.GetImage("communication_adapter")
                _shape.Tag = Me
                _shape.Refresh()
            End If

            ' Addresses are loaded last; each one resolves its indoor unit through the document's
            ' tubing systems, which must already be loaded.
            Dim AddressesElement As XmlElement = parent("Addresses")
            If AddressesElement IsNot Nothing Then
                _addresses.LoadXml(AddressesElement)
            End If
        End Sub

        ''' <summary>
        ''' Writes Number, then the tubing system key and the shape only when they are set, and
        ''' always an Addresses element, even when the collection is empty.
        ''' </summary>
        Public Overrides Sub AppendXml(ByVal parent As XmlElement)
            MyBase.AppendXml(parent)
            Dim XmlElement As XmlElement = Nothing
            XmlTools.AppendValue(parent, "Number", _number.ToString)
            ' The key is written only when TubingSystem is set.
            If _tubingSystem IsNot Nothing Then
                XmlTools.AppendValue(parent, "TubingSystemKey", _tubingSystem.Key.ToString)
            End If

            If _shape IsNot Nothing Then
                XmlElement = XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(XmlElement)
            End If

            XmlElement = XmlTools.AppendElement(parent, "Addresses")
            _addresses.AppendXml(XmlElement)
        End Sub
    End Class
#End Region

#Region "制御線集合オブジェクト"
    ''' <summary>
    ''' Control wires of one tubing system; the collection's _objectType is set to the piping key.
    ''' </summary>
    <Serializable()> Friend Class ControlWires
        Inherits SpgDocumentCountKeyCollectionBase(Of ControlWires, ControlWire)

        ''' <summary>
        ''' NonSerialized, so binary serialization drops the back-reference to the tubing system.
        ''' </summary>
        <NonSerialized()> Private _ts As TubingSystem = Nothing

        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            _objectType = ObjectTypeKeys.配管
            _ts = ts
        End Sub

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New ControlWire(Me, key)
        End Function
    End Class
#End Region

#Region "制御線オブジェクト"
    ''' <summary>
    ''' Control wire drawn as a right-angle polyline on its tubing system's page, with a wire type
    ''' and a length.
    ''' </summary>
    <Serializable()> Friend Class ControlWire
        Inherits SpgDocumentCountKeyObjectItemBase(Of ControlWires, ControlWire)

        Private _type As ControlWireTypeKeys = ControlWireTypeKeys.二四線
        Private _length As Double = 0
        Private _shape As SdoPolylineShape = Nothing

        Public Sub New(ByVal ownerCollection As ControlWires, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        Public Overloads Sub Import(ByVal item As ControlWire)
            Import(item, True)
        End Sub

        ''' <summary>
        ''' Copies the type and the length, then optionally the shape; a missing shape is first
        ''' created as a right-angle polyline on the owning collection's tubing system page.
        ''' </summary>
        Public Overloads Sub Import(ByVal item As ControlWire, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            _type = item.Type
            _length = item.Length

            If shapeImport Then
                If _shape Is Nothing Then _shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me
            End If
        End Sub

        Public Property Shape() As SdoPolylineShape
            Get
                Return _shape
            End Get
            Set(ByVal value As SdoPolylineShape)
                _shape = value
            End Set
        End Property


        Public Property Type() As ControlWireTypeKeys
            Get
                Return _type
            End Get
            Set(ByVal value As ControlWireTypeKeys)
                _type = value
            End Set
        End Property

        Public Property Length() As Double
            Get
                Return _length
            End Get
            Set(ByVal value As Double)
                _length = value
            End Set
        End Property

        ''' <summary>
        ''' Applies the same segment test as ComunicationAdapter.IsVertical to this wire's polyline.
        ''' </summary>
        Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
            Dim result As Boolean = False

            If _shape IsNot Nothing Then
                For i As Integer = 0 To Shape.Vertexes.Count - 2
                    If SdoTools.PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1)) Then
                        result = (Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X)
                        Exit For
                    End If
                Next
            End If

            Return result
        End Function

        ''' <summary>
        ''' Only Length is read, so Type keeps its field default after load. The shape is always
        ''' rebuilt from the Shape element and is then set up by the main window's wrapper in the
        ''' control-wiring input mode.
        ''' </summary>
        Public Overrides Sub LoadXml(ByVal parent As XmlElement)
            MyBase.LoadXml(parent)

            _length = ConvertValue.ToDouble(XmlTools.GetValue(parent, "Length"))

            _shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"))
            _shape.Tag = Me
            _ownerCollection.Root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(_shape, InputModeTypes.操作配線, 0)
        End Sub

        Public Overrides Sub AppendXml(ByVal parent As XmlElement)
            MyBase.AppendXml(parent)

            XmlTools.AppendValue(parent, "Length", _length.ToString)

            If _shape IsNot Nothing Then
                Dim xe As XmlElement = XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(xe)
            End If
        End Sub
    End Class
#End Region
#Region "集合電磁弁集合オブジェクト"
    ''' <summary>
    ''' Compound solenoid valves of one tubing system, tagged with the compound solenoid valve
    ''' object type.
    ''' </summary>
    <Serializable()> Friend Class CompoundSolenoidValves
        Inherits SpgDocumentCountKeyCollectionBase(Of CompoundSolenoidValves, CompoundSolenoidValve)

        <NonSerialized()> Private _ts As TubingSystem = Nothing

        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            _objectType = ObjectTypeKeys.集合電磁弁
            _ts = ts
        End Sub

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New CompoundSolenoidValve(Me, key)
        End Function
    End Class
#End Region

#Region "集合電磁弁オブジェクト"
    ''' <summary>
    ''' Compound solenoid valve: a reference to fixed master data, an image shape on the tubing
    ''' system's page, and an outgoing tube reference.
    ''' </summary>
    <Serializable()> Friend Class CompoundSolenoidValve
        Inherits SpgDocumentCountKeyObjectItemBase(Of CompoundSolenoidValves, CompoundSolenoidValve)

        Private _master As FixedCompoundSolenoidValve = Nothing
        Private _shape As SdoImageShape = Nothing
        ''' <summary>
        ''' Not assigned by Import, LoadXml or AppendXml in this class, so it is set only through
        ''' the Out3WayTube property.
        ''' </summary>
        Private _out3WayTube As Tube = Nothing

        Public Sub New(ByVal ownerCollection As CompoundSolenoidValves, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        Public Property Master() As FixedCompoundSolenoidValve
            Get
                Return _master
            End Get
            Set(ByVal value As FixedCompoundSolenoidValve)
                _master = value
            End Set
        End Property

        Public Property Shape() As SdoImageShape
            Get
                Return _shape
            End Get
            Set(ByVal value As SdoImageShape)
                _shape = value
            End Set
        End Property

        Public Overloads Sub Import(ByVal item As CompoundSolenoidValve)
            Import(item, True)
        End Sub

        ''' <summary>
        ''' Shares the source's master reference. When this valve has no shape yet, one is added
        ''' using the source shape's pin, image and layer, and the rest of the source shape is then
        ''' imported into it.
        ''' </summary>
        Public Overloads Sub Import(ByVal item As CompoundSolenoidValve, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            _master = item.Master

            If shapeImport Then
                If _shape Is Nothing Then
                    _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                End If
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me
            End If
        End Sub

        Public Property Out3WayTube() As Tube
            Get
                Return _out3WayTube
            End Get
            Set(ByVal value As Tube)
                _out3WayTube = value
            End Set
        End Property

        Public Overrides Sub LoadXml(ByVal parent As XmlElement)
            MyBase.LoadXml(parent)

            ' An empty or missing MasterKey, or a key of zero or less, leaves _master as Nothing;
            ' any other key indexes the fixed compound solenoid valve table. CInt throws on text
            ' that is not numeric.
            Dim sMasterKey As String = XmlTools.GetValue(parent, "MasterKey")
            If sMasterKey.Length > 0 Then
                Dim masterKey As Integer = CInt(sMasterKey)
                If masterKey > 0 Then
                    _master = FixedDatas.CompoundSolenoidValves(masterKey)
                End If
            End If

            ' The shape is always rebuilt from the Shape element, and its image is reassigned by
            ' name.
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"))
            _shape.Image = _ownerCollection.Root.ImageManager.GetImage("compound_solenoid_valve")
            _shape.Tag = Me
        End Sub

        ''' <summary>
        ''' MasterKey is written only when a master is set, which matches the empty-string check in
        ''' LoadXml.
        ''' </summary>
        Public Overrides Sub AppendXml(ByVal parent As XmlElement)

            MyBase.AppendXml(parent)

            If _master IsNot Nothing Then
                XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
            End If

            Dim xe As XmlElement

            If _shape IsNot Nothing Then
                xe = XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(xe)
            End If
        End Sub
    End Class
#End Region
End Namespace
