' Defines a document item for a triple branch fitting and the collection that owns those items.
' Each item holds a FixedBranch master, a direction, and an image shape on the tubing system's
' page. Import copies these from another item, LoadXml rebuilds them from an XML element, and
' AppendXml writes them back out. Items reach the page and the image manager through
' _ownerCollection, whose TubingSystem comes from its constructor.
Option Strict On
Option Explicit On
Imports System.Xml
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Belsara.Utilitys.XmlTools

Namespace DocumentObjects
    <Serializable()> _
    Friend Class TripleBranch
        Inherits SpgDocumentCountKeyObjectItemBase(Of TripleBranches, TripleBranch)


        ''' <summary>
        ''' Looked up in FixedDatas.Branches by the MasterKey value on load, and saved as that key.
        ''' </summary>
        Private _master As FixedBranch = Nothing

        Private _shape As SdoImageShape = Nothing
        ''' <summary>
        ''' Stays None until set. When LoadXml picks the image, None gets the left image.
        ''' </summary>
        Private _direction As BranchDirectionKeys = BranchDirectionKeys.None


        Public Sub New(ByVal ownerCollection As TripleBranches, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        Public Overloads Sub Import(ByVal item As TripleBranch)
            Import(item, True)
        End Sub
        ''' <summary>
        ''' The base data, master and direction are always copied, but the shape is copied only when
        ''' shapeImport is True. In that case item.Shape must be set: an existing shape is reused,
        ''' and otherwise a new image shape is added at the source's pin, image and layer. The shape
        ''' is then refreshed and tagged with this item.
        ''' </summary>
        Public Overloads Sub Import(ByVal item As TripleBranch, ByVal shapeImport As Boolean)
            MyBase.Import(item)
            _master = item.Master
            _direction = item.Direction
            If shapeImport = True Then
                If _shape Is Nothing Then _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                _shape.Import(item.Shape, False)
                _shape.Refresh()
                _shape.Tag = Me
            End If

        End Sub


        Public Property Direction() As BranchDirectionKeys
            Get
                Return _direction
            End Get
            Set(ByVal value As BranchDirectionKeys)
                _direction = value
            End Set
        End Property

        ''' <summary>
        ''' None, or any value not listed, gives an empty key. LoadXml does not call this and falls
        ''' back to "triple_left" instead.
        ''' </summary>
        Public Function GetImageKey() As String
            Select Case _direction
                Case BranchDirectionKeys.Left
                    Return "triple_left"
                Case BranchDirectionKeys.Top
                    Return "triple_top"
                Case BranchDirectionKeys.Right
                    Return "triple_right"
                Case BranchDirectionKeys.Bottom
                    Return "triple_bottom"
                Case Else
                    Return ""
            End Select
        End Function

        Public Property Master() As FixedBranch
            Get
                Return _master
            End Get
            Set(ByVal value As FixedBranch)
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

        Public Overrides Sub LoadXml(ByVal parent As XmlElement)
            MyBase.LoadXml(parent)

            ' A missing or empty Direction leaves the current direction as it is. Otherwise the
            ' text is read as the enum's integer value, for example "2" becomes CType(2,
            ' BranchDirectionKeys).
            Dim work As String = GetValue(parent, "Direction")
            If work.Length > 0 Then
                _direction = CType(CInt(work), BranchDirectionKeys)
            End If

            work = GetValue(parent, "MasterKey")
            If work.Length > 0 Then
                Dim key As Integer = CInt(work)
                ' A key of zero or less leaves the master unchanged, so an item saved without a
                ' master reloads without one.
                If key > 0 Then _master = FixedDatas.Branches(key)
            End If

            ' SdoImage用ノード読み込み
            _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent("Shape")), SdoImageShape)

            ' The image is chosen from the direction, not read from the Shape node, so the loaded
            ' picture always matches Direction.
            Dim imageKey As String
            imageKey = ""
            Select Case _direction
                Case BranchDirectionKeys.Top
                    imageKey = "triple_top"
                Case BranchDirectionKeys.Right
                    imageKey = "triple_right"
                Case BranchDirectionKeys.Bottom
                    imageKey = "triple_bottom"
                Case Else
                    imageKey = "triple_left"
            End Select

            ' The image is set only after _shape exists, and the Tag links the shape back to this
            ' item.
            _shape.Image = _ownerCollection.Root.ImageManager.GetImage(imageKey)
            _shape.Tag = Me
        End Sub

        Public Overrides Sub AppendXml(ByVal parent As XmlElement)
            MyBase.AppendXml(parent)

            ' Direction is always written as an integer, which is the form LoadXml parses.
            AppendValue(parent, "Direction", CInt(_direction).ToString)

            ' With no master, the MasterKey node is left out, and LoadXml then skips the lookup.
            If _master IsNot Nothing Then
                AppendValue(parent, "MasterKey", _master.Key.ToString)
            End If

            ' SdoImage用ノード作成
            If _shape IsNot Nothing Then
                ' The shape writes itself into a child "Shape" element, which is the node LoadXml
                ' passes to Shapes.Add.
                Dim sdoElm As XmlElement = AppendElement(parent, "Shape")
                _shape.AppendXml(sdoElm)
            End If

        End Sub

    End Class

    <Serializable()> _
    Friend Class TripleBranches
        Inherits SpgDocumentCountKeyCollectionBase(Of TripleBranches, TripleBranch)

        ''' <summary>
        ''' Marked NonSerialized, so a binary-serialized collection does not carry its tubing system
        ''' reference.
        ''' </summary>
        <NonSerialized()> _
        Private _ts As TubingSystem = Nothing


        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.new(document)
            _objectType = ObjectTypeKeys.トリプル
            _ts = ts
        End Sub

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property
        ''' <summary>
        ''' Each item is built with this collection as owner, which gives it a path to TubingSystem
        ''' and Root.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New TripleBranch(Me, key)
        End Function
    End Class
End Namespace
