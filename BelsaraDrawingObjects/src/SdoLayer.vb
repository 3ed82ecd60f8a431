' A layer entry kept in an SdoLayers collection under an integer key. It carries the flags for
' display, function points, editing, point search and printing, plus a draw color, a background
' flag and a user Tag. Root, Page and Shapes are read through the owning collection each time they
' are accessed. CanEdit and CanPointSearch each require Visible together with one other flag.
' Import, the XML pair and byte serialization move the layer's values between instances and
' formats.
Imports System.Drawing
Imports Belsara.DrawingObjects.BaseCollections
Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys

''' <summary>
''' レイヤーの基本をコレクションに格納します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoLayer
    Inherits DataCountKeyObjectItemBase(Of SdoLayers, SdoLayer)


    Public GroupName As String = "" '名前
    Public Visible As Boolean = True '表示
    Public FunctionPointsVisible As Boolean = True '関数ポイント表示
    Public Enabled As Boolean = True '有効
    Public PointSearch As Boolean = True '検索対象
    Public DrawColor As Color = Color.Empty
    Public Printed As Boolean = True '印刷＝＝表示という解釈に統一する
    Public Background As Boolean = False '印刷色(モノクロ)のモードで、マスタレイヤの色を利用する

    '読み込み専用ユーザータグ
    Public Tag As Object = Nothing

    ''' <summary>
    ''' インスタンスを作成します。
    ''' </summary>
    ''' <param name="ownerCollection">所属するコレクション</param>
    ''' <param name="key">キー</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As SdoLayers, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        ' The constructor replaces the field's empty default with a fixed starting group name.
        GroupName = "新しいグループ"

    End Sub

    Public ReadOnly Property Root() As SdoRoot
        Get
            Return _ownerCollection.Root
        End Get
    End Property

    Public ReadOnly Property Page() As SdoPage
        Get
            Return _ownerCollection.Page
        End Get
    End Property

    Public ReadOnly Property Shapes() As SdoShapes
        Get
            Return _ownerCollection.Shapes
        End Get
    End Property


    ''' <summary>
    ''' レイヤー情報を読み込む
    ''' </summary>
    ''' <param name="item">読み込み元</param>
    ''' <remarks></remarks>
    Public Overrides Sub Import(ByVal item As SdoLayer)
        MyBase.Import(item)

        With item
            Me.GroupName = .GroupName
            Me.Visible = .Visible
            Me.FunctionPointsVisible = .FunctionPointsVisible
            Me.Enabled = .Enabled
            Me.PointSearch = .PointSearch
            Me.DrawColor = .DrawColor
            Me.Printed = .Printed
            Me.Background = .Background

            ' Tag is shared by reference here, but LoadXml and AppendXml below neither read nor
            ' write it, so it does not survive an XML round trip.
            Me.Tag = .Tag
        End With
    End Sub

    ''' <summary>
    ''' レイヤーをシリアル化する。所属コレクションは含まない。
    ''' </summary>
    Public Function Serialize() As Byte()
        Return SerializeTools.Serialize(Me)
    End Function

    ''' <summary>
    ''' バイト配列からレイヤーを逆シリアル化する。
    ''' </summary>
    Public Shared Function Deserialize(ByVal objBytes As Byte()) As SdoLayer
        Return DirectCast(SerializeTools.Deserialize(objBytes), SdoLayer)
    End Function

    Public Function CanEdit() As Boolean
        ' A hidden layer is never editable, even when Enabled is True.
        If Not Visible OrElse Not Enabled Then
            Return False
        End If
        Return True
    End Function

    Public Function CanPointSearch() As Boolean
        ' A hidden layer is never searched, even when PointSearch is True.
        If Not Visible OrElse Not PointSearch Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' レイヤー情報を利用している図形が存在するか問い合わせます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsShapeUse() As Boolean
        Get
            Dim ret As Boolean = False
            ' Scans every shape in the owning collection and stops at the first one on this
            ' layer's key; an empty collection gives False.
            For Each shap As SdoShape In Shapes
                If shap.LayerKey = Me.Key Then '合致する
                    ret = True
                    Exit For '最初の一つを発見次第終了する
                End If
            Next
            Return ret
        End Get
    End Property

    Public Overrides Sub LoadXml(parent As XmlElement)
        MyBase.LoadXml(parent)

        ' The attribute names here must match those written by AppendXml, since each value is read
        ' back under the same name.
        Me.GroupName = XmlTools.GetAttributeValueString(parent, "GroupName")
        Me.Visible = XmlTools.GetAttributeValueBoolean(parent, "Visible")
        Me.FunctionPointsVisible = XmlTools.GetAttributeValueBoolean(parent, "FunctionPointsVisible")
        Me.Enabled = XmlTools.GetAttributeValueBoolean(parent, "Enabled")
        Me.PointSearch = XmlTools.GetAttributeValueBoolean(parent, "PointSearch")
        Me.DrawColor = XmlTools.GetAttributeValueColor(parent, "DrawColor")
        Me.Printed = XmlTools.GetAttributeValueBoolean(parent, "Printed")
        Me.Background = XmlTools.GetAttributeValueBoolean(parent, "Background")


    End Sub


    Public Overrides Sub AppendXml(parent As XmlElement)
        MyBase.AppendXml(parent)

        ' Every field except Tag is written as an attribute, in the same order LoadXml reads them.
        XmlTools.AppendAttribute(parent, "GroupName", Me.GroupName)
        XmlTools.AppendAttribute(parent, "Visible", Me.Visible)
        XmlTools.AppendAttribute(parent, "FunctionPointsVisible", Me.FunctionPointsVisible)
        XmlTools.AppendAttribute(parent, "Enabled", Me.Enabled)
        XmlTools.AppendAttribute(parent, "PointSearch", Me.PointSearch)
        XmlTools.AppendAttribute(parent, "DrawColor", Me.DrawColor)
        XmlTools.AppendAttribute(parent, "Printed", Me.Printed)
        XmlTools.AppendAttribute(parent, "Background", Me.Background)


    End Sub

End Class
