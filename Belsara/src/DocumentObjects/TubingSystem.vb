' Holds a tubing system's cleanless piping kits and text comments as keyed collections, each item
' owning a shape on that system's drawing page. Each collection keeps its TubingSystem, which
' items reach through their owner collection to add shapes to SdoPage and, for comments, to find
' their owner unit or tube by key. Import copies another item's values and, when asked, creates or
' updates this item's shape. AppendXml and LoadXml write and rebuild an item, including its shape
' from a Shape child element. Each shape's Tag is set to its item so the shape leads back to it.
Imports Belsara.DrawingObjects
Imports System.Xml
Imports System.Xml.XPath
Imports System.Data.OleDb
Imports Talvato.Common
Imports Talvato.SpgGlobalModule
Imports Belsara.Utilitys
Imports Talvato.CalculationObjects
Imports System.Drawing.Imaging

Namespace DocumentObjects

    ' ********************************************************************************
    '　クリーンレス配管キットコレクション
    ' ********************************************************************************
    <Serializable()> _
    Class CleanlessPipingKits
        Inherits SpgDocumentCountKeyCollectionBase(Of CleanlessPipingKits, CleanlessPipingKit)

        ''' <summary>
        ''' Excluded from serialization, so after deserialization TubingSystem returns Nothing and
        ''' items cannot reach the page through it.
        ''' </summary>
        <NonSerialized()> _
        Private _ts As TubingSystem = Nothing

        Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            _objectType = ObjectTypeKeys.内蔵式洗浄レス配管キット
            _ts = ts
        End Sub

        ''' <summary>　ツリーインスタンスを取得 </summary>
        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property


        ''' <summary>
        ''' Binds each new kit to this collection, so its shape goes onto this collection's system
        ''' page.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New CleanlessPipingKit(Me, key)
        End Function

    End Class

    ' ********************************************************************************
    '　クリーンレス配管キットクラス
    ' ********************************************************************************
    <Serializable()> _
    Class CleanlessPipingKit
        Inherits SpgDocumentCountKeyObjectItemBase(Of CleanlessPipingKits, CleanlessPipingKit)

        Private _master As Belsara.FixedDataObjects.FixedCleanlessPipingKit = Nothing
        Private _shape As SdoImageShape = Nothing
        ''' <summary>
        ''' AppendXml does not write this key, so it is not restored from XML.
        ''' </summary>
        Private _outdoorUnitKey As Integer = 0

        Sub New(ByVal ownerCollection As CleanlessPipingKits, ByVal key As Integer)
            MyBase.new(ownerCollection, key)
        End Sub


        ''' <summary> オブジェクトから値を取得</summary>
        Public Overloads Sub Import(ByVal item As CleanlessPipingKit)
            Import(item, True)
        End Sub

        Public Overloads Property ObjectType() As ObjectTypeKeys
            Set(ByVal Value As ObjectTypeKeys)
                _objectType = Value
            End Set
            Get
                Return _objectType
            End Get
        End Property

        ''' <summary> オブジェクトから値を取得 </summary>
        Public Overloads Sub Import(ByVal item As CleanlessPipingKit, ByVal shapeImport As Boolean)
            ' Takes the source's master. With shapeImport, a missing shape is first added at the
            ' source's pin, image and layer; then the source shape's settings are copied onto it
            ' and its Tag points back to this kit. With shapeImport False, the shape is left as it
            ' is.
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

        Public Property Master() As Belsara.FixedDataObjects.FixedCleanlessPipingKit
            Get
                Return _master
            End Get
            Set(ByVal Value As Belsara.FixedDataObjects.FixedCleanlessPipingKit)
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

        Public Property OutdoorUnitKey() As Integer
            Get
                Return _outdoorUnitKey
            End Get
            Set(ByVal Value As Integer)
                _outdoorUnitKey = Value
            End Set
        End Property

        Public  Overloads Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            Dim value As String

            MyBase.LoadXml(parent)

            ' A missing, empty or non-positive MasterKey leaves the current master unchanged; a
            ' non-numeric value makes CInt throw.
            value = XmlTools.GetValue(parent, "MasterKey")
            If value.Length > 0 Then
                Dim masterKey = CInt(value)
                If masterKey > 0 Then
                    _master = Belsara.FixedDataObjects.FixedDatas.CleanlessPipingKits(masterKey)
                End If
            End If

            ' The shape is rebuilt from the Shape child on this system's page, so the owning
            ' collection's TubingSystem must be set.
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(CType(parent("Shape"), XmlElement)), SdoImageShape)


            ''ブランチキットが、クリーンレス配管キットと識別できるようにイメージを設定する。
            _shape.Image = _ownerCollection.Root.ImageManager.GetImage("cleanless_pipingkit")
            _shape.Tag = Me

        End Sub

        Public  Overloads Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            Dim shapeElement As XmlElement

            MyBase.AppendXml(parent)

            ''デフォルトのキットマスタを覚える
            If _master IsNot Nothing Then
                ' MasterKey and Shape are written only when present; LoadXml accepts a missing
                ' MasterKey but always reads Shape.
                XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
            End If
            If _shape IsNot Nothing Then
                shapeElement = XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(shapeElement)
            End If

        End Sub

    End Class

    <Serializable()> _
    Class Comments
        Inherits SpgDocumentCountKeyCollectionBase(Of Comments, Comment)

        <NonSerialized()> _
        Private _ts As TubingSystem = Nothing

        Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            _objectType = ObjectTypeKeys.ヘッダー
            _ts = ts
        End Sub

        ''' <summary>　ツリーインスタンスを取得 </summary>
        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New Comment(Me, key)
        End Function

    End Class

    ''' <summary>
    ''' コメントクラス
    ''' </summary>
    <Serializable()> _
    Class Comment
        Inherits SpgDocumentCountKeyObjectItemBase(Of Comments, Comment)

        Private _shape As SdoTextShape = Nothing
        ''' <summary>
        ''' LoadXml restores this as an outdoor unit, ice thermal storage unit, indoor unit or tube;
        ''' the setter accepts any object.
        ''' </summary>
        Private _ownerObject As Object = Nothing
        ''' <summary>
        ''' The comment's role, such as a tube's length text or the system's name, which LoadXml
        ''' uses to attach the comment to its owner.
        ''' </summary>
        Private _status As CommentStatusKeys = CommentStatusKeys.Normal

        Sub New(ByVal ownerCollection As Comments, ByVal key As Integer)

            MyBase.New(ownerCollection, key)
            _status = CommentStatusKeys.Normal
        End Sub

        Public Overloads Sub Import(ByVal item As Comment, ByVal shapeImport As Boolean)

            ' Copies base values and status but not the owner object. A new text shape starts
            ' empty at the source's pin before the source shape's settings are imported onto it.
            MyBase.Import(item)
            _status = item.Status

            If shapeImport Then

                If _shape Is Nothing Then
                    _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddText(item.Shape.Pin.X, item.Shape.Pin.Y, "", -1)
                End If
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me

            End If

        End Sub

        Public Property OwnerObject() As Object
            Get
                Return _ownerObject
            End Get
            Set(ByVal Value As Object)
                _ownerObject = Value
            End Set
        End Property

        Public Property Shape() As SdoTextShape
            Get
                Return _shape
            End Get
            Set(ByVal Value As SdoTextShape)
                _shape = Value
            End Set
        End Property

        ''' <summary>　状態を示すKEY[CommentStatusKeys]を取得または設定 </summary>
        Public Property Status() As CommentStatusKeys
            Get
                Return _status
            End Get
            Set(ByVal Value As CommentStatusKeys)
                _status = Value
            End Set
        End Property

        Public  Overloads Overrides Sub LoadXml(ByVal parent As XmlElement)

            Dim stg As String
            Dim ownerType As ObjectTypeKeys
            Dim id As Integer

            MyBase.LoadXml(parent)

            ' Status is read first because the tube branch below picks the tube's text slot from
            ' it.
            _status = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "CommentStatusKey")), CommentStatusKeys)

            '' 所属オブジェクトの復元
            _ownerObject = Nothing
            stg = XmlTools.GetValue(parent, "OwnerObjectTypeKey")
            ownerType = ObjectTypeKeys.None
            ' The owner is restored only when both type and key are present and the key exists in
            ' the matching collection of this system, so those collections must already be loaded;
            ' otherwise it stays Nothing.
            If stg.Length > 0 Then
                ownerType = CType(CInt(stg), ObjectTypeKeys)
                stg = XmlTools.GetValue(parent, "OwnerObjectKey")
                If stg.Length > 0 Then

                    id = CInt(stg)
                    Select Case ownerType
                        Case ObjectTypeKeys.室外機
                            If _ownerCollection.TubingSystem.OutdoorUnits.Contains(id) = True Then
                                _ownerObject = _ownerCollection.TubingSystem.OutdoorUnits.Item(id)
                            End If
                        Case ObjectTypeKeys.氷蓄熱ユニット
                            If _ownerCollection.TubingSystem.IceThermalStorageUnits.Contains(id) = True Then
                                _ownerObject = _ownerCollection.TubingSystem.IceThermalStorageUnits.Item(id)
                            End If
                        Case ObjectTypeKeys.室内機
                            If _ownerCollection.TubingSystem.IndoorUnits.Contains(id) = True Then
                                _ownerObject = _ownerCollection.TubingSystem.IndoorUnits.Item(id)
                            End If
                        Case ObjectTypeKeys.配管

                            If _ownerCollection.TubingSystem.Tubes.Contains(id) = True Then
                                _ownerObject = _ownerCollection.TubingSystem.Tubes.Item(id)

                                ''代入先コメントによって切り替える 


                                Select Case Me.Status
                                    ' Renewal gas, liquid and discharge statuses fill their own
                                    ' slots on the tube; every other status, length text included,
                                    ' goes to SizeText.
                                    Case CommentStatusKeys.Tube_LengthText
                                        CType(_ownerObject, Tube).SizeText = Me
                                    Case CommentStatusKeys.Tube_RenewalGaz
                                        CType(_ownerObject, Tube).GazSizeText = Me
                                    Case CommentStatusKeys.Tube_RenewalLiquid
                                        CType(_ownerObject, Tube).LiquidSizeText = Me
                                    Case CommentStatusKeys.Tube_RenewalDischarge
                                        CType(_ownerObject, Tube).DischargeText = Me
                                    Case Else
                                        CType(_ownerObject, Tube).SizeText = Me
                                End Select

                            End If
                    End Select

                End If
            End If

            ' A TS_Name comment becomes the system's name comment whether or not an owner was
            ' found.
            If _status = CommentStatusKeys.TS_Name Then
                Me.OwnerCollection.TubingSystem.NameComment = Me
            End If

            _shape = CType(CType(_ownerCollection, Comments).TubingSystem.SdoPage.Shapes.Add(CType(parent("Shape"), XmlElement)), SdoTextShape)
            _shape.Tag = Me
        End Sub

        Public  Overloads Overrides Sub AppendXml(ByVal parent As XmlElement)

            Dim shapeElement As XmlElement
            Dim ownerType As ObjectTypeKeys

            MyBase.AppendXml(parent)

            XmlTools.AppendValue(parent, "CommentStatusKey", CInt(_status).ToString)
            ' The type key is written for any owner, but an owner key only for the four types
            ' LoadXml can resolve. An owner of another type is saved as a type only and comes back
            ' as Nothing.
            If _ownerObject IsNot Nothing Then
                ownerType = GetObjectType(_ownerObject)
                XmlTools.AppendValue(parent, "OwnerObjectTypeKey", CInt(ownerType).ToString)

                Select Case ownerType
                    Case ObjectTypeKeys.室外機
                        XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, OutdoorUnit).Key.ToString)
                    Case ObjectTypeKeys.氷蓄熱ユニット
                        XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, IceThermalStorageUnit).Key.ToString)

                    Case ObjectTypeKeys.室内機
                        XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, IndoorUnit).Key.ToString)
                    Case ObjectTypeKeys.配管
                        XmlTools.AppendValue(parent, "OwnerObjectKey", CType(_ownerObject, Tube).Key.ToString)

                End Select
            End If

            If _shape IsNot Nothing Then
                shapeElement = XmlTools.AppendElement(parent, "Shape")
                _shape.AppendXml(shapeElement)
            End If
        End Sub


    End Class
End Namespace
