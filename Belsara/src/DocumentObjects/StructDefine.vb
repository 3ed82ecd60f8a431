' Keeps the document objects that hang off a tubing system: keyed collections of solenoid valves
' and system controllers, system-diagram print items, a Temperature value of three summer/winter
' pairs, and the generic base classes the valve and controller types derive from. Every class
' round-trips through AppendXml/LoadXml, and loading resolves references by key. A print detail
' stores only a tubing-system key, and its owning print item then looks up the system. A
' controller finds its system from TubingSystemKey before it rebuilds its shape. A valve places
' its shape on the page of the tubing system its collection was built with.
' SystemDiaglamPrintItem.InitShapes copies the chosen layers of each referenced system's page into
' one print square and groups each system's copies.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Xml
Imports Belsara.DrawingObjects
Imports Belsara.DataObjects
Imports Belsara.DocumentObjects
Imports Belsara.Utilitys
Imports System.Collections.Generic
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule


#Region "CustomCollection"
Namespace DocumentObjects

  ''' <summary>
  ''' Valve collection bound to one tubing system, whose page its valves draw on; the constructor
  ''' sets the object type to 電磁弁 so every item built here copies it in the base item constructor.
  ''' </summary>
  <Serializable()> _
  Friend Class SolenoidValves
    Inherits SpgDocumentCountKeyCollectionBase(Of SolenoidValves, SolenoidValve)

    ''' <summary>
    ''' Binary serialization does not carry this reference, so it is only ever supplied through the
    ''' constructor.
    ''' </summary>
    <NonSerialized()> Private _ts As TubingSystem = Nothing

    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
      MyBase.New(document)
      _objectType = ObjectTypeKeys.電磁弁
      _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem() As TubingSystem
      Get
        Return _ts
      End Get
    End Property

    ''' <summary>
    ''' Builds a valve owned by this collection under the given key; the new item reads its object
    ''' type and tubing system from this collection.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Dim item As Object

      item = New SolenoidValve(Me, key)

      Return item

    End Function

  End Class

  <Serializable()> _
  Friend Class SystemControllers
    Inherits SpgDocumentCountKeyCollectionBase(Of SystemControllers, SystemController)

    ''' <summary>
    ''' No object type is set here, so controllers built by this collection keep
    ''' ObjectTypeKeys.None.
    ''' </summary>
    Public Sub New(ByVal document As Document)
      MyBase.New(document)
    End Sub

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Dim item As Object

      item = New SystemController(Me, key)

      Return item

    End Function
  End Class

  <Serializable()> _
  Partial Friend Class PrintItemDetail

    Private _type As InputModeTypes
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' Filled only by the TubingSystem setter or by LoadXml; the three-argument constructor sets
    ''' _ts but leaves this at 0.
    ''' </summary>
    Private _tsKey As Integer = 0
    Private _point As SdoPoint = Nothing


    Public Sub New()
    End Sub

    Public Sub New(ByVal ts As TubingSystem, ByVal type As InputModeTypes, ByVal pt As SdoPoint)
      _type = type
      _ts = ts
      _point = pt
    End Sub

    Public Property Type As InputModeTypes
      Get
        Return _type
      End Get
      Set(value As InputModeTypes)
        _type = value
      End Set
    End Property

    Public ReadOnly Property TubingSystemKey() As Integer
      Get
        Return _tsKey
      End Get
    End Property

    Public Property TubingSystem() As TubingSystem
      Get
        Return _ts
      End Get
      Set(ByVal value As TubingSystem)
        _ts = value
        ' The key is read from the new value, so assigning Nothing throws a
        ' NullReferenceException.
        _tsKey = _ts.Key
      End Set
    End Property

    Public Property Point As SdoPoint
      Get
        Return _point
      End Get
      Set(value As SdoPoint)
        _point = value
      End Set
    End Property


    ''' <summary>
    ''' Appends a bracketed mode label to the system text, e.g. system text "A" in 操作配線 mode gives
    ''' "A-[操作配線]"; any other mode returns the system text alone, and a missing system throws.
    ''' </summary>
    Public ReadOnly Property Text As String
      Get
        Dim t As String

        t = _ts.Text
        Select Case _type
          Case InputModeTypes.冷媒配管
            t &= "-[冷媒配管]"
          Case InputModeTypes.操作配線
            t &= "-[操作配線]"
          Case InputModeTypes.電源配線
            t &= "-[電源配線]"
        End Select

        Return t
      End Get

    End Property


    ''' <summary>
    ''' Writes the key of the live _ts, not _tsKey, so both _ts and _point must be set.
    ''' </summary>
    Public Sub AppendXml(parent As XmlElement)
      XmlTools.AppendValue(parent, "Type", CInt(_type).ToString)
      XmlTools.AppendValue(parent, "SystemKey", _ts.Key.ToString)
      XmlTools.AppendValue(parent, "PointX", _point.X.ToString)
      XmlTools.AppendValue(parent, "PointY", _point.Y.ToString)
    End Sub

    ''' <summary>
    ''' Reads only the key; the caller must then assign TubingSystem, as
    ''' SystemDiaglamPrintItem.LoadXml does, before Text, AppendXml or InitShapes can use this
    ''' detail.
    ''' </summary>
    Public Sub LoadXml(parent As XmlElement)
      _type = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "Type")), InputModeTypes)
      _tsKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "SystemKey"))
      _point = New SdoPoint(ConvertValue.ToDouble(XmlTools.GetValue(parent, "PointX")), _
                            ConvertValue.ToDouble(XmlTools.GetValue(parent, "PointY")))
    End Sub

  End Class

  ''' <summary>
  ''' One print sheet: a square of BlockCount*200 units per side that gathers layer copies of one or
  ''' more tubing systems, one detail per system placement.
  ''' </summary>
  Friend Class SystemDiaglamPrintItem
    Inherits DocumentDataCountKeyObjectItemBase(Of SystemDiaglamPrintItems, SystemDiaglamPrintItem)
    Private _details As List(Of PrintItemDetail) = Nothing
    ''' <summary>
    ''' The initializer value is replaced by the configured PrintItemBlockCount in the constructor.
    ''' </summary>
    Private _blockCount As Integer = 10
    ''' <summary>
    ''' Changed only by the BlockCount setter; the constructor and LoadXml assign _blockCount
    ''' directly, so Size stays 0×0 until the setter runs.
    ''' </summary>
    Private _size As Size
    Public Sub New(ByVal ownerCollection As SystemDiaglamPrintItems, ByVal key As Integer)
      MyBase.New(ownerCollection, key)

      _details = New List(Of PrintItemDetail)

      _blockCount = SpgDrawingConfig.PrintItemBlockCount

    End Sub

    Public ReadOnly Property Details As List(Of PrintItemDetail)
      Get
        Return _details
      End Get
    End Property

    Public ReadOnly Property Size As Size
      Get
        Return _size
      End Get
    End Property

    Public Property BlockCount As Integer
      Get
        Return _blockCount
      End Get
      Set(value As Integer)
        _blockCount = value
        ' Each block is 200 units, e.g. BlockCount 3 gives a 600×600 size.
        _size.Width = _blockCount * 200
        _size.Height = _blockCount * 200
      End Set
    End Property

    Public Overrides Sub LoadXml(parent As XmlElement)
      MyBase.LoadXml(parent)

      _blockCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "BlockCount"))

      ' A stored 0 falls back to the configured default so the print square never has zero size.
      If _blockCount = 0 Then
        _blockCount = SpgDrawingConfig.PrintItemBlockCount
      End If

      ' The PrintItemDetails element must exist; whitespace and comment nodes are skipped so that
      ' each Item element becomes exactly one detail.
      For Each dele As XmlNode In parent("PrintItemDetails").ChildNodes
        If Not TypeOf dele Is XmlElement Then Continue For
        Dim newItem As New PrintItemDetail
        newItem.LoadXml(dele)
        ' Has to follow newItem.LoadXml, which is what supplies the key; the setter then copies
        ' the key back from the system that was found.
        newItem.TubingSystem = _ownerCollection.Document.TubingSystems(newItem.TubingSystemKey)
        _details.Add(newItem)
      Next

    End Sub

    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
      MyBase.AppendXml(parent)
      XmlTools.AppendValue(parent, "BlockCount", _blockCount.ToString)
      Dim npr As XmlElement

      ' Details are written in list order under one PrintItemDetails element, and LoadXml reads
      ' them back in that same order.
      npr = XmlTools.AppendElement(parent, "PrintItemDetails")
      Dim n As XmlElement
      For Each pid As PrintItemDetail In _details
        n = XmlTools.AppendElement(npr, "Item")
        pid.AppendXml(n)
      Next

    End Sub

    ''' <summary>
    ''' For each detail, copies the matching layers of that system's page into shapes, shifts them
    ''' into place in the print square, and wraps them in a group tagged with the detail; if a page
    ''' is given, those layers are also made visible on it.
    ''' </summary>
    Public Sub InitShapes(ByVal shapes As SdoShapes, Optional ByVal page As SdoPage = Nothing)

      For Each pid As PrintItemDetail In _details
        ' Unit, comment, information and free-text layers are printed for every mode; the Select
        ' adds the layers of the detail's own mode.
        Dim l As New List(Of ReservedLayerKeys)

        l.Add(ReservedLayerKeys.Unit)
        l.Add(ReservedLayerKeys.UnitComment)
        l.Add(ReservedLayerKeys.Information)
        l.Add(ReservedLayerKeys.FreeText)
        Select Case pid.Type
          Case InputModeTypes.冷媒配管
            l.Add(ReservedLayerKeys.RefrigerantTubing)
            l.Add(ReservedLayerKeys.TubingLength)
            l.Add(ReservedLayerKeys.Accessories)
            l.Add(ReservedLayerKeys.Branch)
            l.Add(ReservedLayerKeys.RefrigerantInformation)
            l.Add(ReservedLayerKeys.TubeAccessories)
            l.Add(ReservedLayerKeys.FreeText_RefrigerantTubing)

          Case InputModeTypes.操作配線
            l.Add(ReservedLayerKeys.ControlWiring)
            l.Add(ReservedLayerKeys.Controllers)
            l.Add(ReservedLayerKeys.GroupControlWire)
            l.Add(ReservedLayerKeys.ControlWiringDecoration)
            l.Add(ReservedLayerKeys.FreeText_ControlWiring)

          Case InputModeTypes.電源配線
            l.Add(ReservedLayerKeys.PowerSupplyWiring)
            l.Add(ReservedLayerKeys.PowerSupplyWiringDecoration)
            l.Add(ReservedLayerKeys.FreeText_PowerSupplyWiring)

        End Select

        ' When a page is given, each chosen layer is switched on there so the copied shapes are
        ' displayed.
        If page IsNot Nothing Then
          For Each lk As ReservedLayerKeys In l
            page.Layers(lk).Visible = True
          Next
        End If

        Dim br As SdoRectRegion = pid.TubingSystem.BorderRect
        Dim pt As New SdoPoint(0, 0)

        ' Moves the system's left border X1 onto Point.X, e.g. X1=300 and Point.X=50 give an
        ' offset of -250, so a shape at x 300 lands at 50.
        pt.X = -br.X1 + pid.Point.X
        ' Y is measured back from the square's far edge: with BlockCount 10 (2000 units), Y2=500
        ' and Point.Y=100, a shape at y 500 moves to 1900.
        pt.Y = 200 * _blockCount - br.Y2 - pid.Point.Y

        Dim shs As New SdoShapeCollection
        Dim sh As SdoShape
        Dim dest As SdoShape
        For Each sh In pid.TubingSystem.SdoPage.Shapes
          ' Shapes are copied only when their layer key, cast to ReservedLayerKeys, is in the list
          ' for this detail.
          If l.Contains(CType(sh.LayerKey, ReservedLayerKeys)) = True Then
            dest = shapes.Add(sh.ShapeType)
            ' The copy starts at the source shape's pin, so the offset is added to the copied pin
            ' afterwards.
            dest.Import(sh, False)
            dest.Pin = New SdoPoint(dest.Pin.X + pt.X, dest.Pin.Y + pt.Y)

            ' With colour printing off, line colours on layers 2, 3 and 104 and text colours on
            ' layers 102 and 14 are forced to black; the cast used for each shape type has to
            ' match that type, and types 2 and 3 are left unchanged.
            If _ownerCollection.Root.AppConfig.Print_ColorMode = False Then
              Select Case dest.LayerKey
                Case 2, 3, 104
                  Select Case dest.ShapeType
                    Case 4
                      CType(dest, SdoPolylineShape).LineColor = Color.Black
                    Case 1
                      CType(dest, SdoLineShape).LineColor = Color.Black
                    Case 5
                      CType(dest, SdoRightAnglePolylineShape).LineColor = Color.Black
                    Case 2, 3
                  End Select
                Case 102, 14
                  Select Case dest.ShapeType
                    Case SdoShapeTypes.テキスト
                        CType(dest, SdoTextShape).TextColor = Color.Black
                  End Select
              End Select
            End If
          ' Refreshes after the pin and colour changes and before the shape joins the group
          ' collection.
          dest.Refresh()
          shs.Add(dest)
          End If
        Next

        ' Runs only after every copy is in the collection, so each text copy gets ZOrder(0) once
        ' all the line copies exist.
        For Each sh In shs
          If sh.ShapeType = SdoShapeTypes.テキスト Then
            sh.ZOrder(0)
          End If
        Next

        Dim grp As SdoGroupShape = shapes.AddGroup(shs)
        ' The tag links the drawn group back to its detail.
        grp.Tag = pid

      Next

    End Sub


  End Class
  Friend Class SystemDiaglamPrintItems
    Inherits DocumentDataCountKeyCollectionBase(Of SystemDiaglamPrintItems, SystemDiaglamPrintItem)

    Public Sub New(ByVal document As Document)
      MyBase.New(document)
    End Sub

    ''' <summary>
    ''' Delegates to the base Add and returns the new item typed as SystemDiaglamPrintItem.
    ''' </summary>
    Public Overloads Function Add(ByVal text As String) As SystemDiaglamPrintItem
      Dim item As SystemDiaglamPrintItem = MyBase.Add(text)

      Return item


    End Function

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Dim item As Object

      item = New SystemDiaglamPrintItem(Me, key)

      Return item

    End Function

  End Class

