' Represents an ice thermal storage unit on a tubing system page: a room name, a drawing number,
' an optional master from the fixed unit data and an image shape tagged back to the unit. Import
' copies the shape by default and then the master. LoadXml rebuilds the fields and the shape,
' taking the image key from the master, and AppendXml writes them back. BlockIndex maps the shape
' position to a grid cell of 200 units.
Imports System.ComponentModel

Namespace DocumentObjects

    '''<summary>Document保存対象IceThermalStorageUnit</summary>
    <Serializable()> Friend Class IceThermalStorageUnit
        Inherits SpgDocumentCountKeyObjectItemBase(Of IceThermalStorageUnits, IceThermalStorageUnit)


#Region "Initializeルーチン"

        Public Sub New(ByVal ownerCollection As IceThermalStorageUnits, ByVal key As Integer)
            MyBase.New(ownerCollection, key)

        End Sub

#End Region

#Region " Public Methods"
        '''<summary>内容コピー</summary>
        Public Overloads Sub Import(ByVal item As IceThermalStorageUnit)
            Import(item, True)
        End Sub

        '''<summary>内容コピー</summary>
        Public Overloads Sub Import(ByVal item As IceThermalStorageUnit, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            If shapeImport Then
                If _shape Is Nothing Then
                    ' When this unit has no shape yet, one is created on the owner collection's
                    ' tubing system page at the source's pin, image and layer before the remaining
                    ' shape data is copied.
                    _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                End If
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me
            End If

            ' The master is copied even when the shape is not.
            _master = item.Master
        End Sub

#End Region

#Region " Public Properties"

        Public Property Master() As Belsara.FixedDataObjects.FixedIceThermalStorageUnit
            Get
                Return _master
            End Get
            Set(ByVal Value As Belsara.FixedDataObjects.FixedIceThermalStorageUnit)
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

        '''<summary>登録ブロックインデックス位置</summary>
        Public Overloads ReadOnly Property BlockIndex() As Point
            Get
                Dim blockX As Integer = 0
                Dim blockY As Integer = 0
                If Not _shape Is Nothing Then
                    ' CInt rounds the pin coordinates and the backslash operator divides by 200,
                    ' dropping the remainder toward zero. Example: pin (450, 199.6) gives 450 and
                    ' 200, so the cell is (2, 1); pin (-150, 30) maps to (0, 0), the same cell as
                    ' a unit with no shape.
                    blockX = CInt(_shape.Pin.X) \ 200
                    blockY = CInt(_shape.Pin.Y) \ 200
                End If
                Return New Point(blockX, blockY)
            End Get
        End Property

        '''<summary>型名</summary>
        Public Property RoomName() As String
            Get
                Return _roomName
            End Get
            Set(ByVal Value As String)
                _roomName = Value
            End Set
        End Property

        Public Property DrawingNumber() As String
            Get
                Return _drawingNumber
            End Get
            Set(ByVal Value As String)
                _drawingNumber = Value
            End Set
        End Property
#End Region

#Region " Public Methods for document special "
        '''<summary>Xml設定読み込み</summary>
        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            MyBase.LoadXml(parent)
            _roomName = Utilitys.XmlTools.GetValue(parent, "RoomName")
            _drawingNumber = Utilitys.XmlTools.GetValue(parent, "DrawingNo")
            ' A missing or non-numeric MasterKey reads as 0. A key of 0, or one not in the
            ' fixed data, leaves the master unset.
            Dim masterKey As Integer = CInt(Val(Utilitys.XmlTools.GetValue(parent, "MasterKey")))
            ' Val reads only the leading number, so text such as "12abc" gives 12, and CInt then
            ' rounds any fractional value.
            If masterKey > 0 AndAlso Belsara.FixedDataObjects.FixedDatas.IceThermalStorageUnits.Contains(masterKey) Then
                _master = Belsara.FixedDataObjects.FixedDatas.IceThermalStorageUnits(masterKey)
            End If
            ' The shape is always rebuilt from the Shape child, even when the master is unset and
            ' no image can be chosen.
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape"))
            ' The image key comes from the master, so the image is set only when the master
            ' resolved.
            If Not _master Is Nothing Then
                _shape.Image = _ownerCollection.Root.ImageManager.GetImage(_master.ImageKey)
            End If
            _shape.Tag = Me
        End Sub

        '''<summary>Xml設定保存</summary>
        Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            MyBase.AppendXml(parent)
            ' Room name and drawing number are written on every save, even when empty.
            Utilitys.XmlTools.AppendValue(parent, "RoomName", _roomName)
            Utilitys.XmlTools.AppendValue(parent, "DrawingNo", _drawingNumber)
            ' Without a master no MasterKey is written, and LoadXml then reads the key as 0.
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
        Private _roomName As String = ""
        Private _drawingNumber As String = ""
        Private _master As Belsara.FixedDataObjects.FixedIceThermalStorageUnit = Nothing
        Private _shape As Belsara.DrawingObjects.SdoImageShape = Nothing
#End Region

    End Class

End Namespace
