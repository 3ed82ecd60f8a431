' Represents a branch fitting on a tubing system drawing. It holds its fixed-data master, an image
' shape on the system's page, and flags for outdoor-unit connection, ice thermal storage
' connection and use of the Tees image. Import copies another branch, with or without its shape.
' The XML routines add only the Tees flag to what the base class handles, so the master, the shape
' and both connection flags are not written or read here.
Imports System
Imports System.Drawing
Imports System.Xml
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Belsara.SpgDocumentObjects
Imports Belsara.Utilitys

Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
    <Serializable> Friend Class Branch
        Inherits SpgDocumentCountKeyObjectItemBase(Of Branches, Branch)

#Region "メンバー変数及びメソッド"

#Region "メンバー変数"

        ''マスター

        Private _master As FixedBranch = Nothing
        ''図面オブジェクト
        Private _shape As SdoImageShape = Nothing
        ''室外機接続ラインかどうか
        Private _isConnectOutdoorUnit As Boolean = False
        '展開図用追加
        Private _isConnectIceThermalStorageUnit As Boolean = False
        ' Teesイメージを表示するか
        Private _useTeesImageInRenewal As Boolean = False

#End Region 'メンバー変数

#Region "コンストラクタ"

        ''' <summary>
        ''' Creates a branch with no owner collection and key 0. The shape path of Import reaches
        ''' the page through the owner collection.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing, 0)
        End Sub

        Public Sub New(ByVal ownerCollection As Branches, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

#End Region 'コンストラクタ

#Region "メソッド"

        ''' <summary>
        ''' Imports the shape as well by default.
        ''' </summary>
        Public Overloads Sub Import(ByVal item As Branch)
            Me.Import(item, True)
        End Sub
        Public Overloads Sub Import(ByVal item As Branch, ByVal shapeImport As Boolean)

            MyBase.Import(item)

            Me._master = item.Master

            ' When False, only the base data and the master are copied and the current shape is
            ' left untouched. When True, the shape is created once if missing, overwritten from
            ' item's shape, and tagged back to this branch.
            If shapeImport = True Then
                If (Me._shape Is Nothing) Then

                    Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)

                End If

                Me._shape.Import(item.Shape, False)
                Me._shape.Refresh()
                Me._shape.Tag = Me

            End If

        End Sub

#End Region 'メソッド

#End Region 'メンバー変数及びメソッド

#Region "プロパティー"

        Public Property IsConnectOutdoorUnit() As Boolean
            Get
                Return _isConnectOutdoorUnit
            End Get
            Set(ByVal Value As Boolean)
                _isConnectOutdoorUnit = Value
            End Set
        End Property

        Public Property IsConnectIceThermalStorageUnit() As Boolean
            Get
                Return _isConnectIceThermalStorageUnit
            End Get
            Set(ByVal Value As Boolean)
                _isConnectIceThermalStorageUnit = Value
            End Set
        End Property

        Public Property Master() As FixedBranch
            Get
                Return _master
            End Get
            Set(ByVal Value As FixedBranch)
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

        Public Property UseTeesImage() As Boolean
            Get
                Return _useTeesImageInRenewal
            End Get
            Set(ByVal Value As Boolean)
                _useTeesImageInRenewal = Value
            End Set
        End Property

#End Region 'プロパティー

#Region "IXmlSerializable Interface"

        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            MyBase.LoadXml(parent)

            ' The field and the XML tag have different names. The "UseTeesImage" value feeds
            ' _useTeesImageInRenewal, and AppendXml writes it as Boolean.ToString text.
            _useTeesImageInRenewal = ConvertValue.ToBool(XmlTools.GetValue(parent, "UseTeesImage"))
        End Sub

        Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            MyBase.AppendXml(parent)

            XmlTools.AppendValue(parent, "UseTeesImage", _useTeesImageInRenewal.ToString)
        End Sub

#End Region 'IXmlSerializable Interface

    End Class

End Namespace
