' Declares the plain value types and enums shared by the drawing code: the request and result
' records for point searches, the text-height record used while a page loads, the DXF item
' records, and the codes for shape keys, edit handles, fill types and action modes. None of these
' types has methods. Option Strict On applies to this file only, so any conversion between these
' enums and integers here must be written out.
Option Strict On

#Region "ページ参照ビュー構造体"

''' <summary>
''' ページ参照ビュー構造体
''' </summary>
Public Structure SdoPageReferenceView

    '参照ビューが表示されているページのキー
    Public PageKey As Int32
    '参照ビューが表示されているページのレイヤキー
    Public LayerKey As Int32

End Structure

#End Region

#Region "ページ読み込み時のテキスト情報構造体"

''' <summary>
''' Pairs a shape key with a height. Both fields are value types, so copying an instance copies both
''' numbers.
''' </summary>
Public Structure SdoPageLoadDataTextPropertys

    Public ShapeKey As Int32
    Public Height As Double

End Structure

#End Region

#Region "検索結果構造体"

''' <summary>
''' Only FoundRightAngleNearConnectPoints is a reference type here, so copying this structure copies
''' the other fields but leaves both copies sharing one List. It stays Nothing until something
''' assigns it.
''' </summary>
Public Structure SdoSearchFoundPointDatas
    '検出されたシェイプ
    Public FoundShape As SdoShape
    '検出されたポイント
    Public FoundPoint As SdoPoint
    '検出されたシェイプの線分
    Public FoundLinePoint1 As SdoPoint
    '検出されたシェイプの線分
    Public FoundLinePoint2 As SdoPoint
    '検出されたスナップタイプ
    Public FoundSnapType As SdoSnapTypes
    '検出されたファンクションポイントインデックス
    Public FoundFunctionPointIndex As Int32
    '検出された直角時の接続ポイント位置
    Public FoundRightAngleNearConnectPoint As SdoPoint
    '検出された直角時の接続ポイント位置群
    Public FoundRightAngleNearConnectPoints As List(Of SdoPoint)

End Structure

#End Region

#Region "検索データ構造体"

''' <summary>
''' Holds the inputs of one point search. The four Boolean search flags are independent fields, so
''' nothing in this structure stops several of them from being True at once.
''' </summary>
Public Structure SdoSearchPointDatas

    'ソースシェイプ
    Public SourceShape As SdoShape
    '直交モード中かのフラグ
    Public RightAngleActionMode As Boolean
    '接続点検索中かのフラグ
    Public FunctionPointSearch As Boolean
    '通常ポイント検索中かのフラグ
    Public NormalPointSearch As Boolean
    '直角時の接続ポイント検索中かのフラグ
    Public RightAngleNearConnectPointSearch As Boolean

    'グリッド検索中かのフラグ
    Public GridLineSearch As Boolean

    'ファンクションポイント検索種類
    Public FunctionPointType As SdoFunctionPointTypes
    '検索した前の一つ前のポイント
    Public SearchPrevPoint As SdoPoint

    '前のストアデータが有効かどうか
    Public SearchPrevPointFlag As Boolean

    '検索するポイント
    Public SearchPoint As SdoPoint

End Structure

#End Region

#Region "シェイプPDO定数"
''' <summary>
''' シェイプPDOの定数
''' </summary>
Public Enum SdoShapeKeys As Int32

    '非表示シェイプ(削除・元シェイプ)キー
    'これより小さいキーのシェイプはHitPointのインデックスとする
    HitTestInit = -2 '初期化のためのキーでHit時
    ''' <summary>
    ''' No value is given here, so it follows HitTestInit and is -1. Both named keys are negative.
    ''' </summary>
    None        '非表示(削除用シェイプでありHit対象外とするため)

End Enum

#End Region

#Region "シェイプ編集ハンドル列挙型"

Public Enum SdoShapeEditHandleTypes

    ''' <summary>
    ''' None is 0, so the handles that follow run from 移動 at 1 up to 調整点 at 14.
    ''' </summary>
    None '子シェイプ配列のインデックスもこの値を使用してます
    移動
    始点
    終点
    中心点
    左下
    左中
    左上
    上中
    右上
    右中
    右下
    下中
    結合点
    調整点
End Enum

#End Region

#Region "DXF用列挙型"

''' <summary>
''' SHAPEのタイプ
''' </summary>
Public Structure DirectDXFItemType
    ''' <summary>
    ''' Values is Nothing until assigned, as with any array field in a structure, and ValuesCount is
    ''' stored apart from the array's own length.
    ''' </summary>
    Public Name As String
    Public Values() As DirectDXFValueType
    Public ValuesCount As Integer
End Structure

''' <summary>
''' SHAPEの内容
''' </summary>
Public Structure DirectDXFValueType
    ''' <summary>
    ''' One group code and its text, as DXF stores them in pairs.
    ''' </summary>
    Public GroupCode As Integer
    Public Data As String
End Structure

''' <summary>
''' テキストスタイル名
''' </summary>
Public Structure DirextDXFTextStyleName
    ''' <summary>
    ''' Holds two style names, one for horizontal text and one for vertical text.
    ''' </summary>
    Public HorizontalName As String
    Public VerticalName As String
End Structure

#End Region

''' <summary>
''' None is 0, the default of a new variable of this enum, and レイヤー is 1.
''' </summary>
Public Enum SdoSelectionPropTypes

    None
    レイヤー

End Enum

''' <summary>
''' Holds four X/Y pairs stored flat as numbered fields, so a loop over the points has to name each
''' field.
''' </summary>
Public Structure SdoPoint4
    Public X1 As Double
    Public Y1 As Double
    Public X2 As Double
    Public Y2 As Double
    Public X3 As Double
    Public Y3 As Double
    Public X4 As Double
    Public Y4 As Double
End Structure

''' <summary>
''' Stored as a Byte, so Solid is 0 and Hatch is 1.
''' </summary>
Public Enum SdoFillTypes As Byte
    Solid
    Hatch
End Enum

#Region "シェイプタイプ列挙型"

''' <summary>
''' アクションモードのタイプ
''' </summary>
Public Enum SdoActionModes

    選択 = 0        '選択
    折線           '折れ線
    長方形の線分   '長方形の線分(Datawin頂点座標型の)
    円弧          '円弧
    長方形 = 11    '長方形
    円            '円
    楕円          '楕円
    ポリライン = 21 'ポリライン
    スプライン     '自由曲線
    直角ポリライン = 23
    点 = 31        '点
    図面基準点      '図面基準点
    領域 = 41       '領域
    テキスト = 51   'テキスト
    貼り付け = 91
    接続ポイント = 101
    所在ポイント = 102
    測定 = 201

End Enum

#End Region