End Namespace

#End Region

#Region "Temperature Class"
''' <summary>
''' Holds three TemperaturePair values, db, wb and rh, each with a summer and a winter figure; the
''' parameterless constructor starts all six figures at 0.
''' </summary>
<Serializable()> _
Public Class Temperature
  Private _db As TemperaturePair = Nothing
  Private _wb As TemperaturePair = Nothing
  Private _rh As TemperaturePair = Nothing
  Public Sub New()
    _db = New TemperaturePair(0, 0)
    _wb = New TemperaturePair(0, 0)
    _rh = New TemperaturePair(0, 0)
  End Sub
  Public Sub New(ByVal dbS As Double, ByVal dbW As Double, ByVal wbS As Double, ByVal wbW As Double, ByVal rhS As Double, ByVal rhW As Double)
    _db = New TemperaturePair(dbS, dbW)
    _wb = New TemperaturePair(wbS, wbW)
    _rh = New TemperaturePair(rhS, rhW)
  End Sub
  Friend Property DB() As TemperaturePair
    Get
      Return _db
    End Get
    Set(ByVal Value As TemperaturePair)
      _db = Value
    End Set
  End Property
  Friend Property WB() As TemperaturePair
    Get
      Return _wb
    End Get
    Set(ByVal Value As TemperaturePair)
      _wb = Value
    End Set
  End Property
  Friend Property RH() As TemperaturePair
    Get
      Return _rh
    End Get
    Set(ByVal Value As TemperaturePair)
      _rh = Value
    End Set
  End Property
  ''' <summary>
  ''' Copies the six figures into this object's own pairs instead of taking item's pair objects, so
  ''' the two Temperatures do not share pairs afterwards.
  ''' </summary>
  Friend Sub Import(ByVal item As Temperature)
    _db.Summer = item.DB.Summer
    _db.Winter = item.DB.Winter
    _wb.Summer = item.WB.Summer
    _wb.Winter = item.WB.Winter
    _rh.Summer = item.RH.Summer
    _rh.Winter = item.RH.Winter
  End Sub

  Private Sub AutoCalc()

  End Sub

  ''' <summary>
  ''' Assigns the raw strings from XmlTools.GetValue to the pair properties and relies on Option
  ''' Strict Off to convert them.
  ''' </summary>
  Public Sub LoadXml(ByVal parent As XmlElement)
    _db.Summer = XmlTools.GetValue(parent, "dbSummer")
    _db.Winter = XmlTools.GetValue(parent, "dbWinter")
    _wb.Summer = XmlTools.GetValue(parent, "wbSummer")
    _wb.Winter = XmlTools.GetValue(parent, "wbWinter")
    _rh.Summer = XmlTools.GetValue(parent, "rhSummer")
    _rh.Winter = XmlTools.GetValue(parent, "rhWinter")
  End Sub
  ''' <summary>
  ''' Element names match those read back by LoadXml.
  ''' </summary>
  Public Sub AppendXml(ByVal parent As XmlElement)
    XmlTools.AppendValue(parent, "dbSummer", _db.Summer.ToString)
    XmlTools.AppendValue(parent, "dbWinter", _db.Winter.ToString)
    XmlTools.AppendValue(parent, "wbSummer", _wb.Summer.ToString)
    XmlTools.AppendValue(parent, "wbWinter", _wb.Winter.ToString)
    XmlTools.AppendValue(parent, "rhSummer", _rh.Summer.ToString)
    XmlTools.AppendValue(parent, "rhWinter", _rh.Winter.ToString)
  End Sub
End Class
#End Region

#Region "External Device"

#Region "Document Classes"

Namespace DocumentObjects

#Region "電磁弁"


  ''' <summary>
  ''' A valve linked to an optional catalogue master and drawn as an image on its collection's
  ''' tubing-system page.
  ''' </summary>
  <Serializable()> Friend Class SolenoidValve
    Inherits SpgDocumentCountKeyObjectItemBase(Of SolenoidValves, SolenoidValve)

    Private _master As FixedSolenoidValve = Nothing
    Private _shape As SdoImageShape = Nothing

    Public Sub New(ByVal ownerCollection As SolenoidValves, ByVal key As Integer)
      MyBase.New(ownerCollection, key)
    End Sub

    Public Overloads Sub Import(ByVal item As SolenoidValve)
      Me.Import(item, True)
    End Sub

    ''' <summary>
    ''' With shapeImport False only the base data and master are copied; with True, an existing
    ''' shape is reused or one is made at item's pin, image and layer, then it takes item's shape
    ''' settings. item.Shape must be set in that case.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As SolenoidValve, ByVal shapeImport As Boolean)
      MyBase.Import(item)

      _master = item.Master

      If shapeImport = True Then
        If _shape Is Nothing Then
          _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
        End If
        _shape.Import(item.Shape, False)
        _shape.Refresh()
        _shape.Tag = Me

      End If
    End Sub

    Public Property Master() As FixedSolenoidValve
      Get
        Return _master
      End Get
      Set(ByVal Value As FixedSolenoidValve)
        _master = Value
      End Set
    End Property

    Public Property Shape() As SdoImageShape
      Get
        Return _shape
      End Get
      Set(ByVal Value As SdoImageShape)
        _shape = Value
      End Set
    End Property


    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
      MyBase.LoadXml(parent)

      Dim masterKey As String = XmlTools.GetValue(parent, "MasterKey")
      ' An empty MasterKey means no master; a non-positive or unknown key also leaves _master
      ' unchanged, and non-numeric text throws in CInt.
      If masterKey.Length > 0 Then
        Dim key As Integer = CInt(masterKey)
        If 0 < key Then
          If FixedDatas.SolenoidValves.Contains(key) = True Then
            _master = FixedDatas.SolenoidValves.Item(key)
          End If
        End If
      End If

      ' The shape is rebuilt on the owning collection's tubing-system page from the Shape element,
      ' then takes the "solenoid_valve" image and a tag pointing back to this valve.
      _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
      _shape.Image = _ownerCollection.Root.ImageManager.GetImage("solenoid_valve")
      _shape.Tag = Me
    End Sub

    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
      MyBase.AppendXml(parent)

      Dim npr As XmlElement

      If _master IsNot Nothing Then
        XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
      End If

      If _shape IsNot Nothing Then
        npr = XmlTools.AppendElement(parent, "Shape")
        _shape.AppendXml(npr)
      End If

    End Sub

  End Class

#End Region

#Region "制御機器"


  ''' <summary>
  ''' A controller that owns its own address list and is drawn as an image on the page of the tubing
  ''' system it is assigned to.
  ''' </summary>
  <Serializable()> Friend Class SystemController
    Inherits SpgDocumentCountKeyObjectItemBase(Of SystemControllers, SystemController)

    Private _addresses As ControllerAddresses = Nothing
    Private _linkUnits As ArrayList = Nothing
    Private _number As Integer = Nothing
    Private _zoneNumber As Integer = 0
    ''' <summary>
    ''' Binary serialization does not carry this reference; LoadXml or the TubingSystem setter
    ''' restores it.
    ''' </summary>
    <NonSerialized()> Private _tubingSystem As TubingSystem = Nothing

    Private _shape As SdoImageShape = Nothing
    Public Sub New(ByVal ownerCollection As SystemControllers, ByVal key As Integer)
      MyBase.New(ownerCollection, key)
      ' The address list is made here from the owning collection's document, so the collection
      ' must not be Nothing.
      _addresses = New ControllerAddresses(_ownerCollection.Document, Me)
    End Sub

    Public Overloads Sub Import(ByVal item As SystemController)
      Me.Import(item, True)
    End Sub
    ''' <summary>
    ''' When this controller has no shape yet, TubingSystem must already be set, because the new
    ''' image shape is added to that system's page.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As SystemController, ByVal shapeImport As Boolean)
      MyBase.Import(item)
      If shapeImport = True Then
        If _shape Is Nothing Then
          _shape = CType(_tubingSystem.SdoPage.Shapes.Add(SdoShapeTypes.イメージ), SdoImageShape)
        End If
        _shape.Import(item.Shape, False)
        _shape.Refresh()
        _shape.Tag = Me

      End If
    End Sub

    Public Property TubingSystem() As TubingSystem
      Get
        Return _tubingSystem
      End Get
      Set(ByVal Value As TubingSystem)
        _tubingSystem = Value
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
      Set(ByVal Value As Integer)
        _number = Value
      End Set
    End Property
    Public Property Shape() As SdoImageShape
      Get
        Return _shape
      End Get
      Set(ByVal Value As SdoImageShape)
        _shape = Value
      End Set
    End Property

    ''' <summary>
    ''' Checks consecutive vertex pairs in order and lets the first segment containing pt decide:
    ''' vertices (5,0)-(5,9) give True, (0,5)-(9,5) False. It is also False with no shape, fewer
    ''' than two vertices, or when pt is on no segment.
    ''' </summary>
    Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
      Dim rt As Boolean = False

      If Shape Is Nothing Then

      Else
        For i As Integer = 0 To Shape.Vertexes.Count - 2
          If SdoTools.PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1)) Then
            rt = (Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X)
            Exit For
          End If
        Next

      End If

      Return rt

    End Function


    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
      MyBase.LoadXml(parent)


      _number = ConvertValue.ToInt(XmlTools.GetValue(parent, "Number"))

      ' An unknown or missing key leaves both _tubingSystem and _shape Nothing, and the Shape
      ' element is then never read.
      Dim tsKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "TubingSystemKey"))


      If _ownerCollection.Document.TubingSystems.Contains(tsKey) = True Then
        _tubingSystem = _ownerCollection.Document.TubingSystems(tsKey)
        _shape = CType(_tubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
        _shape.Image = _ownerCollection.Root.ImageManager.GetImage("system_controller")
        _shape.Tag = Me
        _shape.Refresh()
      End If

      Dim apr As XmlElement

      ' The Addresses element is optional on load; the address list created in the constructor
      ' stays as it is when it is absent.
      apr = parent.Item("Addresses")
      If apr IsNot Nothing Then
        _addresses.LoadXml(apr)
      End If

    End Sub

    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
      MyBase.AppendXml(parent)

      Dim npr As XmlElement = Nothing

      XmlTools.AppendValue(parent, "Number", _number.ToString)
      ' Written only when _tubingSystem is set, which LoadXml does only for a known key.
      If _tubingSystem IsNot Nothing Then
        XmlTools.AppendValue(parent, "TubingSystemKey", _tubingSystem.Key.ToString)
      End If

      If _shape IsNot Nothing Then
        npr = XmlTools.AppendElement(parent, "Shape")
        _shape.AppendXml(npr)
      End If

      ' Addresses are always written, even when the list holds no entries.
      npr = XmlTools.AppendElement(parent, "Addresses")
      _addresses.AppendXml(npr)

    End Sub

  End Class

#End Region

  ''' <summary>
  ''' Shared collection base for valves and controllers; the object type set by a derived collection
  ''' is copied into each item as it is built.
  ''' </summary>
  <Serializable()> _
  Friend MustInherit Class SpgDocumentCountKeyCollectionBase(Of TCollection As SpgDocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As SpgDocumentCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits DocumentCountKeyCollectionBase(Of TCollection, TItem)

#Region "Collection Base Implements"

    Protected _objectType As ObjectTypeKeys = ObjectTypeKeys.None

    Public Sub New(ByVal document As Document)
      ' Keys start at 1 unless another start key is passed.
      Me.New(document, 1)
    End Sub

    Public Sub New(ByVal document As Document, ByVal startKey As Integer)
      MyBase.New(document, startKey)
    End Sub

    Public Overloads Overrides Sub Dispose()
      ' The base Dispose runs only while the inherited disposed flag is still False.
      If disposed = False Then
        MyBase.Dispose()
      End If
    End Sub

    Public ReadOnly Property ObjectType() As ObjectTypeKeys
      Get
        Return _objectType
      End Get
    End Property

#End Region

  End Class

  ''' <summary>
  ''' Shared item base that stores the object type copied from the owner, plus separate in/out lists
  ''' for ordinary and PW connections.
  ''' </summary>
  <Serializable()> Friend MustInherit Class SpgDocumentCountKeyObjectItemBase(Of TCollection As SpgDocumentCountKeyCollectionBase(Of TCollection, TItem), TItem As SpgDocumentCountKeyObjectItemBase(Of TCollection, TItem))
    Inherits DocumentCountKeyObjectItemBase(Of TCollection, TItem)

#Region "Base Class Implements"

    Protected _objectType As ObjectTypeKeys = ObjectTypeKeys.None
    Protected _inItems As ArrayList = Nothing
    Protected _outItems As ArrayList = Nothing
    Protected _pwInItems As ArrayList = Nothing
    Protected _pwOutItems As ArrayList = Nothing

    Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
      MyBase.New(ownerCollection, key)

      ' With no owner the object type stays None; the four lists are created in either case.
      If ownerCollection Is Nothing Then
      Else
        _objectType = ownerCollection.ObjectType
      End If
      _inItems = New ArrayList
      _outItems = New ArrayList
      _pwInItems = New ArrayList
      _pwOutItems = New ArrayList
    End Sub

    Public ReadOnly Property ObjectType() As ObjectTypeKeys
      Get
        Return _objectType
      End Get
    End Property
    Public ReadOnly Property InItems() As ArrayList
      Get
        Return _inItems
      End Get

    End Property
    Public ReadOnly Property OutItems() As ArrayList
      Get
        Return _outItems
      End Get
    End Property
    ''' <summary>
    ''' Counts only the ordinary in and out lists; PW links are counted separately by
    ''' PWConnectedItemCount.
    ''' </summary>
    Public Overridable ReadOnly Property ConnectedItemCount() As Integer
      Get
        Return _inItems.Count + _outItems.Count
      End Get
    End Property

    Public ReadOnly Property PWInItems() As ArrayList
      Get
        Return _pwInItems
      End Get

    End Property
    Public ReadOnly Property PWOutItems() As ArrayList
      Get
        Return _pwOutItems
      End Get
    End Property

    Public Overridable ReadOnly Property PWConnectedItemCount() As Integer
      Get
        Return _pwInItems.Count + _pwOutItems.Count
      End Get
    End Property

    ''' <summary>
    ''' Fits the image's aspect ratio into an 80-wide box when it is wider than tall, otherwise a
    ''' 60-high box: 200×100 becomes 80×40, 100×200 becomes 30×60, and a square becomes 60×60.
    ''' </summary>
    Public Sub ResetImageShapeSize(ByVal shape As SdoImageShape)
      With shape
        If .Image.Width > .Image.Height Then
          .Width = 80
          .Height = 80 * (.Image.Height / .Image.Width)
        Else
          .Height = 60
          .Width = 60 * (.Image.Width / .Image.Height)
        End If
        .Refresh()
      End With


    End Sub

#End Region
  End Class
End Namespace


#End Region

#End Region
