' Represents a controller placed on a tubing system's drawing page, holding a number, a set of
' controller addresses and an image shape, plus the keyed collection that creates these
' controllers. LoadXml first resolves the saved tubing system key back to one of the document's
' TubingSystems and only then creates the shape. AppendXml writes the number, key, shape and
' addresses in matching elements.
Imports Belsara.FixedDataObjects
Imports Belsara.Utilitys
Imports Belsara.DrawingObjects
Imports System.Math

Namespace DocumentObjects

    ' システムコントローラー/エラー検出システム
    ' intelligent_controllers

    ''' <summary>
    ''' システムコントローラ オブジェクト
    ''' </summary>
    <Serializable()> _
    Friend Class IntelligentController
        Inherits SpgDocumentCountKeyObjectItemBase(Of IntelligentControllers, IntelligentController)

        ''' <summary>
        ''' Created in the constructor for the owner's document and not reassigned afterwards, so
        ''' LoadXml and AppendXml use it directly.
        ''' </summary>
        Private _addresses As ControllerAddresses = Nothing
        Private _linkUnits As ArrayList = Nothing

        Private _number As Integer = 0
        ''' <summary>通信用ゾーン番号</summary>
        ''' <remarks>2009.12.11 追加</remarks>
        Private _zoneNumber As Integer = 0
        ''' <summary>
        ''' Excluded from binary serialization. LoadXml restores it from TubingSystemKey; otherwise
        ''' it is set through the property.
        ''' </summary>
        <NonSerialized()> _
        Private _tubingSystem As TubingSystem = Nothing

        Private _shape As SdoImageShape = Nothing

        ''' <summary>
        ''' Requires a non-null owner collection, because the addresses are built from its Document.
        ''' </summary>
        Public Sub New(ByVal ownerCollection As IntelligentControllers, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
            Me._addresses = New ControllerAddresses(Me._ownerCollection.Document, Me)
        End Sub

        ''' <summary>
        ''' Shorthand that always imports the shape as well.
        ''' </summary>
        Public Sub Import(ByVal item As IntelligentController)
            Me.Import(item, True)
        End Sub
        ''' <summary>
        ''' Copies the base data and, optionally, the shape, but not the number or the addresses.
        ''' When no shape exists yet, an image shape with key -1 is added to this controller's
        ''' TubingSystem page, so TubingSystem must be set before importing with shapeImport.
        ''' </summary>
        Public Sub Import(ByVal item As IntelligentController, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            If shapeImport = True Then
                If Me._shape Is Nothing Then
                    Me._shape = DirectCast(Me._tubingSystem.SdoPage.Shapes.Add(SdoShapeTypes.イメージ, CType(-1, SdoShapeKeys), -1), SdoImageShape)
                End If
                Me._shape.Import(item.Shape, False)
                Me._shape.Refresh()
                Me._shape.Tag = Me
            End If

        End Sub

        Public Property TubingSystem() As TubingSystem
            Get
                Return Me._tubingSystem
            End Get
            Set(ByVal value As TubingSystem)
                Me._tubingSystem = value
            End Set
        End Property

        Public ReadOnly Property Addresses() As ControllerAddresses
            Get
                Return Me._addresses
            End Get
        End Property

        Public Property Shape() As SdoImageShape
            Get
                Return Me._shape
            End Get
            Set(ByVal value As SdoImageShape)
                Me._shape = value
            End Set
        End Property

        Public Property Number() As Integer
            Get
                Return Me._number
            End Get
            Set(ByVal value As Integer)
                Me._number = value
            End Set
        End Property

        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            Dim addressParent As Xml.XmlElement
            Dim tsKey As Integer

            MyBase.LoadXml(parent)
            Me._number = ConvertValue.ToInt(XmlTools.GetValue(parent, "Number"))

            tsKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "TubingSystemKey"))
            ' The shape is created only when the saved key names an existing tubing system;
            ' otherwise TubingSystem and Shape stay Nothing. The image is always
            ' intelligent_controller and is set before Refresh.
            If Me._ownerCollection.Document.TubingSystems.Contains(tsKey) = True Then
                Me._tubingSystem = Me._ownerCollection.Document.TubingSystems(tsKey)
                Me._shape = DirectCast(Me._tubingSystem.SdoPage.Shapes.Add(parent("Shape")), SdoImageShape)
                Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage("intelligent_controller")
                Me._shape.Tag = Me
                Me._shape.Refresh()
            End If

            ' The Addresses element is optional in the XML. When it is absent, the set built in
            ' the constructor stays as it is.
            addressParent = parent.Item("Addresses")
            If addressParent IsNot Nothing Then
                Me._addresses.LoadXml(addressParent)
            End If

        End Sub

        Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            Dim child As Xml.XmlElement = Nothing

            MyBase.AppendXml(parent)
            XmlTools.AppendValue(parent, "Number", Me._number.ToString)
            ' Written only when TubingSystem is set. LoadXml resolves this key back to the system.
            If Me._tubingSystem IsNot Nothing Then
                XmlTools.AppendValue(parent, "TubingSystemKey", Me._tubingSystem.Key.ToString)
            End If

            If Me._shape IsNot Nothing Then
                child = XmlTools.AppendElement(parent, "Shape")
                Me._shape.AppendXml(child)
            End If

            ' Addresses are written every time, so XML produced here always contains the element
            ' that LoadXml looks for.
            child = XmlTools.AppendElement(parent, "Addresses")
            Me._addresses.AppendXml(child)

        End Sub

    End Class

    ''' <summary>
    ''' システムコントローラー コレクション
    ''' </summary>
    <Serializable()> _
    Friend Class IntelligentControllers
        Inherits SpgDocumentCountKeyCollectionBase(Of IntelligentControllers, IntelligentController)

        Public Sub New(ByVal document As Document)
            MyBase.New(document)
        End Sub

        ''' <summary>
        ''' Items are created bound to this collection, so the controller constructor can reach its
        ''' Document.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New IntelligentController(Me, key)
        End Function

    End Class


End Namespace
