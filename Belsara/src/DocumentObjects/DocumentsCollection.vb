' Declares shared enumerations, one delegate and one structure used by the document objects. They
' cover unit connection sides, controller and frequency choices, comment targets on the system
' diagram, error list entries with their levels and check ranges, and, further down, a few
' FixedDataObjects keys. The file holds no executable logic, so the numeric values are the
' contract. Changing an explicit number changes which member any stored or compared integer maps
' to. Several enums start at 1 or -1 instead of 0, which matters because an unassigned variable of
' an enum type holds 0.
Imports Belsara.FixedDataObjects
Imports Belsara.BaseCollections
Imports Belsara.Utilitys
Imports Belsara.DrawingObjects

Namespace DocumentObjects
    ''' <summary>
    ''' Values start at 1, so Left is 2, Top 3, Right 4, Bottom 5 and TopLeft 6. A variable left at
    ''' its default of 0 matches no member, not even None.
    ''' </summary>
    Public Enum UnitLocation
        None = 1 '該当なし
        Left '左に接続可能
        Top  '上に接続可能
        Right '右に接続可能
        Bottom  '下に接続可能
        TopLeft  '上か左に接続可能
    End Enum

    ''' <summary>
    ''' None is -1 and ONOFFController takes 2 implicitly. Because 0 is not a member, an unassigned
    ''' value can be told apart from both None and a real choice.
    ''' </summary>
    Public Enum MultiControllerKeys
        None = -1
        MultiController = 1
        ONOFFController
    End Enum

    ''' <summary>
    ''' Hz50 is 1 and Hz60 is 2, so a value of 0 matches neither frequency.
    ''' </summary>
    Public Enum CycleKeys
        Hz50 = 1
        Hz60
    End Enum

#Region "全体系統構成　仮宣言"
    ''' <summary>
    ''' This delegate is Friend, so handlers of this type can only be declared inside this assembly.
    ''' Its payload is DocumentEventArgs rather than plain EventArgs.
    ''' </summary>
    Friend Delegate Sub DocumentsEventHandler(ByVal sender As Object, ByVal e As DocumentEventArgs)

#End Region

#Region "系統の構成　仮宣言"
    ''' <summary>冷房、暖房の運転モードを表します。</summary>
    Public Enum CalcUntenModeEnum
        ''' <summary>冷房</summary>
        gcum冷房 = 1
        ''' <summary>暖房</summary>
        gcum暖房
    End Enum

    ''' <summary>流量制御及び配管長低減案</summary>
    Public Enum PipeCalcPatternEnum
        ''' <summary>冷房90m超</summary>
        gclcpKM冷房90m超 = 1
        ''' <summary>冷房90m以下</summary>
        gclcpKM冷房90m以下 = 2
        ''' <summary>暖房90m超</summary>
        gclcpKM暖房90m超 = 3
        ''' <summary>暖房90m以下</summary>
        gclcpKM暖房90m以下 = 4
        ''' <summary> 3WAY暖房※ベース</summary>
        gclcp3WAY暖房 = 5
        ''' <summary>3WAY暖房※560改造</summary>
        gclcp3WAY暖房560 = 6
    End Enum

    ''' <summary>計算対象の補正値を表します。</summary>
    Public Enum CalcTargetEnum
        ''' <summary>温湿度条件補正値</summary>
        gcct温湿度条件補正値 = 1
        ''' <summary>室内外能力比補正値</summary>
        gcct室内外能力比補正値 = 2
        ''' <summary>相当長補正値</summary>
        gcct相当長補正値 = 3
    End Enum

    ''' <summary>
    ''' Each item kind owns a block of a hundred, and implicit members count up inside that block.
    ''' For example, OU_Comment is 101, OU_ModelNumber 102, IU_RoomName 202, IU_ModelNumber 203 and
    ''' Tube_RenewalDischarge 403. Inserting a member in the middle of a block renumbers every
    ''' member after it in that block.
    ''' </summary>
    Public Enum CommentStatusKeys
        Normal = 0
        ''' <summary>室外機(系統番号)</summary>
        OU_DrawingNo = 100
        ''' <summary>室外機(名称)</summary>
        OU_Comment
        ''' <summary>室外機(型番)</summary>
        OU_ModelNumber
        ''' <summary>ストレージユニット(型番)</summary>
        SU_ModelNumber = 150


        ''' <summary>室内機(系統番号)</summary>
        IU_DrawingNo = 200
        ''' <summary>室内機(名称)</summary>
        IU_Comment
        ''' <summary>室内機(室名)</summary>
        IU_RoomName
        ''' <summary>室内機(型番)</summary>
        IU_ModelNumber

        ''' <summary>電源系統集約器(名称)</summary>
        TS_Name = 300

        ''' <summary>配管長さ　[m]</summary>
        Tube_LengthText = 400
        ''' <summary>リニューアル判定　ガス管</summary>
        Tube_RenewalGaz
        ''' <summary>リニューアル判定　液管</summary>
        Tube_RenewalLiquid
        ''' <summary>リニューアル判定　吐出管</summary>
        Tube_RenewalDischarge
    End Enum


    ''' <summary>空調能力算出機ー配管サイズ決定用変数構造定義</summary>
    Friend Structure GHP_CalcParameterType
        ''' <summary>表示単位系 [KW]</summary>
        Dim OUT_CAP As Double
        ''' <summary>演算単位系 [W]</summary>
        Dim OUT_CAP_TRUE As Double
        ''' <summary>室内機定格能力合計値 [KW]</summary>
        Dim IN_CAP As Double
        ''' <summary>演算単位系 [W]</summary>
        Dim IN_CAP_TRUE As Double
        ''' <summary>外気温(室外機設置場所) [℃]</summary>
        Dim OUT_TEMP As Double
        ''' <summary>外気温(室内機設置場所) [℃]</summary>
        Dim IN_TEMP As Double
        ''' <summary>配管長(第一〜最遠分岐間) [MM]</summary>
        Dim PIPE_LEN_H As Double
        ''' <summary>配管長(地上側)〜蓄熱槽間 [MM]</summary>
        Dim PIPE_LEN_L As Double
        ''' <summary>運転モード</summary>
        Dim UNTEN_MODE As CalcUntenModeEnum
        ''' <summary>GHP設計用管サイズ決定案</summary>
        Dim CalcPatternKey As Talvato.SpgGlobalModule.CalcPatternKeys
        ''' <summary>PAC設計用管サイズ決定案</summary>
        Dim PipeCalcPatternID As Integer
        ''' <summary>GHP室内機補正係数パターン  [π]</summary>
        Dim GHPIndoorCoefPattern As Boolean
    End Structure

    ''' <summary>配管長チェックの項目を表します。</summary>
    Public Enum TubingLengthCheckItemKeys
        メイン配管長 = 1
        最大配管長
        最大配管相当長
        第一分岐から最長最短
        分岐から室内機
        室外接続配管最長最短
        電磁弁_室内
        第二分岐から室内機
        室外室内高低差
        室内間高低差
        室外蓄熱高低差
        蓄熱配管長
        蓄熱配管長差
        室外蓄熱最大高低差
        蓄熱間最大高低差
        総和長
        限界濃度
        限界濃度_最下階
        最大冷媒量
        各室外機から第一分岐最大
        第一分岐から室内機最大
    End Enum
