''' <summary>
''' 図形種一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoShapeTypes As Integer
    ''' <summary>
    ''' Members without an explicit value take the previous value plus one, so 円弧 is 2 and 楕円 is 13.
    ''' Inserting a member inside a group shifts the values of the members after it.
    ''' </summary>
    None = 0
    線分 = 1
    円弧
    スプライン
    ポリライン
    直角ポリライン
    長方形 = 11
    円
    楕円
    点 = 31
    図面基準点
    領域 = 41
    テキスト = 51
    イメージ = 61
    グループ = 91
End Enum

''' <summary>
''' たんのフラグ種一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoSnapTypes As Integer
    ''' <summary>
    ''' Values run from 0 with no gaps, so MaxValue is 9, the count of members before it. An
    ''' explicit value on any member would break that count.
    ''' </summary>
    None = 0
    交点
    端点
    中間点
    中心点
    接続点
    所属点
    線上点
    水平垂直先の接続点

    '列挙数の取得に使用する。メンバの一番最後に書くこと。
    MaxValue
End Enum

''' <summary>
''' 標準テキスト表示ハンドラーの描画する方線の先端種別
''' </summary>
''' <remarks></remarks>
Public Enum SdoTextDrawerLineTipTypes As Byte
    None
    OpenArrow
    FillArrow
End Enum
''' <summary>
''' 標準テキスト表示ハンドラーの描画する方線の種別
''' </summary>
''' <remarks></remarks>
Public Enum SdoTextDrawerLineTypes As Byte
    ''' <summary>
    ''' 下線
    ''' </summary>
    ''' <remarks></remarks>
    UnderLine

    ''' <summary>
    ''' 中心線
    ''' </summary>
    ''' <remarks></remarks>
    Center
End Enum

''' <summary>
''' テキスト配置水平揃え種別一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoTextHAlignTypes As Byte
    ''' <summary>
    ''' 左揃え
    ''' </summary>
    ''' <remarks></remarks>
    左揃え

    ''' <summary>
    ''' 中央揃え
    ''' </summary>
    ''' <remarks></remarks>
    中央揃え

    ''' <summary>
    ''' 右揃え
    ''' </summary>
    ''' <remarks></remarks>
    右揃え
End Enum

''' <summary>
''' テキスト配置向き種別一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoTextOrientationTypes As Byte

    ''' <summary>
    ''' 水平
    ''' </summary>
    ''' <remarks></remarks>
    Horizontal

    ''' <summary>
    ''' 垂直
    ''' </summary>
    ''' <remarks></remarks>
    Vertical

End Enum
''' <summary>
''' テキスト配置垂直揃え種別一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoTextVAlignTypes As Byte
    ''' <summary>
    ''' 上詰め
    ''' </summary>
    ''' <remarks></remarks>
    上詰め

    ''' <summary>
    ''' 中央揃え
    ''' </summary>
    ''' <remarks></remarks>
    中央揃え

    ''' <summary>
    ''' 下詰め
    ''' </summary>
    ''' <remarks></remarks>
    下詰め
End Enum
''' <summary>
''' 元に戻す対象種一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoUndoObjectTypes As Integer
    ''' <summary>
    ''' None is 0, the value an unassigned variable of this type holds.
    ''' </summary>
    None
    Shape
    Layer
End Enum
''' <summary>
''' 元に戻すアクション種一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoUndoActionTypes As Integer
    ''' <summary>
    ''' As above, None is 0 and is the default for an unassigned action.
    ''' </summary>
    None
    Add
    Delete
    Edit
End Enum

''' <summary>
''' 頂点の角種別メンバ一覧
''' </summary>
''' <remarks></remarks>
Public Enum SdoVertexCornerTypes As Byte

    ''' <summary>
    ''' 角
    ''' </summary>
    ''' <remarks></remarks>
    角

    ''' <summary>
    ''' 丸
    ''' </summary>
    ''' <remarks></remarks>
    丸

End Enum

''' <summary>
''' 図形イベントのアクション種一覧
''' </summary>
''' <remarks></remarks>
Public Enum ShapeEventActionTypes As Integer
    None
    Input
    Paste
    Delete
    Edit
    UndoRedo
End Enum
