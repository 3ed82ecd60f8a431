' A group shape: it reports the group type and two dimensions and never matches a point-on-line
' search. Dragging any edit handle is drawn as a move of the whole group. On refresh its work
' points become the four corners of the rectangle built from its left-bottom point, Width and
' Height.
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' グループシェイプを表します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoGroupShape
    Inherits SdoShape


    ''' <summary>
    ''' インスタンスを作成します。
    ''' </summary>
    ''' <param name="ownerCollection">所属するコレクション</param>
    ''' <param name="key">キー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    '  -------------------------------------------------

    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.グループ
        End Get
    End Property

    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property


    ''' <summary>
    ''' ラインのサーチをします。
    ''' </summary>
    ''' <param name="searchPoint">検索する座標を指定します。</param>
    ''' <param name="foundPoint">検出された座標を返します。</param>
    ''' <param name="foundLinePoint1">検出されたライン座標１を返します。</param>
    ''' <param name="foundLinePoint2">検出されたライン座標２を返します。</param>
    ''' <returns>見つかればtrue,さもなければfalse</returns>
    ''' <remarks></remarks>
    Public Overrides Function SearchPointOnLine(ByRef searchPoint As SdoPoint, _
                                                ByRef foundPoint As SdoPoint, _
                                                ByRef foundLinePoint1 As SdoPoint, _
                                                ByRef foundLinePoint2 As SdoPoint) As Boolean
        ' Always False, so snapping never finds a point on a group's outline; the ByRef outputs
        ' stay as the caller passed them.
        Return False
    End Function

    ''' <summary>
    ''' 移動する編集ハンドルをオーナーに描画します。
    ''' </summary>
    ''' <param name="d">描画情報を設定します。</param>
    ''' <param name="editHandle">移動する編集ハンドル情報を設定します。</param>
    ''' <param name="offsetX">編集ハンドルが移動している場合オフセットXを設定します。</param>
    ''' <param name="offsetY">編集ハンドルが移動している場合オフセットYを設定します。</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                              ByRef editHandle As SdoShapeEditHandle, _
                                              ByVal offsetX As Double, ByVal offsetY As Double)
        ' The handle passed in is ignored: any handle drag is drawn as the whole group moving by
        ' offsetX and offsetY.
        DrawMoving(d, offsetX, offsetY)
    End Sub
    '再計算 ----------------------------------------------------------

#Region "  Refresh"

    Protected Overrides Sub RefreshBefore()
        '※親四角の幅と高さが共に０の場合何も処理しない
        WorkDatas.Clear()
        ' WorkDatas is cleared first, so a group whose Width and Height are both zero keeps no
        ' corner points; one nonzero side is enough to build them.
        If Not Width = 0 OrElse Not Height = 0 Then

            Dim wp0 As SdoPoint = GetLeftBottomPoint()
            Dim wp2 As New SdoPoint(wp0.X + Width, wp0.Y + Height)
            ' Corners are added as wp0, (wp2.X, wp0.Y), wp2, (wp0.X, wp2.Y), so items 0 and 2 are
            ' opposite corners; for example left-bottom (10,20), Width 5, Height 3 gives (10,20),
            ' (15,20), (15,23), (10,23) when Optimize leaves that pair as it is.
            wp0.Optimize(wp2)
            WorkDatas.Add(wp0.X, wp0.Y)
            WorkDatas.Add(wp2.X, wp0.Y)
            WorkDatas.Add(wp2.X, wp2.Y)
            WorkDatas.Add(wp0.X, wp2.Y)

        End If
    End Sub

#End Region

End Class