#End Region

    ''' <summary>
    ''' This is a value type, so copying it copies dname and dnum, but both copies still refer to
    ''' the same dval array.
    ''' </summary>
    Friend Structure Xdatastruct
        Public dname As String 'データ名称
        Public dnum As Integer
        ''' <summary>
        ''' Declared without bounds, so it stays Nothing until ReDim or an assignment gives it an
        ''' array, and indexing it before then throws.
        ''' </summary>
        Public dval() As Double 'データ数値
    End Structure


    ''' <summary>
    ''' Every member has an explicit value, contiguous from 0 to 76, so the next free value is 77.
    ''' Several names also appear in TubingLengthCheckItemKeys with different numbers; for example,
    ''' メイン配管長 is 1 there and 21 here. Converting between the two enums through the integer value
    ''' therefore yields the wrong item.
    ''' </summary>
    Public Enum ErrorListTypeKeys
        室外機接続台数 = 0
        室内機接続台数 = 1
        氷蓄熱ユニット未設置 = 2
        室外機品番未確定 = 3
        室内外ユニット配置位置 = 4
        室外機単独設置不可 = 5
        ツイン接続専用室内機 = 6
        室外機組コンビネーション = 7
        室外機設置不可 = 8
        GHP大空間室内機台数 = 9
        大容量室内機単独設置 = 10
        GHPハイパワー室外組合せ = 11
        冷媒配管接続 = 12
        終端未設定 = 13
        冷媒配管重複 = 14
        スター配線 = 15
        BN1_3WAY_グループ制御エラー = 16 'BN1-33679対応
        BN1_3WAY_リモコンエラー = 17 'BN1-33682対応
        操作配線_終端エラー = 18
        冷媒配管長_据付高低差 = 19
        室内外容量比 = 20
        メイン配管長 = 21
        最大配管長 = 22
        第一分岐から最長最短 = 23
        分岐から室内機 = 24
        第二分岐から室内機 = 25
        総和長 = 26
        限界濃度 = 27
        限界濃度_最下層階 = 28
        室外室内高低差 = 29
        室内間高低差 = 30
        室外蓄熱高低差 = 31
        蓄熱配管長 = 32
        蓄熱配管長差 = 33
        室外蓄熱最大高低差 = 34
        蓄熱間最大高低差 = 35
        B形最大配管長 = 36
        相当長90m超のエラー = 37
        相当長90m超 = 38
        主管50m超 = 39
        室外接続配管_最長最短 = 40
        電磁弁_室内機_30m超 = 41
        室内機単独設置エラー = 42
        現地手配レデューサ必要警告 = 43
        室内外機世代間チェック = 44

        GHP_マルチフロア混在設置_224_280複数 = 45
        GHP_マルチフロア混在設置_容量比100超 = 46
        GHP_マルチフロア混在設置_容量比120超 = 47
        GHP_ハイフレッシュ_容量比100超 = 48
        GHP_直膨コイル_容量比130超 = 49
        GHP_ハイフレッシュ_容量比全室内機40超 = 50
        GHP_ハイフレッシュ_容量比最小室外機50未満 = 51
        GHP_ハイフレッシュ_容量比室外機合計超 = 52

        'GHP 配管長チェックテキスト
        GHP_SYSTEM2_SYSTEM3_要ガス管弁キット = 53 'KM要ガス管弁キット
        GHP_SYSTEM3_接続制限 = 54 'SYSTEM３接続制限
        GHP_高低差70m_マルチ_室外機容量 = 55 '高低差70m以上室外機容量
        GHP_高低差70m_ハイフレッシュ_容量制限 = 56 '高低差70m以上容量制限
        GHP_集合電磁弁接続室内機容量超過 = 57
        GHP_リニューアル_室内配管_6_35_15超 = 58 'リニューアル判定-室内配管15kw超
        GHP_リニューアル_最終分岐_室内間高低差_4m超 = 59 'リニューアル判定-室内機間高低差4m超
        GHP_リニューアル_6_35配管接続室内機合計容量_8kw超 = 60 'リニューアル判定-室内機合計容量8kW超
        S5室内外組合せアドレス = 61
        S6グループ制御用アドレス = 62
        SCMCS6 = 63
        SW2集中制御用アドレス = 64
        ICインテリジェントコントローラ = 65

        電源開閉器 = 66
        室内合計電流オーバー = 67

        リニューアル判定_配管サイズエラー = 68
        外気条件_夏季DBエラー = 69
        外気条件_冬季DBエラー = 70
        外気条件_夏季WBエラー = 71
        外気条件_冬季WBエラー = 72

        リニューアル判定_分岐後の主配管径エラー = 73

        GHP_3way_電磁弁配下の分岐 = 74

        接続配管長 = 75
        分岐端子台接続数 = 76
    End Enum

    ''' <summary>
    ''' Numeric order is not severity order: Check is 3, so a test such as level &gt;= Critical also
    ''' matches Check.
    ''' </summary>
    Public Enum ErrorLevelKeys
        Information = 0
        Exclamation = 1
        Critical = 2
        Check = 3
    End Enum

    ''' <summary>
    ''' All is 0, which is also the value an unassigned variable of this type holds.
    ''' </summary>
    Public Enum ErrorCheckRangeKeys
        All = 0
        冷媒配管 = 1
        操作配線 = 2
        電源配線 = 3
    End Enum


    ''' <summary>
    ''' None is 0, so a default value reads as None; System is 1 and Input is 2.
    ''' </summary>
    Public Enum DateClassKeys
        None = 0
        System
        Input
    End Enum

End Namespace


Namespace FixedDataObjects
    ''' <summary>
    ''' Normal is 0, so it is the value of any unassigned variable of this type.
    ''' </summary>
    Public Enum CalcLayoutModeKeys
        Normal = 0
        UX4 = 1
    End Enum

    ''' <summary>
    ''' None is -1 and the only other member is 1, so 0 matches neither.
    ''' </summary>
    Public Enum ExtraDataKeys
        None = -1
        システム追加冷媒量 = 1
    End Enum

    ''' <summary>
    ''' First is 0, so an unassigned value reads as the first generation.
    ''' </summary>
    Public Enum IndoorUnitGenerationKeys
        First = 0
        Second = 1
    End Enum

    ''' <summary>
    ''' None is 0, and the three special actions take 1, 2 and 3 implicitly.
    ''' </summary>
    Public Enum OutdoorUnitSpecialActionKeys
        None = 0
        GHP_SGWH850orSGWZ850
        GHP_T1_WMulti
        GHP_TGWH850orTGWZ850
    End Enum
End Namespace
