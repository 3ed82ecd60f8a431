' Holds the in-memory model of a JWW drawing: a header with drawing-wide settings, layer tables,
' pen palettes and line-type tables, and one record type per entity kind (line, arc, point, text,
' dimension, solid, block). The entity records are gathered in a DataSet whose DrawOrder list
' fixes the drawing sequence. JwwDataFile.Initialize sets up a file in two parts. It calls
' DirectJWWHeader.Initialize, which sizes every header array and then runs ClearHeader and
' ClearLayer, and DrawData.Initialize, which leaves each entity array with a single slot 0.
' ClearHeader and ClearLayer write into the arrays by index, so they only work after Initialize
' has sized them. SerialValueDataSet keeps one two-part counter per entity kind, advanced by
' CountSerialNumber.
Option Explicit On
Partial Public Class DirectJWWConstants
    '*******************************************************************************************
    '* [インターフェース]  Jww構造体定義
    '*
    '* [機能]  Jww構造体定義
    '*******************************************************************************************


    Public Structure DirectJWWHeader
        '***変数****
        ' ＪＷＷヘッダ
        Public JwwFile As String                           '0 ファイル名
        Public JwDataVersion As Integer                    '6 Ｊ翠Ｗデータのversion
        Public strMemo As String                           '1 メモ
        Public ZumenSize As Integer                        '32 実寸図(0) 縮尺(1)
        Public WriteGLay As Integer                        '4 書込グループ
        ''' <summary>
        ''' One entry per layer group, indices 0 to 15 once Initialize has run. ClearLayer stores 3
        ''' for group 0 and 2 for the others, the same numbers as LAYER_STATUS_WRITE and
        ''' LAYER_STATUS_EDIT.
        ''' </summary>
        Public Glay() As Integer                           '6 グループによるレイヤ状態
        ''' <summary>
        ''' Indexed by group 0 to 15. ClearLayer sets every entry to 0, the layer it also marks with
        ''' 3 in Lay.
        ''' </summary>
        Public WriteLay() As Integer                       '4 書込レイヤ
        ''' <summary>
        ''' One scale per group. ClearLayer sets all 16 to 1.0, and CopyLayer carries them over
        ''' together with the layer tables.
        ''' </summary>
        Public Scale() As Double                           '34 各レイヤグループの縮尺
        Public GlayProtect() As Integer                    '4 グループによるプロテクト状態
        ''' <summary>
        ''' Indexed as (group, layer), both 0 to 15. ClearLayer and CopyLayer loop over groups
        ''' outside and layers inside, so swapping the indices would mix groups and layers up.
        ''' </summary>
        Public Lay(,) As Integer                           '6 レイヤ状態
        Public LayProtect(,) As Integer                    '4 レイヤごとのプロテクト状態
        Public Sunpou1 As Integer                          '7 寸法基本設定
        Public Sunpou2 As Integer                          '7
        Public Sunpou3 As Integer                          '8
        Public Sunpou4 As Integer                          '8
        Public Sunpou5 As Integer                          '5
        Public MaxDrawWid As Integer                       '4 最大作図範囲
        Public PrtGentenX As Double                        '4 印刷原点(X)
        Public PrtGentenY As Double                        '4 印刷原点(Y)
        Public PrtBairitsu As Double                       '4 印刷倍率
        Public PrtSet As Integer                           '4 印刷範囲自動設定
        Public MemoriMode As Integer                       '4 目盛り表示モード
        Public MemoriHyoujiMin As Double                   '4 目盛表示最小値（ｍｍ）
        Public MemoriX As Double                           '4 X目盛間隔
        Public MemoriY As Double                           '4 Y目盛間隔（ｍｍ）
        Public MemoriKijunTenX As Double                   '4 目盛基準X
        Public MemoriKijunTenY As Double                   '4 目盛基準Y
        ''' <summary>
        ''' Both name tables are emptied by ClearLayer, not ClearHeader, and are copied by
        ''' CopyLayer.
        ''' </summary>
        Public StrLayName(,) As String                     'string 42 レイヤ名
        Public StrGLayName() As String                     'string 10 グループ名
        Public KageLevel As Double                         '4 隠線表示の照度レベル
        Public KageIdo As Double                           '4 隠線表示の入射角
        Public Kage9_15JiFlg As Integer                    '4 影付けの光源位置
        Public KabeKageLevel As Double                     '4 壁面影付けレベル
        Public TenkuuZuLeve As Double                      '4 天空図レベル
        Public TenkuuZuEnkoR As Double                     '4 天空図円弧距離
        Public MMTani3D As Integer                         '4 MM単位設定
        Public Bairitsu As Double                          '4 倍率設定
        Public DPGentenX As Double                         '4 表示位置原点X
        Public DPGentenY As Double                         '4 表示位置原点Y
        Public HanniBairitsu As Double                     '4 4Dビュー範囲倍率
        Public DPHanniGentenX As Double                    '4 4Dビュー範囲原点X
        Public DPHanniGentenY As Double                    '4 4Dビュー範囲原点Y
        ''' <summary>
        ''' The four zoom-jump arrays are sized 0 to 8, but ClearHeader fills only indices 1 to 8.
        ''' Slot 0 therefore keeps the zero values from ReDim, which for ZoomJumpGLay is 0 rather
        ''' than the -1 given to the other slots.
        ''' </summary>
        Public ZoomJumpBairitsu() As Double                '4 ズームジャンプ倍率
        Public DPZoomJumpGentenX() As Double               '4 ズームジャンプ原点X
        Public DPZoomJumpGentenY() As Double               '4 ズームジャンプ原点Y
        Public ZoomJumpGLay() As Integer                   '4 ジャンプ先レイヤ
        Public MojiBGDbl As Double                         '8 全体文字背景色
        Public MojiBGInt As Integer                        '4 全体文字背景色
        ''' <summary>
        ''' Ten presets, indices 0 to 9, which ClearHeader sets to 100 through 5000.
        ''' </summary>
        Public FukusenSuuchi() As Double                   '8 複線間隔の数値
        Public RyoygawaFukusenTomeDe As Double             '4 両側複線の留出幅
        ''' <summary>
        ''' Sized 0 to 356. ClearHeader fills 0 to 9 and 100 to 356 and leaves 10 to 99 at 0.
        ''' GetStandardPenColor indexes this array with an entity's PenColor, so a pen number
        ''' outside 0 to 356 fails there with IndexOutOfRangeException.
        ''' </summary>
        Public PenColor() As Integer                       '4 標準定義色
        ''' <summary>
        ''' Uses the same index layout as PenColor. ClearHeader sets 1 for 0 to 9 and 18 for 100 to
        ''' 356, and 10 to 99 stay 0.
        ''' </summary>
        Public PenWidth() As Integer                       '4 標準定義画幅
        Public UDColorName() As String                     'string 138 定義色名
        ''' <summary>
        ''' The three print arrays follow the 0 to 356 layout of PenColor. ClearHeader gives each of
        ''' 0 to 9 its own print color, width and point size, and gives every entry from 100 to 356
        ''' width 18 and point size 0.18.
        ''' </summary>
        Public PrtPenColor() As Integer                    '4 印刷定義色
        Public PrtPenWidth() As Integer                    '4 印刷定義画幅
        Public PrtTenHankei() As Double                    '8 点記号の大きさ
        ''' <summary>
        ''' LType, TokushuSenUintDot, TokushuSenPich and PrtTokushuSenPich share the line-type index
        ''' 0 to 62 and are filled together per type. Indices 0, 1, 10 and 20 to 29 are never
        ''' written by ClearHeader, so they keep 0 from ReDim in all four arrays.
        ''' </summary>
        Public LType() As Integer                          '4 線種画法
        Public TokushuSenUintDot() As Integer              '4 特殊線単位長さ
        Public TokushuSenPich() As Integer                 '4 特殊線ピッチ
        Public PrtTokushuSenPich() As Integer              '4 印刷特殊線ピッチ
        ''' <summary>
        ''' ClearHeader writes only indices 11 to 15 here and in PrtRandSenWide; the rest of 0 to 19
        ''' stay 0.
        ''' </summary>
        Public RandSenWide() As Integer                    '4 ランダム線帯幅
        Public PrtRandSenWide() As Integer                 '4 印刷ランダム線帯幅
        ''' <summary>
        ''' UDLTypeName, UDLTypeSegment and UDLTypePitch share the index 0 to 32. The second index
        ''' of UDLTypePitch runs 1 to 10 in ClearHeader, so column 0 is never written.
        ''' </summary>
        Public UDLTypeName() As String                     'string 198 定義線種名
        Public UDLTypeSegment() As Integer                 '4 定義線種折点数
        Public UDLTypePitch(,) As Double                   '8 定義線種ピッチ
        ''' <summary>
        ''' ClearHeader sets every flag from DrawGamenTen through EyeInit to 0.
        ''' </summary>
        Public DrawGamenTen As Integer                     '4 画面上の点表示
        Public DrawPrtTen As Integer                       '4 印刷上の点表示
        Public BitMapFirstDraw As Integer                  '4 ビットマップ初期表示
        Public GyakuDraw As Integer                        '4 逆ソートを行う
        Public GyakuSearch As Integer                      '4 逆順にサーチ
        Public ColorPrint As Integer                       '4 カラー印刷(0) 白黒印刷(1)
        Public LayJunPrint As Integer                      '4 レイヤ順に印刷を行う
        Public ColJunPrint As Integer                      '4 色順に印刷を行う
        Public PrtRenzoku As Integer                       '4 連続印刷を行う
        Public PrtKyoutuuGray As Integer                   '4 レイヤグループに共通のグレー
        Public PrtDispOnlyNonDraw As Integer               '4 表示のみレイヤは印刷を抑止
        Public DrawTime As Integer                         '4 推定作図時間表示
        Public EyeInit As Integer                          '4 イニシャル視点を使用
        Public Eye_H_Ichi_1 As Integer                     '4 視線の位置0水平角
        Public Eye_H_Ichi_2 As Integer                     '4 視線の位置1水平角
        Public Eye_H_Ichi_3 As Integer                     '4 視線の位置2水平角
        Public Eye_Z_Ichi_1 As Double                      '4 視線の位置1の距離
        Public Eye_Y_Ichi_1 As Double                      '4 視線の位置1の伏角
        Public Eye_Z_Ichi_2 As Double                      '4 視線の位置2の距離
        Public Eye_Y_Ichi_2 As Double                      '4 視線の位置2の伏角
        Public Eye_V_Ichi_3 As Double                      '4 視線の位置3の迎角
        '◎ !!クラス文字!! 書式
        Public SenNagasaSnpou As Double                    '8 線先寸法
        Public BoxSunpouX As Double                        '8 ボックス寸法X
        Public BoxSunpouY As Double                        '8 ボックス寸法Y
        Public EnHankeiSunpou As Double                    '8 円半径寸法
        '◎ 中心マーク図形
        Public SolidNinniColor As Integer                  '4 中心マーク任意色
        Public SolidColor As Integer                       '4 任意色の時の色
        '◎ !!クラス文字!! 文字概要
        '							文字の大きさ(X,Y) 単位(mm)
        '							半角文字の Xに0を入れると全角だけ処理をする
        Public MojiX() As Double                           '8 文字の大きさ
        Public MojiY() As Double                           '8 文字の大きさ
        Public MojiD() As Double                           '8
        Public MojiCol() As Integer                        '4 線色
        Public MojiSizeX As Double                         '8
        Public MojiSizeY As Double                         '8
        Public MojiKankaku As Double                       '8
        Public MojiColor As Integer                        '4 線色
        Public MojiShu As Integer                          '4
        Public MojiSeiriGyouKan As Double                  '8 整理行間
        Public MojiSeiriSuu As Double                      '8 整理文字数
        Public MojiKijunZureOn As Integer                  '4 文字基点ずれを有効にする
        ''' <summary>
        ''' Sized 0 to 2 by Initialize. ClearHeader stores -1, 0 and 1 in that order, in both this
        ''' array and MojiKijunZureY.
        ''' </summary>
        Public MojiKijunZureX() As Double                  '24 6 文字基点X方向の値
        Public MojiKijunZureY() As Double                  '24 6 文字基点Y方向の値
        ''' <summary>
        ''' Sized 0 to 15, and DummyDbl 0 to 4. ClearHeader writes zero to every slot of both.
        ''' </summary>
        Public DummyInt() As Integer                       '4 65 ダミー 65
        Public DummyDbl() As Double                        '8 10 ダミー 10
        '***変数終わり
        '*** finit()初期化 ************************************************
        Sub Initialize()
            ' The layer tables are 16 groups by 16 layers, indices 0 to 15 in both dimensions,
            ' which is the range ClearLayer and CopyLayer loop over.
            ReDim Glay(15)              'As Integer   '書込グループ
            ReDim WriteLay(15)         'As Integer   '書込レイヤ
            ReDim Scale(15)               'As Double        '各レイヤグループの縮尺
            ReDim GlayProtect(15)        'As Integer   'グループによるプロテクト状態
            ReDim Lay(15, 15)               'As Integer    'レイヤ状態
            ReDim LayProtect(15, 15)    'As Integer    'レイヤごとのプロテクト状態
            ReDim StrLayName(15, 15)    'String        'レイヤ名
            ReDim StrGLayName(15)       'String         'グループ名
            ReDim ZoomJumpBairitsu(8) 'As Double    '' ズームジャンプ倍率
            ReDim DPZoomJumpGentenX(8) 'As Double    '' ズームジャンプ原点X
            ReDim DPZoomJumpGentenY(8) 'As Double    '' ズームジャンプ原点Y
            ReDim ZoomJumpGLay(8) 'As Integer    '' ジャンプ先レイヤ
            ReDim FukusenSuuchi(9) 'as Double   '' 複線間隔の数値
            ' 357 entries, 0 to 356, so a pen number up to 356 indexes the palette directly.
            ' UDColorName below gets 257 entries.
            ReDim PenColor(356) 'As Integer 170     '' 標準定義色（ブラック）
            ReDim PenWidth(356) 'As Integer  171    ''  標準定義画幅
            ReDim UDColorName(256) 'String       ''   定義色名
            ReDim PrtPenColor(356) 'As Integer     ''  印刷定義色
            ReDim PrtPenWidth(356) 'As Integer        ''印刷定義画幅
            ReDim PrtTenHankei(356) 'As Double                 ''点記号の大きさ
            ' Each line-type array holds 63 entries, 0 to 62; the random-line widths hold only 20,
            ' 0 to 19.
            ReDim LType(62) 'As Integer                       ''  線種画法
            ReDim TokushuSenUintDot(62) 'As Integer             ''特殊線単位長さ
            ReDim TokushuSenPich(62) 'As Integer                '特殊線ピッチ
            ReDim PrtTokushuSenPich(62) 'As Integer             ''印刷特殊線ピッチ
            ReDim RandSenWide(19) 'As Integer                   '' ランダム線帯幅
            ReDim PrtRandSenWide(19) 'As Integer                ''印刷ランダム線帯幅
            ReDim UDLTypeName(32) 'String                       '''定義線種名
            ReDim UDLTypeSegment(32) 'As Integer                ''定義線種折点数
            ' 33 rows by 11 columns: the row is the defined line type and the column is the pitch
            ' position.
            ReDim UDLTypePitch(32, 10) 'As Double               ''定義線種ピッチ
            '◎ Version106以降の定義 start
            ReDim MojiX(10) 'As Devoutle　　文字の大きさ
            ReDim MojiY(10) 'As Devoutle　　文字の大きさ
            ReDim MojiD(10) 'As Devoutle
            ReDim MojiCol(10) 'as long    線色
            ReDim MojiKijunZureX(2) 'as double
            ReDim MojiKijunZureY(2) 'as double
            ReDim DummyInt(15) 'As Integer 'ダミー 65
            ReDim DummyDbl(4) 'As Double   ' ダミー 10 合計 220 + 270  = 490
            Call ClearHeader()             ' ヘッダークリア
            Call ClearLayer()              ' レイヤークリア
        End Sub
        '*** ヘッダーiのヘッダークリア *************************************************
        Sub ClearHeader()
            '  ヘッダーデータの初期化
            '==== クリア文字===========================================
            JwwFile = "JwwData."
            ' ClearHeader overwrites scalar settings and array contents but never resizes, so
            ' Initialize must have sized the arrays first. On a header whose arrays are still
            ' Nothing, the first indexed write fails with NullReferenceException.
            JwDataVersion = 600
            strMemo = ""               'String     メモ
            ZumenSize = 1                '32 実寸図面（０) 縮尺（1）
            Sunpou1 = 2002111           '寸法関連
            Sunpou2 = 5
            Sunpou3 = 50150030
            Sunpou4 = 11000000
            Sunpou5 = 4100
            MaxDrawWid = 100           ' 最大作図範囲
            PrtGentenX = 0          '印刷原点(X)
            PrtGentenY = 0          '印刷原点(Y)
            PrtBairitsu = 1          '印刷倍率
            PrtSet = 0                  '印刷範囲の自動設定
            MemoriMode = 0             '目盛り表示モード
            MemoriHyoujiMin = 15       '目盛表示最小値（ｍｍ）
            MemoriX = 5               'X目盛間隔                           10
            MemoriY = 5               'Y目盛間隔（ｍｍ）
            MemoriKijunTenX = 0       '目盛基準X
            MemoriKijunTenY = 0       '目盛基準Y
            KageLevel = 1.5                  '隠線表示の照度レベル
            KageIdo = 36                   '隠線表示の入射角
            Kage9_15JiFlg = 0              '影付けの光源位置
            KabeKageLevel = 0       '壁面影付けレベル 未定
            TenkuuZuLeve = 0           '天空図レベル
            TenkuuZuEnkoR = 50         '天空図円弧距離
            MMTani3D = 0               'MM単位設定
            Bairitsu = 1            '倍率設定
            DPGentenX = 1            '表示位置原点X
            DPGentenY = 0          '表示位置原点Y
            HanniBairitsu = 1            '4Dビュー範囲倍率
            DPHanniGentenX = 0          '4Dビュー範囲原点X
            DPHanniGentenY = 0          '4Dビュー範囲原点Y
            Dim Cnt As Integer '' ForのCnt
            For Cnt = 1 To 8
                ZoomJumpBairitsu(Cnt) = 1         '' ズームジャンプ倍率
                DPZoomJumpGentenX(Cnt) = 0        '' ズームジャンプ原点X
                DPZoomJumpGentenY(Cnt) = 0        '' ズームジャンプ原点Y
                ZoomJumpGLay(Cnt) = -1            '' ジャンプ先レイヤ
            Next
            MojiBGDbl = 1                      '全体文字背景色
            MojiBGInt = 1      '2000.6.23  追加
            FukusenSuuchi(0) = 100 '' 複線間隔の数値
            FukusenSuuchi(1) = 200
            FukusenSuuchi(2) = 300
            FukusenSuuchi(3) = 400
            FukusenSuuchi(4) = 500
            FukusenSuuchi(5) = 1000
            FukusenSuuchi(6) = 2000
            FukusenSuuchi(7) = 3000
            FukusenSuuchi(8) = 4000
            FukusenSuuchi(9) = 5000
            RyoygawaFukusenTomeDe = 0      '両側複線の留出幅

            ' タイルの定義３点***********************
            For Cnt = 0 To 9
                PenWidth(Cnt) = 1 '' 標準定義画幅
            Next Cnt

            ' Indices 0 to 9 form the base palette. GetStandardPenColor maps other colors onto
            ' entries 1 to 8 (1 to 6 in its jwc mode) and compares a color with entry 0 before
            ' inverting it.
            PenColor(0) = 16777215              '白
            PenColor(1) = 12632064              '灰
            PenColor(2) = 0                    '黒
            PenColor(3) = 49512               '茶
            PenColor(4) = 49344                '緑
            PenColor(5) = 12583104             '青
            PenColor(6) = 16711680             '赤
            PenColor(7) = 8421376              '紫
            PenColor(8) = 8388863              '桃
            PenColor(9) = 12632256             'AutoCAD灰

            ' **************** 定数の定義 パレットの定義 **********************************
            For Cnt = 100 To 356
                PenWidth(Cnt) = 18  '' 標準定義画幅
            Next Cnt
            PenColor(100) = &H0        '黒                         ' 標準書込色
            PenColor(101) = &H0        '黒
            PenColor(102) = &HFF       '赤
            PenColor(103) = &HFF00     '緑
            PenColor(104) = &HFF0000   '青
            PenColor(105) = &HFFFF     '黄
            PenColor(106) = &HFF00FF
            PenColor(107) = &HFFFF00
            PenColor(108) = &HFFFFFF   '白
            PenColor(109) = &H8000C0
            PenColor(110) = &H4080C0
            PenColor(111) = &H80FF     '橙
            PenColor(112) = &H80C080
            PenColor(113) = &HFF8000
            PenColor(114) = &HFF4080
            PenColor(115) = &HC0C0C0   '灰色
            PenColor(116) = &H808080
            PenColor(117) = 12632256    ' 未定義の色
            PenColor(118) = 12632256
            PenColor(119) = 12632256
            PenColor(120) = 12632256
            PenColor(121) = 12632256
            PenColor(122) = 12632256
            PenColor(123) = 12632256
            PenColor(124) = 12632256
            PenColor(125) = 12632256
            PenColor(126) = 12632256
            PenColor(127) = 12632256
            PenColor(128) = 12632256
            PenColor(129) = 12632256
            PenColor(130) = 12632256
            PenColor(131) = 12632256
            PenColor(132) = 12632256

            For Cnt = 133 To 356
                PenColor(Cnt) = 0            ' 標準書込色　黒
            Next Cnt

            ' The print palette for 0 to 9 differs from the screen palette PenColor(0 to 9). For
            ' pens 1 to 8 the print width equals the pen number, and pens 0 and 9 get width 1.
            PrtPenColor(0) = 16777215    '白
            PrtPenWidth(0) = 1           '太さデフォルト
            PrtTenHankei(0) = 1

            PrtPenColor(1) = 16776960     '黄'黒
            PrtPenWidth(1) = 1            '太さデフォルト
            PrtTenHankei(1) = 0.2

            PrtPenColor(2) = 0            '黄緑'灰
            PrtPenWidth(2) = 2            '太さデフォルト
            PrtTenHankei(2) = 0.3

            PrtPenColor(3) = 65280        '茶'黒
            PrtPenWidth(3) = 3            '太さデフォルト
            PrtTenHankei(3) = 0.4

            PrtPenColor(4) = 65535        '緑'黒
            PrtPenWidth(4) = 4            '太さデフォルト
            PrtTenHankei(4) = 0.5

            PrtPenColor(5) = 16711935     '青'黒
            PrtPenWidth(5) = 5            '太さデフォルト
            PrtTenHankei(5) = 0.5

            PrtPenColor(6) = 16711680     '赤'黒
            PrtPenWidth(6) = 6            '太さデフォルト
            PrtTenHankei(6) = 0.5

            PrtPenColor(7) = 8421376     '紫'黒
            PrtPenWidth(7) = 7           '太さデフォルト
            PrtTenHankei(7) = 0.5

            PrtPenColor(8) = 255          '桃'黒
            PrtPenWidth(8) = 8            '太さデフォルト
            PrtTenHankei(8) = 0.5

            PrtPenColor(9) = 12632256        '灰'黒
            PrtPenWidth(9) = 1            '太さデフォルト
            PrtTenHankei(9) = 1


            'UDColorName
            ' タイルの定義10色
            '  定義色定義(現状白黒)
            UDColorName(0) = ""
            UDColorName(1) = "black"
            UDColorName(2) = "red"
            UDColorName(3) = "green"
            UDColorName(4) = "blue"
            UDColorName(5) = "yellow"
            UDColorName(6) = "magenta"
            UDColorName(7) = "cyan"
            UDColorName(8) = "white"
            UDColorName(9) = "deeppink"
            UDColorName(10) = "brown"
            UDColorName(11) = "orange"
            UDColorName(12) = "lightgreen"
            UDColorName(13) = "lightblue"
            UDColorName(14) = "lavender"
            UDColorName(15) = "lightgray"
            UDColorName(16) = "darkgray"
            'UDColorName(256) について 不明 2017.09.06

            For Cnt = 0 To 256
                UDColorName(Cnt) = ""
            Next Cnt

            ' Sets print width and point size for 100 to 356 before the colors. The print colors
            ' then follow the same split as the screen colors (100 to 116, 117 to 132, 133 to 356)
            ' and end up identical to them in that range.
            For Cnt = 100 To 356
                PrtPenWidth(Cnt) = 18     '太さデフォルト
                PrtTenHankei(Cnt) = 0.18
            Next Cnt
            PrtPenColor(100) = &H0        '黒                         ' 標準書込色
            PrtPenColor(101) = &H0        '黒
            PrtPenColor(102) = &HFF       '赤
            PrtPenColor(103) = &HFF00     '緑
            PrtPenColor(104) = &HFF0000   '青
            PrtPenColor(105) = &HFFFF     '黄
            PrtPenColor(106) = &HFF00FF
            PrtPenColor(107) = &HFFFF00
            PrtPenColor(108) = &HFFFFFF   '白
            PrtPenColor(109) = &H8000C0
            PrtPenColor(110) = &H4080C0
            PrtPenColor(111) = &H80FF     '橙
            PrtPenColor(112) = &H80C080
            PrtPenColor(113) = &HFF8000
            PrtPenColor(114) = &HFF4080
            PrtPenColor(115) = &HC0C0C0   '灰色
            PrtPenColor(116) = &H808080
            For Cnt = 117 To 132
                PrtPenColor(Cnt) = 12632256    ' 未定義の色
            Next Cnt

            For Cnt = 133 To 356
                PrtPenColor(Cnt) = 0      ' 標準書込色　黒
            Next Cnt
            ' ===== 未定義定義 =====
            ' 未定義定義===================
            ' ============================
            LType(2) = -1717986919           ' 特殊線１                      ' 標準書込色
            TokushuSenUintDot(2) = 4                         ' 特殊線1の長さ
            TokushuSenPich(2) = 1                            ' 特殊線1の長さ
            PrtTokushuSenPich(2) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            LType(3) = -1010580541
            TokushuSenUintDot(3) = 8 '              ' 標準書込色
            TokushuSenPich(3) = 1
            PrtTokushuSenPich(3) = 10

            LType(4) = -404232217
            TokushuSenUintDot(4) = 8
            TokushuSenPich(4) = 1
            PrtTokushuSenPich(4) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            LType(5) = -106956385
            TokushuSenUintDot(5) = 16
            TokushuSenPich(5) = 1
            PrtTokushuSenPich(5) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            LType(6) = -417793
            TokushuSenUintDot(6) = 32
            TokushuSenPich(6) = 1
            PrtTokushuSenPich(6) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            LType(7) = -229641649
            TokushuSenUintDot(7) = 16
            TokushuSenPich(7) = 1
            PrtTokushuSenPich(7) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            LType(8) = -897025
            TokushuSenUintDot(8) = 32
            TokushuSenPich(8) = 1
            PrtTokushuSenPich(8) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            LType(9) = 572662306
            TokushuSenUintDot(9) = 4
            TokushuSenPich(9) = 1
            PrtTokushuSenPich(9) = 10                        ' 特殊線1の印刷長さ   2017.09.08

            ' Types 11 to 15 share one LType value and differ only in RandSenWide and the two
            ' pitches. For example, type 11 uses screen pitch 3 and print pitch 5, and type 15
            ' uses 7 and 25.
            LType(11) = -860703958                           ' 一点鎖線            ' 標準書込色
            RandSenWide(11) = 1
            TokushuSenPich(11) = 3
            PrtRandSenWide(11) = 1                           ' 特殊線印刷ピッチ     2017.09.08
            PrtTokushuSenPich(11) = 5                        ' 特殊線1の印刷長さ   2017.09.08

            LType(12) = -860703958
            RandSenWide(12) = 1
            TokushuSenPich(12) = 4
            PrtRandSenWide(12) = 1                           ' 特殊線印刷ピッチ
            PrtTokushuSenPich(12) = 10                       ' 特殊線1の印刷長さ   2017.09.08

            LType(13) = -860703958
            RandSenWide(13) = 2
            TokushuSenPich(13) = 5
            PrtRandSenWide(13) = 2                           ' 特殊線印刷ピッチ     2017.09.08
            PrtTokushuSenPich(13) = 15                       ' 特殊線1の印刷長さ   2017.09.08

            LType(14) = -860703958
            RandSenWide(14) = 2
            TokushuSenPich(14) = 6
            PrtRandSenWide(14) = 2
            PrtTokushuSenPich(14) = 20


            LType(15) = -860703958
            RandSenWide(15) = 2
            TokushuSenPich(15) = 7
            PrtRandSenWide(15) = 2
            PrtTokushuSenPich(15) = 25


            ' Types 16 to 19 follow the layout of types 2 to 9 with a screen pitch of 2 or 4. As
            ' in 2 to 9, the print pitch is ten times the screen pitch.
            LType(16) = -417793
            TokushuSenUintDot(16) = 32
            TokushuSenPich(16) = 2
            PrtTokushuSenPich(16) = 20                        ' 特殊線1の印刷長さ      2017.09.08


            LType(17) = -897025
            TokushuSenUintDot(17) = 32
            TokushuSenPich(17) = 2
            PrtTokushuSenPich(17) = 20                       ' 特殊線1の印刷長さ       2017.09.08

            LType(18) = -98305
            TokushuSenUintDot(18) = 32
            TokushuSenPich(18) = 2
            PrtTokushuSenPich(18) = 20                        ' 特殊線1の印刷長さ      2017.09.08

            LType(19) = -98305
            TokushuSenUintDot(19) = 32
            TokushuSenPich(19) = 4
            PrtTokushuSenPich(19) = 40                        ' 特殊線1の印刷長さ      2017.09.08

            ' Gives 30 to 62 fallback values first, and the assignments after it then override
            ' single entries (LType 31 to 46 and some unit lengths and print pitches). Moving this
            ' loop below them would wipe those overrides.
            For Cnt = 30 To 62
                LType(Cnt) = 0            ' 実線
                TokushuSenUintDot(Cnt) = 32
                TokushuSenPich(Cnt) = 1
                PrtTokushuSenPich(Cnt) = 10
            Next Cnt

            ' ===== 未定義定義＝====
            LType(31) = -1                                   'DOS版線種No32以降の定義
            LType(32) = -29360577
            LType(33) = -267390961
            LType(34) = -278529
            LType(35) = -1118209
            LType(36) = -4473857
            LType(37) = 269488144
            LType(38) = -147457
            LType(39) = -598017
            LType(40) = -2063361
            LType(41) = -58724065
            LType(42) = -8117761
            LType(43) = -117471089
            LType(44) = -32472001
            LType(45) = -100719457
            LType(46) = -1
            '特殊線
            TokushuSenUintDot(30) = 0
            TokushuSenUintDot(32) = 16
            TokushuSenUintDot(33) = 16
            TokushuSenUintDot(37) = 8
            TokushuSenUintDot(48) = 16
            TokushuSenUintDot(49) = 16
            TokushuSenUintDot(53) = 8

            TokushuSenPich(30) = 0


            PrtTokushuSenPich(30) = 0
            PrtTokushuSenPich(32) = 15
            PrtTokushuSenPich(33) = 24
            PrtTokushuSenPich(34) = 15
            PrtTokushuSenPich(35) = 17
            PrtTokushuSenPich(36) = 19
            PrtTokushuSenPich(37) = 7
            PrtTokushuSenPich(38) = 19
            PrtTokushuSenPich(39) = 24
            PrtTokushuSenPich(40) = 9
            PrtTokushuSenPich(41) = 17
            PrtTokushuSenPich(42) = 11
            PrtTokushuSenPich(43) = 19
            PrtTokushuSenPich(44) = 13
            PrtTokushuSenPich(45) = 20

            ' Clears names, segment counts and pitch columns 1 to 10 for all 33 rows before the
            ' lines below fill rows 1 to 16. Row 0 and rows 17 to 32 stay empty or zero in all
            ' three arrays.
            Dim ChkCNT1, ChkCNT2 As Integer
            For ChkCNT1 = 0 To 32
                ' 定義線種名
                UDLTypeName(ChkCNT1) = ""
                ' 定義線種折点数
                UDLTypeSegment(ChkCNT1) = 0
                ' 定義線種ピッチ
                For ChkCNT2 = 1 To 10
                    UDLTypePitch(ChkCNT1, ChkCNT2) = 0
                Next ChkCNT2
            Next ChkCNT1

            UDLTypeName(1) = "continuous"
            UDLTypeName(2) = "dashed"
            UDLTypeName(3) = "dashed spaced"
            UDLTypeName(4) = "long dashed dotted"
            UDLTypeName(5) = "long dashed double-dotted"
            UDLTypeName(6) = "long dashed triplicate-dotted"
            UDLTypeName(7) = "dotted"
            UDLTypeName(8) = "chain"
            UDLTypeName(9) = "chain double dash"
            UDLTypeName(10) = "dashed dotted"
            UDLTypeName(11) = "double-dashed dotted"
            UDLTypeName(12) = "dashed double-dotted"
            UDLTypeName(13) = "double-dashed double-dotted"
            UDLTypeName(14) = "dashed triplicate-dotted"
            UDLTypeName(15) = "double-dashed triplicate-dotted"
            UDLTypeName(16) = "undefined"
            ' 定義線種折点数
            UDLTypeSegment(2) = 2
            UDLTypeSegment(3) = 2
            UDLTypeSegment(4) = 4
            UDLTypeSegment(5) = 6
            UDLTypeSegment(6) = 8
            UDLTypeSegment(7) = 2
            UDLTypeSegment(8) = 4
            UDLTypeSegment(9) = 6
            UDLTypeSegment(10) = 4
            UDLTypeSegment(11) = 6
            UDLTypeSegment(12) = 6
            UDLTypeSegment(13) = 8
            UDLTypeSegment(14) = 8
            UDLTypeSegment(15) = 10

            '定義線種ピッチ
            UDLTypePitch(3, 1) = 6
            UDLTypePitch(3, 2) = 1.5

            UDLTypePitch(4, 1) = 6
            UDLTypePitch(4, 2) = 6

            UDLTypePitch(5, 1) = 12
            UDLTypePitch(5, 2) = 1.5
            UDLTypePitch(5, 3) = 0.25
            UDLTypePitch(5, 4) = 1.5

            UDLTypePitch(6, 1) = 12
            UDLTypePitch(6, 2) = 1.5
            UDLTypePitch(6, 3) = 0.25
            UDLTypePitch(6, 4) = 1.5
            UDLTypePitch(6, 5) = 0.25
            UDLTypePitch(6, 6) = 1.5

            UDLTypePitch(7, 1) = 12
            UDLTypePitch(7, 2) = 1.5
            UDLTypePitch(7, 3) = 0.25
            UDLTypePitch(7, 4) = 1.5
            UDLTypePitch(7, 5) = 0.25
            UDLTypePitch(7, 6) = 1.5
            UDLTypePitch(7, 7) = 0.25
            UDLTypePitch(7, 8) = 1.5

            UDLTypePitch(8, 1) = 0.25
            UDLTypePitch(8, 2) = 1.5

            UDLTypePitch(9, 1) = 12
            UDLTypePitch(9, 2) = 1.5
            UDLTypePitch(9, 3) = 3.5
            UDLTypePitch(9, 4) = 1.5

            UDLTypePitch(10, 1) = 12
            UDLTypePitch(10, 2) = 1.5
            UDLTypePitch(10, 3) = 3.5
            UDLTypePitch(10, 4) = 1.5
            UDLTypePitch(10, 5) = 3.5
            UDLTypePitch(10, 6) = 1.5

            UDLTypePitch(11, 1) = 6
            UDLTypePitch(11, 2) = 1.5
            UDLTypePitch(11, 3) = 0.25
            UDLTypePitch(11, 4) = 1.5

            UDLTypePitch(12, 1) = 6
            UDLTypePitch(12, 2) = 1.5
            UDLTypePitch(12, 3) = 6
            UDLTypePitch(12, 4) = 1.5
            UDLTypePitch(12, 5) = 0.25
            UDLTypePitch(12, 6) = 1.5

            UDLTypePitch(13, 1) = 6
            UDLTypePitch(13, 2) = 1.5
            UDLTypePitch(13, 3) = 0.25
            UDLTypePitch(13, 4) = 1.5
            UDLTypePitch(13, 5) = 0.25
            UDLTypePitch(13, 6) = 1.5

            UDLTypePitch(14, 1) = 6
            UDLTypePitch(14, 2) = 1.5
            UDLTypePitch(14, 3) = 6
            UDLTypePitch(14, 4) = 1.5
            UDLTypePitch(14, 5) = 0.25
            UDLTypePitch(14, 6) = 1.5
            UDLTypePitch(14, 7) = 0.25
            UDLTypePitch(14, 8) = 1.5

            UDLTypePitch(15, 1) = 6
            UDLTypePitch(15, 2) = 1.5
            UDLTypePitch(15, 3) = 0.25
            UDLTypePitch(15, 4) = 1.5
            UDLTypePitch(15, 5) = 0.25
            UDLTypePitch(15, 6) = 1.5
            UDLTypePitch(15, 7) = 0.25
            UDLTypePitch(15, 8) = 1.5

            UDLTypePitch(16, 1) = 6
            UDLTypePitch(16, 2) = 1.5
            UDLTypePitch(16, 3) = 6
            UDLTypePitch(16, 4) = 1.5
            UDLTypePitch(16, 5) = 0.25
            UDLTypePitch(16, 6) = 1.5
            UDLTypePitch(16, 7) = 0.25
            UDLTypePitch(16, 8) = 1.5
            UDLTypePitch(16, 9) = 0.25
            UDLTypePitch(16, 10) = 1.5
            '=== ダミー定義 170-219 DOS版ヘッダーサイズに対応するためのダミー =========
            '# 作図環境（表示）
            DrawGamenTen = 0       ' Integer  ''画面上の点表示
            DrawPrtTen = 0         ' Integer  ''印刷上の点表示
            BitMapFirstDraw = 0    '    Integer  ''ビットマップ初期表示
            GyakuDraw = 0           '   Integer   '''逆ソートを行う
            GyakuSearch = 0         '   Integer  ''逆順にサーチ
            ' ＃カラー印刷
            ColorPrint = 0          '     Integer     カラー印刷(0) 白黒印刷(1)
            LayJunPrint = 0         '      Integer    レイヤ順に印刷を行う
            ColJunPrint = 0         '   Integer  色順に印刷を行う

            ' # 連続印刷
            PrtRenzoku = 0          '     Integer    連続印刷を行う
            '# レイヤグループ共通のグレー
            PrtKyoutuuGray = 0      '    Integer    レイヤグループ共通のグレー
            PrtDispOnlyNonDraw = 0  ' 2000.09.05.Integer    ' 表示のみレイヤは印刷を抑止
            ' # 印刷最適化
            DrawTime = 0            '   Integer     ' if(印刷最適化を実行する)
            '# イニシャル視点
            EyeInit = 0             '    Integer  # if(イニシャル視点を使用)
            Eye_H_Ichi_1 = -4500    '  Integer     ' # 視線位置2水平角度Y
            Eye_H_Ichi_2 = -4500    '  Integer     ' # 視線位置2水平角度X
            Eye_H_Ichi_3 = -4500    '  Integer     ' # 視線位置2水平角度X
            Eye_Z_Ichi_1 = 2000          '   Double ' # 視線の位置1の距離
            Eye_Y_Ichi_1 = 1000000      '   Double # 視線の位置1の伏角
            Eye_Z_Ichi_2 = 1000000            '   Double # 視線の位置1の距離
            Eye_Y_Ichi_2 = 1000000          '   Double # 視線の位置1の伏角
            Eye_V_Ichi_3 = 35.2643896827547
            '===== クラス文字('001 03/04/23 追加)
            ' ＃寸法基本設定
            SenNagasaSnpou = 0           '       '  Double # 線先寸法
            BoxSunpouX = 0                  '           '  Double # ボックス寸法X
            BoxSunpouY = 0              '        '  Double # ボックス寸法Y
            EnHankeiSunpou = 0         '        '  Double # 円半径寸法
            ' # 中心マーク指定
            SolidNinniColor = 0       '     ' ''  Integer # 中心マーク任意色
            SolidColor = &H808080    ' ''  Integer # 任意色の時の色

            '# 整理文字                            ' "もともとの部品には 必要なかったもの
            MojiX(1) = 2                        ' Double # 文字の大きさ
            MojiY(1) = 2                        ' Double # 文字の大きさ
            MojiD(1) = 0                      '  "Double # これは何？
            MojiCol(1) = 1                      ' Long  # 線色

            MojiX(2) = 2.5                        ' Double # 文字の大きさ
            MojiY(2) = 2.5                        ' Double # 文字の大きさ
            MojiD(2) = 0                      '  "Double # これは何？
            MojiCol(2) = 1                      ' Long  # 線色

            MojiX(3) = 3                        ' Double # 文字の大きさ
            MojiY(3) = 3                       ' Double # 文字の大きさ
            MojiD(3) = 0.5                      '  "Double # これは何？
            MojiCol(3) = 2                      '  Long # 線色

            MojiX(4) = 4                        ' Double # 文字の大きさ
            MojiY(4) = 4                        ' Double # 文字の大きさ
            MojiD(4) = 0.5                      '  "Double # これは何？
            MojiCol(4) = 2                      '  Long # 線色

            MojiX(5) = 5                        ' Double # 文字の大きさ
            MojiY(5) = 5                        ' Double # 文字の大きさ
            MojiD(5) = 0.5                      '  "Double # これは何？
            MojiCol(5) = 3                      ' Long  # 線色

            MojiX(6) = 6                        ' Double # 文字の大きさ
            MojiY(6) = 6                        ' Double # 文字の大きさ
            MojiD(6) = 0.5                      '  "Double # これは何？
            MojiCol(6) = 3                      '  Long # 線色

            MojiX(7) = 7                        ' Double # 文字の大きさ
            MojiY(7) = 7                       ' Double # 文字の大きさ
            MojiD(7) = 1                      '  "Double # これは何？
            MojiCol(7) = 4                      '  Long # 線色

            MojiX(8) = 8                        ' Double # 文字の大きさ
            MojiY(8) = 8                        ' Double # 文字の大きさ
            MojiD(8) = 1                     '  "Double # これは何？
            MojiCol(8) = 4                      '  Long # 線色

            MojiX(9) = 9                        ' Double # 文字の大きさ
            MojiY(9) = 9                        ' Double # 文字の大きさ
            MojiD(9) = 1                       ' "Double # これは何？
            MojiCol(9) = 5                      ' Long # 線色

            MojiX(10) = 10                        ' Double # 文字の大きさ
            MojiY(10) = 10                        ' Double # 文字の大きさ
            MojiD(10) = 1                         '"Double # これは何？
            MojiCol(10) = 5                       ' Long # 線色

            ' These current text settings equal preset 3: MojiX(3) and MojiY(3) of 3, MojiD(3) of
            ' 0.5 and MojiCol(3) of 2.
            MojiSizeX = 3                   '   Double ' # 文字の大きさ
            MojiSizeY = 3                    '  Double # 文字の大きさ
            MojiKankaku = 0.5                 '  Double
            MojiColor = 2                    ' Long ' # 頭整理　2
            MojiShu = 3                        ' Long ' # 種類

            '# 整理文字
            MojiSeiriGyouKan = 0  '        Double    ' #  整理行間
            MojiSeiriSuu = 0             ' Double ' #  整理文字数

            MojiKijunZureOn = 0        ' Integer  Version 600 以降  # 文字基点ずれX
            MojiKijunZureX(0) = -1        ' Double 2005/06/09   追加    # 文字基点ずれX
            MojiKijunZureX(1) = 0        ' Double2005/06/09    追加
            MojiKijunZureX(2) = 1        ' Double2005/06/09    追加


            MojiKijunZureY(0) = -1        ' Double    # 文字基点ずれY
            MojiKijunZureY(1) = 0        ' Double
            MojiKijunZureY(2) = 1        ' Double

            For ChkCNT1 = 0 To 15
                DummyInt(ChkCNT1) = 0
            Next ChkCNT1


            For ChkCNT1 = 0 To 4
                DummyDbl(ChkCNT1) = 0
            Next
            '------------------------------------------------
        End Sub
        '*** レイヤークリア ************************************************
        Sub ClearLayer()
            ' ClearLayer touches only the write group and the layer tables, so it resets layers
            ' without disturbing other header settings. Like ClearHeader, it needs the arrays
            ' sized by Initialize.
            WriteGLay = 0            '4 書込グループ
            Dim I0, J0 As Integer
            For I0 = 0 To 15
                StrGLayName(I0) = ""
                'レイヤー名を初期化
                If I0 = 0 Then
                    ' Group 0 gets 3 and every other group 2. Layer 0 of each group is treated the
                    ' same way below, so after ClearLayer, Lay(5, 0) is 3 and Lay(5, 7) is 2.
                    Glay(I0) = 3    '6 グループによるレイヤ状態 -1 -->0は編集可（実）
                Else
                    Glay(I0) = 2
                End If
                WriteLay(I0) = 0 '4 書込レイヤ
                Scale(I0) = 1.0  '8 各レイヤグループの縮尺
                GlayProtect(I0) = 0 '4 グループによるプロテクト状態
                For J0 = 0 To 15
                    '42 レイヤ名
                    StrLayName(I0, J0) = ""
                    If J0 = 0 Then '0: 編集可
                        Lay(I0, J0) = 3    '6 レイヤ状態
                    Else
                        Lay(I0, J0) = 2      '6 レイヤ状態
                    End If
                    LayProtect(I0, J0) = 0 '' 4 レイヤごとのプロテクト状態
                Next
            Next
        End Sub
    End Structure ',.DirectJWWHeader

    '==========AUTO CADデータの定義================================================
    ' ＤＣＥファイル定義   16 × 16 = 256 バイト
    Public Structure DataSet
        ''' <summary>
        ''' Each array is used from index 1, with slot 0 a placeholder created by Initialize. The
        ''' Add methods append at Length, and the loops over items start at 1, so the UBound of an
        ''' array equals its item count.
        ''' </summary>
        Public LineData() As LineData                   '    直線データ
        Public CircleArcData() As CircleArcData         '    円・円弧データ
        Public PointData() As PointData                 '    点データ
        Public TextData() As TextData                   '    文字データ
        Public SunpouData() As SunpouData               '    寸法データ
        Public SolidData() As SolidData                 '    ソリッドデータ
        Public BlockData() As BlockData                 '    ブロックデータ
        ''' <summary>
        ''' Lists every item once, in drawing order, as a DATA_ type constant plus an index into
        ''' that type's array. It also starts at index 1.
        ''' </summary>
        Public DrawOrder() As DrawOrder                 '    描画順
        '--------------------------------------------------------------------
        '    直線データの数
        Public Property LineDataCount() As Integer
            Get
                ' With slot 0 as a placeholder, UBound is the item count, for example 0 right
                ' after Initialize(0). The setter resizes LineData alone with ReDim Preserve and
                ' keeps items up to the new bound. DrawOrder is not adjusted, so a caller that
                ' shrinks the count must also remove the matching draw-order entries.
                Return UBound(LineData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve LineData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    円・円弧データの数
        Public Property CircleArcDataCount() As Integer
            Get
                ' Same contract as LineDataCount: the count comes from UBound, and the setter
                ' resizes only this array.
                Return UBound(CircleArcData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve CircleArcData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    点データの数
        Public Property PointDataCount() As Integer
            Get
                Return UBound(PointData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve PointData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    文字データの数
        Public Property TextDataCount() As Integer
            Get
                Return UBound(TextData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve TextData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    寸法データの数
        Public Property SunpouDataCount() As Integer
            Get
                Return UBound(SunpouData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve SunpouData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    ソリッドデータの数
        Public Property SolidDataCount() As Integer
            Get
                Return UBound(SolidData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve SolidData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    ブロックデータの数
        Public Property BlockDataCount() As Integer
            Get
                Return UBound(BlockData)
            End Get
            Set(ByVal Value As Integer)
                ReDim Preserve BlockData(Value)
            End Set
        End Property

        '--------------------------------------------------------------------
        '    描画順の数
        Public ReadOnly Property DrawOrderCount() As Integer
            Get
                ' Read-only here. DrawOrder grows only through AddDataOrder, shrinks through
                ' DeleteDrawOrder or ClearTypeData, and is reset by Initialize.
                Return UBound(DrawOrder)
            End Get
        End Property
        '--------------------------------------------------------------------
        ' イニシャル
        Public Sub Initialize(ByVal Value As Integer)
            ' ReDim without Preserve drops every existing item. Value 0 gives an empty set holding
            ' only placeholders. A larger Value gives that many default items per type and as many
            ' DrawOrder entries whose DataType is 0, which matches none of the DATA_ constants.
            ReDim LineData(Value)
            ReDim CircleArcData(Value)
            ReDim PointData(Value)
            ReDim TextData(Value)
            ReDim SunpouData(Value)
            ReDim SolidData(Value)
            ReDim BlockData(Value)
            ReDim DrawOrder(Value)
        End Sub
        '--------------------------------------------------------------------
        '    描画順の更新
        Private Sub SetDrawOrderNumber()
            ReDim Preserve DrawOrder(LineDataCount + CircleArcDataCount + PointDataCount + TextDataCount + SunpouDataCount + SolidDataCount + BlockDataCount)
        End Sub
    End Structure

    Public Structure DrawData
        ''' <summary>
        ''' Pairs the main DataSet with ListData, each of whose entries carries its own DataSet.
        ''' ChangeJwwDataStandardColor recolors both levels.
        ''' </summary>
        Public DataSet As DataSet
        Public ListData() As ListData
        Public ListIndex() As Integer                        '    図面データのindex順（処理速度向上のため）
        '--------------------------------------------------------------------
        Public Sub Initialize()
            ' Leaves every array with a single placeholder slot, so the counts read 0 and the
            ' first Add call stores at index 1.
            DataSet.Initialize(0)
            ReDim ListData(0)
            ReDim ListIndex(0)                   '    図面データのindex順（処理速度向上のため）
        End Sub

    End Structure

    ''' <summary>
    ''' Repeats the seven leading attribute fields of the entity records and adds an identifier, a
    ''' name and a nested DataSetList. ChangeJwwDataStandardColor walks ListData from index 1 and
    ''' recolors both PenColor and the nested set.
    ''' </summary>
    Public Structure ListData
        Dim GroupNo As Integer                                          '    グループ番号
        Dim PenStyle As Byte                                            '    線種
        Dim PenColor As Short                                           '    色番号
        Dim PenWidth As Short                                           '    線幅
        Dim Layer As Short                                             '    レイヤ
        Dim GLayer As Short                                            '    レイヤグループ
        Dim Flg As Short                                               ' 削除データの時１
        Dim Number As Integer                                           '    図形ID
        Dim Reffered As Integer                                         'Refference > 0
        Dim Time As Integer
        Dim Name As String                                              '    図形名(FILE名)
        Dim DataSetList As DataSet
    End Structure
    '----ＣＡＤデータ--------------------------------
    Public Structure LineData
        ''' <summary>
        ''' GroupNo through Flg recur in this order in every entity record and in ListData. PenColor
        ''' is a Short index into DirectJWWHeader.PenColor, which GetStandardPenColor reads and
        ''' rewrites.
        ''' </summary>
        Dim GroupNo As Integer             '   グループ番号
        Dim PenStyle As Byte               ' 線種
        Dim PenColor As Short              '色番号
        Dim PenWidth As Short              '線幅
        Dim Layer As Short                ' レイヤ
        Dim GLayer As Short               ' レイヤグループ
        Dim Flg As Short                 ' 削除データの時１
        Dim StartX As Double             ' X1
        Dim StartY As Double             ' Y1
        Dim EndX As Double               ' X2
        Dim EndY As Double               ' Y2
    End Structure
    Public Structure CircleArcData
        Dim GroupNo As Integer             '   グループ番号
        Dim PenStyle As Byte               ' 線種
        Dim PenColor As Short              '色番号
        Dim PenWidth As Short              '線幅
        Dim Layer As Short                ' レイヤ
        Dim GLayer As Short               ' レイヤグループ
        Dim Flg As Short                 ' 削除データの時１
        Dim StartX As Double             ' X1
        Dim StartY As Double             ' Y1
        Dim Hankei As Double             ' X2
        Dim KaishiKaku As Double         ' Y2
        Dim EnkoKaku As Double           'X1
        Dim KatamukiKaku As Double         ' Y1
        Dim Henpeiritsu As Double                  '円の長短軸比
        Public ZenEnFlg As Integer                       ' if(ZEN_EN_FLG)
    End Structure
    ''' <summary>
    ''' DataType holds one of the DATA_ constants (1 to 7), and DataTypeOrder holds the index into
    ''' the matching DataSet array. Because DataTypeOrder is a Long, CombineDataSet converts it with
    ''' CInt before indexing.
    ''' </summary>
    Public Structure DrawOrder
        Public DataType As Integer
        Public DataTypeOrder As Long
    End Structure

    Public Structure JWWPoint
        Dim X As Double
        Dim Y As Double
        Dim Infomation As Short '境界情報
    End Structure

    Public Structure PointData
        Dim GroupNo As Integer             '   グループ番号
        Dim PenStyle As Byte                ' 線種
        Dim PenColor As Short               '色番号
        Dim PenWidth As Short               '線幅
        Dim Layer As Short                 ' レイヤ
        Dim GLayer As Short                ' レイヤグループ
        Dim Flg As Short                 ' 削除データの時１
        Dim StartX As Double               ' X1
        Dim StartY As Double               ' Y1
        Dim Kariten As Integer             ' ランダム用仮点
        Dim Code As Integer                ' 点
        Dim KaitenKaku As Double         ' X2
        Dim Bairitsu As Double
    End Structure

    Public Structure SolidData
        Dim GroupNo As Integer             '   グループ番号
        Dim PenStyle As Byte                ' 線種
        Dim PenColor As Short               '色番号
        Dim PenWidth As Short               '線幅
        Dim Layer As Short                 ' レイヤ
        Dim GLayer As Short                ' レイヤグループ
        Dim Flg As Short                 ' 削除データの時１
        '  　面
        Dim StartX As Double               ' X1
        Dim StartY As Double               ' Y1
        Dim EndX As Double                 ' X2
        Dim EndY As Double               ' Y2
        Dim X2 As Double                    ' X3
        Dim Y2 As Double                   ' Y3
        Dim X3 As Double                   ' X4
        Dim Y3 As Double                   ' Y4
        '   色
        Dim PaintColor As Integer              ' 色
    End Structure

    ''' <summary>
    ''' Besides its own attributes, it embeds three LineData values, one TextData value and four
    ''' PointData values. ChangeDataSetStandardColor recolors its own PenColor and all eight nested
    ''' ones.
    ''' </summary>
    Public Structure SunpouData
        Dim GroupNo As Integer             '   グループ番号
        Dim PenStyle As Byte                ' 線種
        Dim PenColor As Short               '色番号
        Dim PenWidth As Short               '線幅
        Dim Layer As Short                 ' レイヤ
        Dim GLayer As Short                ' レイヤグループ
        Dim Flg As Short                 ' 削除データの時１
        Dim LineMember As LineData            ' 線のデータ 新 2004.11.17
        Dim TextMember As TextData            ' 文字データ 新 2004.11.17
        '   旧
        Dim SxfMode As Short               ' 寸法モード   　０：ＪＷＣＡＤ、１：ＳＸＦ
        '   ＪＷＣＡＤ形式
        Dim SenHo1 As LineData            ' 左寸法線
        Dim SenHo2 As LineData            ' 右寸法線
        Dim Ten1 As PointData     ' 左矢印形状点
        '下・右矢印中心
        '   より時計周りに矢印形状点座標をセット（３座標）
        Dim Ten2 As PointData     ' 右矢印形状点
        '上・左矢印中心より時計周りに矢印形状点座標をセット（３座標）
        Dim TenHo1 As PointData            ' 補助記号点１
        Dim TenHo2 As PointData            ' 補助記号点２
    End Structure

    Public Structure TextData
        Dim GroupNo As Integer             '   グループ番号
        Dim PenStyle As Byte               ' 線種
        Dim PenColor As Short              '色番号
        Dim PenWidth As Short              '線幅
        Dim Layer As Short                 ' レイヤ
        Dim GLayer As Short                ' レイヤグループ
        Dim Flg As Short                 ' 削除データの時１
        '       'double とすることによりサクラエディタではエラーにはならないが、クラス文字が表示されない
        ' ベクトルは算出する
        '   文字定義
        Dim StartX As Double               ' X1
        Dim StartY As Double               ' Y1
        Dim EndX As Double               ' X2
        Dim EndY As Double               ' Y2

        Dim MojiShu As Integer            ' 種類
        Dim SizeX As Double                ' 大きさX
        Dim SizeY As Double                ' 大きさY
        Dim Kankaku As Double              ' 間隔
        Dim Kakudo As Double               ' 角度
        Dim FontName As String             ' フォント名
        Dim Text As String                 '   文字列
    End Structure

    ''' <summary>
    ''' DeleteBlockData removes a block by shifting later blocks down, so a block's index changes
    ''' whenever an earlier block is deleted.
    ''' </summary>
    Public Structure BlockData
        Dim GroupNo As Integer       '   グループ番号
        Dim PenStyle As Byte         ' 線種
        Dim PenColor As Short        '色番号
        Dim PenWidth As Short        '線幅
        Dim Layer As Short          ' レイヤ
        Dim GLayer As Short         ' レイヤグループ
        Dim Flg As Short           ' 削除データの時１
        Dim BaseX As Double         ' Ｘ
        Dim BaseY As Double         ' Ｙ
        Dim ScaleX As Double        ' Ｘ
        Dim ScaleY As Double        ' Ｙ
        Dim Rotation As Double        ' 回転角度
        Dim DataListNumber As Integer  ' ブロック定義番号
    End Structure
    '==========ＣＡＤデータ エンド==================================================

    ' ====読み込み書込み時にデータセットに付加するデータ============================
    Public Structure JwwDataFile
        Public FileName As String                    ' ファイル名
        Public Header As DirectJWWHeader                         ' ファイルヘッダー
        Public DrawData As DrawData                       ' ｃａｄデータ
        'ゼロで初期化
        Public Sub Initialize()
            FileName = ""           'CADファイル名だと思われる
            ' The header gets its full defaults and layer tables, and the drawing data gets single
            ' placeholder slots. The two calls are independent of each other.
            Header.Initialize()
            DrawData.Initialize()
        End Sub

    End Structure

    ''' <summary>
    ''' A two-part counter advanced by CountSerialNumber. DataSht counts up from -32768 to -2, then
    ''' jumps to 32767 and stays there while DataInt takes over, rising by one per call.
    ''' </summary>
    Public Structure SerialValueData
        Dim DataSht As Short
        Dim DataInt As Integer
        Sub Initialize()
            ' DataSht starts at the lowest Short value, so the counter has its full run before
            ' DataInt starts to move.
            DataSht = -32768
            DataInt = -2147450882 '&H8000 7FFE
        End Sub
    End Structure

    ''' <summary>
    ''' Holds one counter per entity kind plus one for list data, and Initialize resets all eight.
    ''' </summary>
    Public Structure SerialValueDataSet
        Dim Line As SerialValueData
        Dim CircleArc As SerialValueData
        Dim Point As SerialValueData
        Dim Text As SerialValueData
        Dim Sunpou As SerialValueData
        Dim Solid As SerialValueData
        Dim Block As SerialValueData
        Dim DataList As SerialValueData
        Sub Initialize()
            Line.Initialize()
            CircleArc.Initialize()
            Point.Initialize()
            Text.Initialize()
            Sunpou.Initialize()
            Solid.Initialize()
            Block.Initialize()
            DataList.Initialize()
        End Sub
    End Structure
End Class
