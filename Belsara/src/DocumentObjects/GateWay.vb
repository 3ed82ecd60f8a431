' Represents a gateway placed on a tubing system's drawing page, paired with an image shape tagged
' back to it. Import copies another gateway and, by default, its shape onto this gateway's page.
' LoadXml relinks the gateway to a tubing system by key and rebuilds the shape, and AppendXml
' writes that key and the shape for the next load.
Namespace DocumentObjects

    '''<summary>GateWay</summary>
    <Serializable()> Friend Class GateWay
        Inherits SpgDocumentCountKeyObjectItemBase(Of GateWays, GateWay)

        Public Sub New(ByVal ownerCollection As GateWays, ByVal key As Integer)
            MyBase.New(ownerCollection, key)

        End Sub

#Region " Public Methods "
        '''<summary>内容コピー</summary>
        Public Overloads Sub Import(ByVal item As GateWay)
            ' The one-argument form always copies the shape too.
            Import(item, True)
        End Sub

        '''<summary>内容コピー</summary>
        Public Overloads Sub Import(ByVal item As GateWay, ByVal shapeImport As Boolean)
            MyBase.Import(item)

            If shapeImport Then
                If _shape Is Nothing Then
                    ' Uses this gateway's own tubing system, which Import does not copy from the
                    ' source, so it must already be set when no shape exists yet.
                    _shape = _tubingSystem.SdoPage.Shapes.Add(Belsara.DrawingObjects.SdoShapeTypes.イメージ)
                End If
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                ' Points the shape back to this gateway, as LoadXml also does.
                _shape.Tag = Me
            End If
        End Sub

#End Region

#Region " Public Properties "
        Public Property TubingSystem() As TubingSystem
            Get
                Return _tubingSystem
            End Get
            Set(ByVal Value As TubingSystem)
                _tubingSystem = Value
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
        ''' <summary>
        ''' Checks each pair of consecutive vertices and takes the first segment that PointOnLine
        ''' reports the point on; the result is True when that segment's two vertices share X.
        ''' Example: with vertices (0,0), (0,100), (50,100), point (0,40) lies on the first,
        ''' vertical segment, so True; point (20,100) lies on the second, so False. No shape, fewer
        ''' than two vertices or no matching segment gives False.
        ''' </summary>
        Public Function IsVertical(ByVal pt As Belsara.DrawingObjects.SdoPoint) As Boolean
            Dim cVertical As Boolean = False

            If Not _shape Is Nothing Then    '追加 '11/12/05
                For index As Integer = 0 To _shape.Vertexes.Count - 2
                    If Belsara.DrawingObjects.SdoTools.PointOnLine(pt, _shape.Vertexes.Item(index), _shape.Vertexes.Item(index + 1)) Then
                        cVertical = _shape.Vertexes.Item(index).X = _shape.Vertexes.Item(index + 1).X
                        Exit For
                    End If
                Next
            End If

            Return cVertical
        End Function

#End Region

#Region " Public Methods for document special "
        '''<summary>Xml設定読み込み</summary>
        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            MyBase.LoadXml(parent)

            Dim tsNo As Integer = Utilitys.ConvertValue.ToInt(Utilitys.XmlTools.GetValue(parent, "TubingSystemKey"))

            ' A key not found in the document's tubing systems leaves both the tubing system and
            ' the shape unset.
            If _ownerCollection.Document.TubingSystems.Contains(tsNo) Then
                _tubingSystem = _ownerCollection.Document.TubingSystems(tsNo)

                _shape = _tubingSystem.SdoPage.Shapes.Add(parent("Shape"))
                ' The image is not read from the file; it is set from the image manager on every
                ' load.
                _shape.Image = _ownerCollection.Root.ImageManager.GetImage("ammy_adapter") '"ammy_adapter"
                _shape.Tag = Me
                _shape.Refresh()
            End If
        End Sub

        '''<summary>Xml設定保存</summary>
        Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            MyBase.AppendXml(parent)

            ' The TubingSystem key is what LoadXml uses to link the gateway back to its system.
            ' It is written only when the tubing system is set.
            If Not _tubingSystem Is Nothing Then
                Utilitys.XmlTools.AppendValue(parent, "TubingSystemKey", _tubingSystem.Key.ToString)
            End If

            If Not _shape Is Nothing Then
                Dim child As System.Xml.XmlElement = Utilitys.XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(child)
            End If
        End Sub
#End Region

#Region "Condition Declarations"
        Private _linkUnits As ArrayList = Nothing
        Private _zoneNumber As Integer = 0
        <NonSerialized()> Private _tubingSystem As TubingSystem = Nothing
        Private _shape As Belsara.DrawingObjects.SdoImageShape = Nothing


#End Region

    End Class
End Namespace
