' Represents a header joint on a tubing system page: an optional master record from the fixed
' header joint data plus an image shape tagged back to the joint. Import copies the master and, by
' default, the shape. LoadXml rebuilds both from XML, choosing the image by the shape's width, and
' AppendXml writes only what is set.
Namespace DocumentObjects

    '''<summary>Document保存対象HeaderJoint</summary>
    <Serializable()> Friend Class HeaderJoint
        Inherits SpgDocumentCountKeyObjectItemBase(Of HeaderJoints, HeaderJoint)


#Region "Initializeルーチン"

        Public Sub New(ByVal ownerCollection As HeaderJoints, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

#End Region

#Region " Public Methods	"

        '''<summary>内容コピー</summary>
        Public Overloads Sub Import(ByVal item As HeaderJoint)
            Import(item, True)
        End Sub

        '''<summary>内容コピー</summary>
        Public Overloads Sub Import(ByVal item As HeaderJoint, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            ' The master is copied whether or not the shape is.
            _master = item.Master

            If shapeImport Then
                If _shape Is Nothing Then
                    ' A missing shape is created on the owner collection's tubing system page at
                    ' the source's pin, image and layer, and Import then copies the rest.
                    _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                End If
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me
            End If
        End Sub

#End Region

#Region " Public Properties"

        Public Property Master() As Belsara.FixedDataObjects.FixedHeaderJoint
            Get
                Return _master
            End Get
            Set(ByVal Value As Belsara.FixedDataObjects.FixedHeaderJoint)
                _master = Value
            End Set
        End Property

        Public Property Shape() As Belsara.DrawingObjects.SdoImageShape
            Get
                Return _shape
            End Get
            Set(ByVal Value As Belsara.DrawingObjects.SdoImageShape)
                _shape = Value
            End Set
        End Property

#End Region

#Region " Public Methods for document special "
        '''<summary>Xml設定読み込み</summary>
        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            MyBase.LoadXml(parent)

            Dim buf As String = Utilitys.XmlTools.GetValue(parent, "MasterKey")
            ' An empty MasterKey leaves the master unset; a non-empty value goes through CInt, and
            ' only positive keys are looked up.
            If buf.Length > 0 Then
                Dim masterKey As Integer = CInt(buf)
                If masterKey > 0 Then
                    _master = Belsara.FixedDataObjects.FixedDatas.HeaderJoints(masterKey)
                End If
            End If

            ' The shape is rebuilt from the Shape child on every load, whether or not a master was
            ' found.
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"))
            ' The image follows the shape width: a width of 120 gives header_double, while 80 or
            ' less gives header_single.
            If _shape.Width > 80 Then
                _shape.Image = _ownerCollection.Root.ImageManager.GetImage("header_double") 'masterImageKeys.ダブル
            Else
                _shape.Image = _ownerCollection.Root.ImageManager.GetImage("header_single") 'masterImageKeys.シングル
            End If
            _shape.Tag = Me
        End Sub

        '''<summary>Xml設定保存</summary>
        Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            MyBase.AppendXml(parent)

            ' The master key is written only when a master is set, so LoadXml then finds an empty
            ' value and leaves the master unset.
            If Not _master Is Nothing Then
                Utilitys.XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
            End If

            If Not _shape Is Nothing Then
                Dim child As System.Xml.XmlElement = Utilitys.XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(child)
            End If
        End Sub
#End Region

#Region "Condition Declarations"
        Private _master As Belsara.FixedDataObjects.FixedHeaderJoint = Nothing
        Private _shape As Belsara.DrawingObjects.SdoImageShape = Nothing
#End Region

    End Class

End Namespace
