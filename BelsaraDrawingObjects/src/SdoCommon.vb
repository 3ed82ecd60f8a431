''' <summary>
''' シェイプの次元列挙型
''' </summary>
Public Enum SdoShapeDimensions
    次元0
    次元1
    次元2
End Enum

''' <summary>
''' シェイププロパティ分類
''' </summary>
Public Enum SdoShapePropertyCategorys
    線状態 = 1
    線隣接間隔
    頂点状態
    塗りつぶし状態
    高さと幅
    半径
    始点終点
    中心点
    基点
    頂点
    角度
    フロアライン
    フォント
    補助線
End Enum

#Region "列挙型"

''' <summary>
''' 色の明暗方式
''' </summary>
Public Enum SdoColorRightDarkModes As Int32
    Light '明るい方向
    Dark  '暗い方向
End Enum

''' <summary>
''' ページのサイズ(用紙サイズ)列挙型
''' </summary>
Public Enum SdoPaperKeys As Int32

    ''' <summary>
    ''' Values are explicit and not contiguous, so they cannot serve as indices or ranges; A1 is
    ''' the only negative value.
    ''' </summary>
    Original = 0
    A1 = -1
    A2 = 66
    A3 = 8
    A4 = 9

End Enum

''' <summary>
''' ページの印刷の向きの列挙型
''' </summary>
Public Enum SdoPaperOrientations As Int32

    Portrait = 1
    Landscape = 2

End Enum

#End Region

#Region "オブジェクト配置の間隔基点"

''' <summary>
''' オブジェクト配置の間隔基点列挙型
''' </summary>
Public Enum SdoIntervalBaseTypes

    Left   'オブジェクトの左端
    Right  'オブジェクトの右端
    Top    'オブジェクトの上端
    Bottom 'オブジェクトの下端

End Enum

#End Region

#Region "オブジェクト整列位置 列挙型"

''' <summary>
''' Same member order as SdoIntervalBaseTypes, so both number Left 0, Right 1, Top 2, Bottom 3.
''' </summary>
Public Enum SdoAlignTypes

    Left   '左基線
    Right  '右基線
    Top    '上基線
    Bottom '下基線

End Enum

#End Region

#Region "スナップタイプ 列挙型"

#End Region

#Region "ファンクションポイントタイプ列挙型"

''' <summary>
''' ファンクションポイントタイプ列挙型
''' </summary>
Public Enum SdoFunctionPointTypes As Byte

    ConnectPoint   '接続点
    LocationPoint  '所在点
    LineTipPoint   '端点(開始点終了点)
    LineOnPoint    '線上点

End Enum

#End Region

#Region "シェイプの選択処理オペレーションモード"

''' <summary>
''' シェイプの選択処理オペレーションモード列挙型
''' </summary>
Public Enum SdoOperationModes

    Shape      'シェイプモード
    HandScroll '手のひらモード
    AreaZoom   '範囲ズーム

End Enum

#End Region

#Region "ピン位置"

''' <summary>
''' ピン位置
''' </summary>
Public Enum SdoShapePinTypes As Byte

    ''' <summary>
    ''' Values run column by column as column * 3 + row, for example RightMiddle = 2 * 3 + 1 =
    ''' 7.
    ''' </summary>
    LeftTop       '左上
    LeftMiddle    '左中央
    LeftBottom    '左下

    CenterTop     '上中央
    CenterMiddle  '中央
    CenterBottom  '下中央

    RightTop      '右上
    RightMiddle   '右中央
    RightBottom   '右下

End Enum

#End Region

#Region "スナップしないポイント列挙型"

''' <summary>
''' All is -1, which sets all 16 bits, unnamed ones too, so every flag test passes;
''' HasFlag(None) is True for any value.
''' </summary>
<Flags()>
Public Enum SdoShapeNonSnapFlags As Int16

    None = &H0
    交点 = &H1
    端点 = &H2
    中間点 = &H4
    中心点 = &H8
    接続点 = &H10
    All = -1

End Enum

#End Region
