' Provides a three-grid table editor for the active document's tubing systems. The top grid lists
' every system, and the outdoor-unit and indoor-unit grids show the units of whichever system row
' is selected. The constructor works on a private copy of the systems. Moving to another system
' row first writes the unit grids back into the copy for the previous system, then refills them
' for the new one. Temperature cells are range-checked after each edit and the paired WB or RH
' cell is recomputed, and text cells are cut to a Shift_JIS byte limit. OK writes the remaining
' grid contents into the copy and imports it into the document, while Cancel only closes.
Option Strict On
Option Explicit On
Imports Belsara.Diagnostics
Imports Belsara.FixedDataObjects
Imports Belsara.Utilitys
Imports Talvato

Namespace DialogObjects
    Partial Friend Class tableEditDialog
        Inherits DialogBase

        ''' <summary>
        ''' Column indices of the system grid. OutPutTubingSystem, OnTemperatureValidating,
        ''' AfterRowColChange and the header group ranges use these positions as literal numbers,
        ''' for example 3 for 夏季DB and 20 for 水量. Inserting or reordering a member therefore shifts
        ''' those literals out of step.
        ''' </summary>
        Enum SystemCols
            No = 0                          '#(14286) ダイアログに系統Noを追加
            系統名称
            室内外機容量比
            夏季DB
            夏季WB
            夏季RH
            冬季DB
            冬季WB
            冬季RH
            夏季水温
            冬季水温
            室内外機高低差                  '#(14072) 室内外機高低差追加対応 2015/10/09
            相当長の係数
            不凍液濃度                      '#(18428) 2015/09/10 スプレッドシートに不凍液濃度の値を表示します。
            最小室寸法_縦
            最小室寸法_横
            最小室寸法_高さ                 '#(18452) 2015/09/15
            最小室寸法_最下層_縦            '#(17439) 2015/09/24
            最小室寸法_最下層_横
            最小室寸法_最下層_高さ
            水量
            ''' <summary>
            ''' Alias of the last column. SetHeader sizes the grid as max + 1, so 水量 = 20 gives 21
            ''' columns, and the fill loops run up to max.
            ''' </summary>
            max = 水量
        End Enum

        ''' <summary>
        ''' Column indices of the outdoor-unit grid. ユニットNo (2) is hidden in the Load handler, is
        ''' not filled by ReadOutdoorUnit, and is the column RefreshOutdoorUnitNumber renumbers.
        ''' </summary>
        Enum OutdoorUnitCols
            No = 0
            図番
            ユニットNo
            品番
            馬力
            ボールバルブ
            水量
            ''' <summary>
            ''' Last column alias; the grid gets max + 1 = 7 columns.
            ''' </summary>
            max = 水量
        End Enum

        ''' <summary>
        ''' Column indices of the indoor-unit grid. OnTemperatureValidating refers to 夏季DB through
        ''' 冬季RH by their literal values 9 to 14, and c1FlexGrid_Edit uses 2 and 3 for 室名称 and 図番.
        ''' </summary>
        Enum IndoorUnitCols
            No = 0
            室内機No
            室名称
            図番
            品番
            リモコン種類
            リモコン台数
            ウィークリータイマー
            リレー中継基板
            夏季DB
            夏季WB
            夏季RH
            冬季DB
            冬季WB
            冬季RH
            室内外機高低差
            ''' <summary>
            ''' Last column alias; the grid gets max + 1 = 16 columns.
            ''' </summary>
            max = 室内外機高低差
        End Enum

        ''' <summary>
        ''' Editable copy of the document's tubing systems, filled in the constructor. Every grid
        ''' reads from and writes to this copy, and only Reflection pushes it into the document.
        ''' </summary>
        Private _tubingSystems As DocumentObjects.TubingSystems = Nothing
        ''' <summary>
        ''' Index in _tubingSystems of the system whose units are shown in the unit grids. It is -1
        ''' until the Load handler selects the first system. The OK handler and AfterRowColChange
        ''' use it to decide where unit grid contents are written back.
        ''' </summary>
        Private _systemIndex As Integer = -1
        Private _outdoorIndex As Integer = -1
        Private _indoorIndex As Integer = -1
        ''' <summary>
        ''' Write-row cursors for filling the system, outdoor and indoor grids. Each starts at its
        ''' grid's first non-fixed row and advances once per item written.
        ''' </summary>
        Private _systemWR As Integer
        Private _outdoorWR As Integer
        Private _indoorWR As Integer

        ''' <summary>
        ''' Set at the end of SetHeader. Until then AfterRowColChange returns at once, so selection
        ''' events raised while the fixed rows and columns are being set up neither save nor load
        ''' unit grids.
        ''' </summary>
        Private _headerInitialized As Boolean = False
        ''' <summary>
        ''' Scratch header cell range, reused by each SetHeader loop.
        ''' </summary>
        Private _item As C1.Win.C1FlexGrid.CellRange

        ''' <summary>
        ''' Scratch text resource offset, chosen per column in SetHeader and passed to
        ''' TextManager.GetText for that column's header caption.
        ''' </summary>
        Private _cellData As Integer
        Private _remoConCount As String

        '#(18014) 一覧編集画面にてテキストの切り捨て 2013/11/29 追加
        Private _preValue As Double = 0

        ''' <summary>
        ''' Builds the editing copy. For each document system it adds an entry with the same Key and
        ''' Text, copies SdoPage, and lets Import bring in the rest. Edits in the dialog therefore
        ''' leave the document untouched until Reflection runs.
        ''' </summary>
        Public Sub New(ByVal root As Root)
            MyBase.New(root)
            Me.InitializeComponent()
            Me.InitializeForm()

            root.TextManager.InitializeWindow(Me)

            Me._tubingSystems = New DocumentObjects.TubingSystems(root.ActiveDocument)
            Dim dst As DocumentObjects.TubingSystem
            Dim src As DocumentObjects.TubingSystem
            For Each src In root.ActiveDocument.TubingSystems
                dst = Me._tubingSystems.Add(src.Key, src.Text)
                dst.SdoPage = src.SdoPage
                dst.Import(src, False, False)
            Next

            root.SetHelpTopic(Me, HelpTopicIDs.一覧編集)
        End Sub

        Private Sub tableEditDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            ' Stores the form's size and position on close; the Load handler reads them back
            ' through GetFormSize and GetFormLocation.
            Me._root.AppConfig.SetFormBounds(Me) '#(12653) ﾌｫｰﾑのｻｲｽﾞ・位置が記憶されない 2012/02/24 add
        End Sub

        ''' <summary>
        ''' Fills the dialog on first display. It restores the stored bounds, builds all three
        ''' headers, and writes one system row per tubing system with painting suspended. It then
        ''' selects the first system and loads that system's units. Read-only systems get a row that
        ''' cannot be edited.
        ''' </summary>
        Private Sub tableEditDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.Size = Me._root.AppConfig.GetFormSize(Me)
            Me.Location = Me._root.AppConfig.GetFormLocation(Me)
            '---------------------------------------------------
            '２画面目描画に伴い追加 '#(11156)
            Me._root.AppConfig.SetFormPosInScreen(Me)
            '---------------------------------------------------
            '----------------add '#(13812) 高速化対応
            Me.systemC1FlexGrid.Redraw = False
            '----------------
            Me.SetHeader()

            ' ou is looked up for each system and passed to ReadTubingSystem, which fills the row
            ' from ts alone.
            Dim ou As DocumentObjects.OutdoorUnit = Nothing
            Dim ts As DocumentObjects.TubingSystem = Nothing
            ou = Nothing

            ' ''----------------change '#(13812) 高速化対応
            '------------- STR '#(17140) 室外機系統タブ一覧編集時にプログラムが終了するバグを修正 2015/06/25
            Me.systemC1FlexGrid.Rows.Count = Me.systemC1FlexGrid.Rows.Fixed + Me._tubingSystems.Count   '系統一覧の表示
            '------------- END '#(17140) 室外機系統タブ一覧編集時にプログラムが終了するバグを修正
            '--------------------------------
            Me._systemWR = Me.systemC1FlexGrid.Rows.Fixed
            ' _systemWR is the write row for ReadTubingSystem, so it must be set before the call
            ' and advanced after it; with Rows.Fixed = 5, system i lands in row 5 + i. Column 0
            ' first gets i + 1 here, the same number ReadTubingSystem writes from _systemWR.
            For i As Integer = 0 To Me._tubingSystems.Count - 1
                ts = Me._tubingSystems.ItemAt(i)

                ' Takes the first outdoor unit when one exists; an empty unit list passes Nothing.
                If ts.OutdoorUnits.Count > 0 Then
                    ou = ts.OutdoorUnits.ItemAt(0)
                Else
                    ou = Nothing
                End If
                ' ''----------------change '#(13812) 高速化対応
                Me.systemC1FlexGrid.Item(Me._systemWR, 0) = (i + 1).ToString
                ' ''----------------change
                Me.ReadTubingSystem(ts, ou)
                '---------------------- add '#(15687) 2014/03/05 
                'インポート済み室外機系統は一覧編集できないよう修正
                If ts.IsReadOnly = True Then
                    ' Only this row is locked. The system's units are locked separately when
                    ' ReadOutdoorUnit and ReadIndoorUnit set AllowEditing on their grids.
                    Me.systemC1FlexGrid.Rows(Me._systemWR).AllowEditing = False
                End If
                '----------------------
                Me._systemWR += 1
            Next
            ' ''----------------change '#(13812) 高速化対応
            Me.systemC1FlexGrid.Redraw = True
            ' ''----------------change

            If Me._tubingSystems.Count > 0 Then
                ' Shows the first system's units without waiting for a selection event.
                ' _systemIndex = 0 also tells the later save paths which system owns the unit grid
                ' contents; with no systems it stays -1.
                Me._systemIndex = 0
                ts = Me._tubingSystems.ItemAt(Me._systemIndex)
                Me.ReadOutdoorUnit(ts)
                Me.ReadIndoorUnit(ts)
            End If
            'OutdoorUnitの列を非表示に変更。
            '------------ STR '#(18192) 一覧編集表画面（室外機）の列の非表示化で全てのデータまで消さないように修正
            Me.systemC1FlexGrid.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            ' Columns 2 to 4 (室内外機容量比, 夏季DB, 夏季WB) are right-aligned here, and
            ' systemC1FlexGrid_SelChange applies the same alignment again on every selection
            ' change.
            Me.systemC1FlexGrid.Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            ' The outdoor grid's column 2 (ユニットNo) is hidden right after this.
            Me.systemC1FlexGrid.Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            '------------ END
            Me.outdoorUnitC1FlexGrid.Cols(2).Visible = False

        End Sub

        '#(16873) second_lookのontrolのAdd処理部分を共通化(2014/03/28)
        Private Function GetRemoteControllerComboList(ByVal iu As DocumentObjects.IndoorUnit) As String
            ' Builds the pipe-separated ComboList for an indoor unit's remote controller cell from
            ' FixedDatas.RemoteControllers, in list order. Keys 0 to 2 are always offered. Key 3
            ' is offered only when the unit's MasterDivision allows wireless, and key 5 only when
            ' its default key is 専用リモコン. Keys 4, 6 and any other key are never offered. Example:
            ' with keys 0 to 6 and no MasterDivision, the result is the texts of keys 0, 1 and 2
            ' joined by "|". If nothing qualifies, the result is empty.
            Dim ret As String = ""
            For i As Integer = 0 To FixedDatas.RemoteControllers.Count - 1
                Dim use As Boolean = False
                ' Keys are converted to Integer, so the cases match on key values, not on list
                ' positions.
                Select Case CInt(FixedDatas.RemoteControllers.Keys(i))
                    Case 0, 1, 2
                        use = True
                    Case 3
                        If iu.MasterDivision IsNot Nothing Then
                            use = iu.MasterDivision.AllowWirelessRemocon
                        End If
                    Case 4
                        use = False
                    Case 5
                        If iu.MasterDivision IsNot Nothing AndAlso _
                            iu.MasterDivision.DefaultRemoteControllerKey = RemoteControllerKeys.専用リモコン Then
                            use = True
                        End If
                    ' Key 6 leaves use at False, so it is excluded just like key 4.
                    Case 6
                End Select

                If use Then
                    Dim item As New RemoteControllerItem(CType(FixedDatas.RemoteControllers.Keys(i), RemoteControllerKeys), FixedDatas.RemoteControllers(i))
                    ' The separator goes in only between entries, so the list has no leading or
                    ' trailing "|".
                    If ret.Length > 0 Then
                        ret &= "|"
                    End If
                    ret &= FixedDatas.RemoteControllers(i)
                End If
            Next i
            Return ret
        End Function

        ''' <summary>
        ''' Builds the fixed header area of all three grids. Column counts come from the enums;
        ''' widths are set per column, and captions come from the 画面_一覧編集 text resources, where "|"
        ''' becomes a line break in the word-wrapped caption. The system and indoor grids get five
        ''' fixed rows and the outdoor grid two, and each caption spans its column's fixed rows. The
        ''' method ends by setting _headerInitialized, which lets AfterRowColChange start working.
        ''' </summary>
        Private Sub SetHeader()

            With Me.systemC1FlexGrid
                .Styles.Normal.WordWrap = True
                .Cols.Count = CInt(SystemCols.max) + 1
                .Rows.Fixed = 5
                ' Custom merging shows only the ranges added to MergedRanges. That is how each
                ' caption fills its column's fixed rows and how the two group captions span three
                ' columns each.
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
                .Cols(CInt(SystemCols.No)).AllowMerging = True

                Dim col As SystemCols
                For col = SystemCols.No To SystemCols.水量
                    ' Row at which the column's caption range starts. Value 0 covers all five
                    ' fixed rows; the six room-size columns start at 1 so row 0 stays free for
                    ' their group caption.
                    Dim mergeRow As Integer = 0
                    Select Case col
                        Case SystemCols.No
                            'ダイアログに系統Noを追加するため変更 #(14286)
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 0
                            .Cols(CInt(col)).Width = 25
                        Case SystemCols.系統名称
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 2
                            .Cols(CInt(col)).Width = 120
                        Case SystemCols.室内外機容量比
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 3
                            .Cols(CInt(col)).Width = 60
                        Case SystemCols.夏季DB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 4
                            .Cols(CInt(col)).Width = 53
                        Case SystemCols.夏季WB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 5
                            .Cols(CInt(col)).Width = 53
                        Case SystemCols.夏季RH
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 6
                            .Cols(CInt(col)).Width = 53
                        Case SystemCols.冬季DB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 7
                            .Cols(CInt(col)).Width = 43
                        Case SystemCols.冬季WB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 8
                            .Cols(CInt(col)).Width = 43
                        Case SystemCols.冬季RH
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 9
                            .Cols(CInt(col)).Width = 43
                        Case SystemCols.夏季水温
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 10
                            .Cols(CInt(col)).Width = 53
                        Case SystemCols.冬季水温
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 11
                            .Cols(CInt(col)).Width = 43
                        Case SystemCols.室内外機高低差
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 12
                            .Cols(CInt(col)).Width = 63
                        Case SystemCols.相当長の係数
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 13
                            .Cols(CInt(col)).Width = 63
                        Case SystemCols.不凍液濃度
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 14
                            .Cols(CInt(col)).Width = 80
                        Case SystemCols.最小室寸法_縦
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 15
                            .Cols(CInt(col)).Width = 69
                            mergeRow = 1
                            Dim mr As C1.Win.C1FlexGrid.CellRange
                            ' Group caption in row 0 over columns 14 to 16, the three 最小室寸法
                            ' columns, using message 49 of MSG_エラーチェック関連. The per-column captions
                            ' below it start at row 1.
                            mr = .GetCellRange(0, 14, 0, 16) '2015/09/15
                            mr.Data = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 49)
                            .MergedRanges.Add(mr)
                        Case SystemCols.最小室寸法_横
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 16
                            .Cols(CInt(col)).Width = 69
                            mergeRow = 1
                        Case SystemCols.最小室寸法_高さ
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            '#(17049) 一覧編集画面の変更(2014/09/13)
                            Me._cellData = 17
                            .Cols(CInt(col)).Width = 69
                            mergeRow = 1
                        ' The bottom-floor columns reuse offsets 15 to 17, so they carry the same
                        ' captions as columns 14 to 16. They are told apart only by the group
                        ' caption over columns 17 to 19, which uses message 50.
                        Case SystemCols.最小室寸法_最下層_縦   '#(17439)
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 15
                            .Cols(CInt(col)).Width = 69 '2015/09/15
                            mergeRow = 1

                            '2015/09/18
                            Dim mr As C1.Win.C1FlexGrid.CellRange
                            mr = .GetCellRange(0, 17, 0, 19) '2015/09/15
                            mr.Data = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 50)
                            .MergedRanges.Add(mr)
                        Case SystemCols.最小室寸法_最下層_横
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 16
                            .Cols(CInt(col)).Width = 69 '2015/09/1
                            mergeRow = 1
                        Case SystemCols.最小室寸法_最下層_高さ
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 17
                            .Cols(CInt(col)).Width = 69 '2015/09/15
                            mergeRow = 1
                        ' 水量 takes offset 20; offsets 18 and 19 are not requested by any system
                        ' column.
                        Case SystemCols.水量
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 20
                            .Cols(CInt(col)).Width = 55
                    End Select
                    ' Example: for 夏季DB (3) the range is rows 0 to 4 of column 3; for 最小室寸法_横 (15)
                    ' it is rows 1 to 4, sitting under the group caption.
                    Me._item = .GetCellRange(mergeRow, CInt(col), 4, CInt(col))
                    ' Setting Data on the range fills its cells with the caption, and adding the
                    ' range to MergedRanges displays it as one cell.
                    Me._item.Data = Me._root.TextManager.GetText(TextResourceKeys.画面_一覧編集, TestResourceOffsetKeys.Spread, Me._cellData).Replace("|", vbCrLf)
                    .MergedRanges.Add(Me._item)
                Next
            End With

            With Me.outdoorUnitC1FlexGrid
                .Styles.Normal.WordWrap = True
                .Cols.Count = CInt(OutdoorUnitCols.max) + 1
                .Rows.Fixed = 2
                ' FixedOnly lets the grid merge adjacent fixed cells that hold the same text. No
                ' MergedRanges are added for this grid or the indoor grid, so their captions rely
                ' on that merging.
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                .Cols(CInt(OutdoorUnitCols.No)).AllowMerging = True

                Dim col As OutdoorUnitCols
                ' ユニットNo has no case below, so it keeps the previous _cellData (32) and gets the
                ' same caption text as 図番.
                For col = OutdoorUnitCols.No To OutdoorUnitCols.max
                    ' Each outdoor caption spans both fixed rows of its column.
                    Me._item = .GetCellRange(0, CInt(col), 1, CInt(col))
                    Select Case col
                        Case OutdoorUnitCols.No
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 30
                            .Cols(CInt(col)).Width = 25
                        Case OutdoorUnitCols.図番
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 32
                            ' Typed as String, so entries in the drawing number column are stored
                            ' as text.
                            DirectCast(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).DataType = GetType(String)
                            .Cols(CInt(col)).Width = 69
                        Case OutdoorUnitCols.品番
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 33
                            .Cols(CInt(col)).Width = 145
                        Case OutdoorUnitCols.馬力
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 34
                            .Cols(CInt(col)).Width = 41
                        Case OutdoorUnitCols.ボールバルブ
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 35
                            .Cols(CInt(col)).Width = 40
                        Case OutdoorUnitCols.水量
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 36
                            .Cols(CInt(col)).Width = 55
                    End Select
                    '#(16550) 一覧編集画面の変更(2013/12/06)
                    Me._item.Data = Me._root.TextManager.GetText(TextResourceKeys.画面_一覧編集, TestResourceOffsetKeys.Spread, Me._cellData).Replace("|", vbCrLf)
                Next
            End With

            With Me.indoorUnitC1FlexGrid
                .Styles.Normal.WordWrap = True
                .Cols.Count = CInt(IndoorUnitCols.max) + 1
                .Rows.Fixed = 5
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                .Cols(CInt(IndoorUnitCols.No)).AllowMerging = True

                Dim col As IndoorUnitCols
                For col = IndoorUnitCols.No To IndoorUnitCols.max
                    ' Indoor captions span all five fixed rows of their column.
                    Me._item = .GetCellRange(0, CInt(col), 4, CInt(col))
                    Select Case col
                        Case IndoorUnitCols.No
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 40
                            .Cols(CInt(col)).Width = 25
                        Case IndoorUnitCols.室内機No
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 42
                            .Cols(CInt(col)).Width = 50
                        Case IndoorUnitCols.室名称
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 43
                            .Cols(CInt(col)).Width = 100
                        Case IndoorUnitCols.図番
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 44
                            .Cols(CInt(col)).Width = 69
                        Case IndoorUnitCols.品番
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 45
                            .Cols(CInt(col)).Width = 130
                        Case IndoorUnitCols.リモコン種類
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 46
                            .Cols(CInt(col)).Width = 200
                        Case IndoorUnitCols.リモコン台数
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 47
                            .Cols(CInt(col)).Width = 64
                        Case IndoorUnitCols.ウィークリータイマー
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 48
                            .Cols(CInt(col)).Width = 47
                        Case IndoorUnitCols.リレー中継基板
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 49
                            .Cols(CInt(col)).Width = 40
                        Case IndoorUnitCols.夏季DB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 50
                            .Cols(CInt(col)).Width = 53
                        Case IndoorUnitCols.夏季WB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 51
                            .Cols(CInt(col)).Width = 53
                        Case IndoorUnitCols.夏季RH
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 52
                            .Cols(CInt(col)).Width = 53
                        Case IndoorUnitCols.冬季DB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 53
                            .Cols(CInt(col)).Width = 43
                        Case IndoorUnitCols.冬季WB
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 54
                            .Cols(CInt(col)).Width = 43
                        Case IndoorUnitCols.冬季RH
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 55
                            .Cols(CInt(col)).Width = 43
                        Case IndoorUnitCols.室内外機高低差
                            '#(16550) 一覧編集画面の変更(2013/12/06)
                            Me._cellData = 56
                            .Cols(CInt(col)).Width = 63
                    End Select
                    Me._item.Data = Me._root.TextManager.GetText(TextResourceKeys.画面_一覧編集, TestResourceOffsetKeys.Spread, Me._cellData).Replace("|", vbCrLf)
                Next
            End With

            ' Only from here on may AfterRowColChange save and load the unit grids.
            Me._headerInitialized = True
        End Sub

        ''' <summary>
        ''' Writes one tubing system into row _systemWR of the system grid, which the caller must
        ''' set first; ou is not read. Each numeric column also gets its EditMask again per row,
        ''' whose number of &amp; positions sets how many characters the editor offers. For example,
        ''' DB and WB get five positions and RH gets three.
        ''' </summary>
        Private Sub ReadTubingSystem(ByVal ts As DocumentObjects.TubingSystem, ByVal ou As DocumentObjects.OutdoorUnit)

            Dim col As SystemCols
            With Me.systemC1FlexGrid
                For col = SystemCols.No To SystemCols.max
                    Select Case col
                        Case SystemCols.No

                            'ダイアログに表示される物件系統が追加された場合に、室外機系統管理番号を振り直す #(14304)
                            .Item(Me._systemWR, CInt(col)) = (Me._systemWR - .Rows.Fixed + 1).ToString

                        Case SystemCols.系統名称
                            .Item(Me._systemWR, CInt(col)) = ts.Text
                        Case SystemCols.室内外機容量比
                            ' Shows the cooling value of the capacity ratio. OutPutTubingSystem
                            ' does not read column 2 back, so edits there do not reach the system.
                            .Item(Me._systemWR, CInt(col)) = ts.Item(CoolHeatKeys.冷房)
                        Case SystemCols.夏季DB
                            .Item(Me._systemWR, CInt(col)) = ts.Temperature.DB.Summer
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&&"
                        Case SystemCols.夏季WB
                            .Item(Me._systemWR, CInt(col)) = ts.Temperature.WB.Summer
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&&"
                        Case SystemCols.夏季RH
                            .Item(Me._systemWR, CInt(col)) = ts.Temperature.RH.Summer
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&"
                        Case SystemCols.冬季DB
                            .Item(Me._systemWR, CInt(col)) = ts.Temperature.DB.Winter
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&&"
                        Case SystemCols.冬季WB
                            .Item(Me._systemWR, CInt(col)) = ts.Temperature.WB.Winter
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&&"
                        Case SystemCols.冬季RH
                            .Item(Me._systemWR, CInt(col)) = ts.Temperature.RH.Winter
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&"
                        Case SystemCols.夏季水温
                            .Item(Me._systemWR, CInt(col)) = ts.WaterTemp.Summer
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.冬季水温
                            .Item(Me._systemWR, CInt(col)) = ts.WaterTemp.Winter
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.室内外機高低差
                            .Item(Me._systemWR, CInt(col)) = ts.Elevation
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&&&"
                        Case SystemCols.相当長の係数
                            .Item(Me._systemWR, CInt(col)) = ts.MeasureCoefficient
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&"
                        Case SystemCols.不凍液濃度  '#(18428) 2015/09/10 スプレッドシートに不凍液濃度の値を表示します。
                            .Item(Me._systemWR, CInt(col)) = ts.AntiFreezeSolution
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.最小室寸法_縦
                            .Item(Me._systemWR, CInt(col)) = ts.MinRoomDimensionLength
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.最小室寸法_横
                            .Item(Me._systemWR, CInt(col)) = ts.MinRoomDimensionWidth
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.最小室寸法_高さ
                            .Item(Me._systemWR, CInt(col)) = ts.MinRoomDimensionHeight
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.最小室寸法_最下層_縦   '#(17439)
                            .Item(Me._systemWR, CInt(col)) = ts.MinBottomFloorRoomDimensionLength
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.最小室寸法_最下層_横
                            .Item(Me._systemWR, CInt(col)) = ts.MinBottomFloorRoomDimensionWidth
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.最小室寸法_最下層_高さ
                            .Item(Me._systemWR, CInt(col)) = ts.MinBottomFloorRoomDimensionHeight
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                        Case SystemCols.水量
                            .Item(Me._systemWR, CInt(col)) = ts.WaterFlow
                            CType(.Cols(CInt(col)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"
                    End Select
                Next
            End With
        End Sub

        ''' <summary>
        ''' Refills the outdoor grid with ts's units. The row count is reset to the fixed rows plus
        ''' the unit count, rows are numbered from 1, and the grid is locked for read-only systems.
        ''' 馬力 is formatted "0.0" (10 becomes "10.0") and 水量 "#0.0" (12.34 becomes "12.3"). Rows
        ''' follow the ts.OutdoorUnits order, which OutPutOutdoorUnit relies on when writing back.
        ''' </summary>
        Private Sub ReadOutdoorUnit(ByVal ts As DocumentObjects.TubingSystem)
            With Me.outdoorUnitC1FlexGrid
                ''----------------add '#(13812) 高速化対応
                .Redraw = False
                ''----------------
                .Rows.Count = .Rows.Fixed + ts.OutdoorUnits.Count
                Me._outdoorWR = CInt(.Rows.Fixed)
                For Each ou As DocumentObjects.OutdoorUnit In ts.OutdoorUnits

                    .Item(Me._outdoorWR, CInt(OutdoorUnitCols.No)) = Me._outdoorWR - CInt(.Rows.Fixed) + 1

                    .Item(Me._outdoorWR, CInt(OutdoorUnitCols.図番)) = ou.DrawingNumber
                    .Item(Me._outdoorWR, CInt(OutdoorUnitCols.品番)) = ou.Master.Text
                    DirectCast(.Cols(CInt(OutdoorUnitCols.品番)), C1.Win.C1FlexGrid.Column).DataType = GetType(String)
                    .Item(Me._outdoorWR, CInt(OutdoorUnitCols.馬力)) = ou.Master.HorsePower.ToString("0.0")
                    ' The cell gets a Boolean rather than text, and OutPutOutdoorUnit converts it
                    ' back with CType.
                    If ou.Ballvalve Then
                        .Item(Me._outdoorWR, CInt(OutdoorUnitCols.ボールバルブ)) = True
                    Else
                        .Item(Me._outdoorWR, CInt(OutdoorUnitCols.ボールバルブ)) = False
                    End If
                    .Item(Me._outdoorWR, CInt(OutdoorUnitCols.水量)) = ou.WaterFlow.ToString("#0.0")

                    CType(.Cols(CInt(OutdoorUnitCols.水量)), C1.Win.C1FlexGrid.Column).EditMask = "&&&&"

                    Me._outdoorWR += 1
                Next
                ' Locks the whole grid for read-only systems. Because this runs on every load,
                ' selecting an editable system unlocks it again.
                .AllowEditing = Not ts.IsReadOnly
                ''----------------add '#(13812) 高速化対応
                .Redraw = True
                ''----------------add
            End With
        End Sub

        ''' <summary>
        ''' Refills the indoor grid like ReadOutdoorUnit, in ts.IndoorUnits order, and sets the info
        ''' label for read-only systems. The remote controller cell shows the list text whose key
        ''' equals the unit's RemoteControllerKey.
        ''' </summary>
        Private Sub ReadIndoorUnit(ByVal ts As DocumentObjects.TubingSystem)
            With Me.indoorUnitC1FlexGrid
                ''----------------add '#(13812) 高速化対応
                .Redraw = False
                ''----------------
                .Rows.Count = .Rows.Fixed + ts.IndoorUnits.Count
                Me._indoorWR = CInt(.Rows.Fixed)
                For Each iu As DocumentObjects.IndoorUnit In ts.IndoorUnits
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.No)) = Me._indoorWR - CInt(.Rows.Fixed) + 1
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.室内機No)) = iu.Order.ToString
                    .Cols(CInt(IndoorUnitCols.室内機No)).EditMask = "&&"
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.室名称)) = iu.RoomName
                    DirectCast(.Cols(CInt(IndoorUnitCols.室名称)), C1.Win.C1FlexGrid.Column).DataType = GetType(String)
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.図番)) = iu.DrawingNumber
                    DirectCast(.Cols(CInt(IndoorUnitCols.図番)), C1.Win.C1FlexGrid.Column).DataType = GetType(String)
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.品番)) = iu.Master.Text
                    DirectCast(.Cols(CInt(IndoorUnitCols.品番)), C1.Win.C1FlexGrid.Column).DataType = GetType(String)
                    '#(16873) second_lookのontrolのAdd処理部分を共通化(2014/03/28)
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.リモコン種類)) = FixedDatas.RemoteControllers(0)
                    For i As Integer = 0 To FixedDatas.RemoteControllers.Count - 1
                        If CInt(FixedDatas.RemoteControllers.Keys(i)) = iu.RemoteControllerKey Then
                            .Item(Me._indoorWR, CInt(IndoorUnitCols.リモコン種類)) = FixedDatas.RemoteControllers(i)
                            Exit For
                        End If
                    Next i
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.リモコン台数)) = iu.RemoteControllerCount.ToString
                    .Cols(CInt(IndoorUnitCols.リモコン台数)).EditMask = "&&"
                    If iu.Timer Then
                        .Item(Me._indoorWR, CInt(IndoorUnitCols.ウィークリータイマー)) = True
                    Else
                        .Item(Me._indoorWR, CInt(IndoorUnitCols.ウィークリータイマー)) = False
                    End If
                    If iu.RelayBoard Then
                        .Item(Me._indoorWR, CInt(IndoorUnitCols.リレー中継基板)) = True
                    Else
                        .Item(Me._indoorWR, CInt(IndoorUnitCols.リレー中継基板)) = False
                    End If
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.夏季DB)) = iu.Temperature.DB.Summer.ToString
                    .Cols(CInt(IndoorUnitCols.夏季DB)).EditMask = "&&&&&"
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.夏季WB)) = iu.Temperature.WB.Summer.ToString
                    .Cols(CInt(IndoorUnitCols.夏季WB)).EditMask = "&&&&&"
                    .Cols(CInt(IndoorUnitCols.夏季RH)).EditMask = "&&&"
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.夏季RH)) = iu.Temperature.RH.Summer.ToString
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.冬季DB)) = iu.Temperature.DB.Winter.ToString
                    .Cols(CInt(IndoorUnitCols.冬季DB)).EditMask = "&&&&&"
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.冬季WB)) = iu.Temperature.WB.Winter.ToString
                    .Cols(CInt(IndoorUnitCols.冬季WB)).EditMask = "&&&&&"
                    .Cols(CInt(IndoorUnitCols.冬季RH)).EditMask = "&&&"
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.冬季RH)) = iu.Temperature.RH.Winter.ToString
                    .Item(Me._indoorWR, CInt(IndoorUnitCols.室内外機高低差)) = iu.Elevation.ToString
                    .Cols(CInt(IndoorUnitCols.室内外機高低差)).EditMask = "&&&&&&"

                    Me._indoorWR += 1
                Next

                ' The message in _infoLabel is shown only while a read-only system is selected,
                ' and is cleared for any other system.
                If ts.IsReadOnly Then
                    .AllowEditing = False
                    Me._infoLabel.Text = "特注室外機が設置されています。編集するには「ヘルプ」－「管理者用」から機能解除してください。"
                Else
                    .AllowEditing = True
                    Me._infoLabel.Text = ""
                End If

                ''----------------add '#(13812) 高速化対応
                .Redraw = True
                ''----------------add
            End With
        End Sub

        ''' <summary>
        ''' Copies the system grid back into _tubingSystems, pairing the first non-fixed row with
        ''' the first system and so on, so rows must stay in collection order. Columns 1 and 3 to 20
        ''' map by their SystemCols positions; columns 0 and 2 and the ou argument are not read.
        ''' Each numeric cell must convert with CDbl, or an InvalidCastException stops the OK
        ''' handler before Reflection.
        ''' </summary>
        Private Sub OutPutTubingSystem(ByVal ou As DocumentObjects.OutdoorUnit)
            '大空間の吹出し口一覧の内容が上書きされてしまうため削除(#11366 2012-01-20)
            With Me.systemC1FlexGrid
                ' Reading starts at the first data row; with 5 fixed rows, the first system reads
                ' row 5.
                Dim systemIndex As Integer = CInt(.Rows.Fixed)
                For Each ts As DocumentObjects.TubingSystem In Me._tubingSystems
                    ts.Text = .Item(systemIndex, 1).ToString
                    ts.Temperature.DB.Summer = CDbl(.Item(systemIndex, 3))
                    ts.Temperature.WB.Summer = CDbl(.Item(systemIndex, 4))
                    ts.Temperature.RH.Summer = CDbl(.Item(systemIndex, 5))
                    ts.Temperature.DB.Winter = CDbl(.Item(systemIndex, 6))
                    ts.Temperature.WB.Winter = CDbl(.Item(systemIndex, 7))
                    ts.Temperature.RH.Winter = CDbl(.Item(systemIndex, 8))
                    ts.WaterTemp.Summer = CDbl(.Item(systemIndex, 9))
                    ts.WaterTemp.Winter = CDbl(.Item(systemIndex, 10))
                    ts.Elevation = CDbl(.Item(systemIndex, 11))
                    ts.MeasureCoefficient = CDbl(.Item(systemIndex, 12))
                    ts.AntiFreezeSolution = CDbl(.Item(systemIndex, 13))
                    ts.MinRoomDimensionLength = CDbl(.Item(systemIndex, 14))
                    ts.MinRoomDimensionWidth = CDbl(.Item(systemIndex, 15))
                    ts.MinRoomDimensionHeight = CDbl(.Item(systemIndex, 16))
                    ts.MinBottomFloorRoomDimensionLength = CDbl(.Item(systemIndex, 17))   '#(17439)
                    ts.MinBottomFloorRoomDimensionWidth = CDbl(.Item(systemIndex, 18))
                    ts.MinBottomFloorRoomDimensionHeight = CDbl(.Item(systemIndex, 19))
                    ts.WaterFlow = CDbl(.Item(systemIndex, 20))

                    systemIndex += 1
                Next
            End With

            ' Runs only when the main window has one tab per system. Tabs are paired with systems
            ' by position, and any tab whose caption differs from the system name at the same
            ' index is renamed. With different counts, nothing is renamed.
            If Me._tubingSystems.Count = Me._root.MainWindow.systemC1DockingTab.TabPages.Count Then
                For ii As Integer = 0 To Me._root.MainWindow.systemC1DockingTab.TabPages.Count - 1
                    If Me._root.MainWindow.systemC1DockingTab.TabPages(ii).Text = Me._tubingSystems.ItemAt(ii).Text Then
                        Continue For
                    End If

                    Me._root.MainWindow.systemC1DockingTab.TabPages(ii).Text = Me._tubingSystems.ItemAt(ii).Text
                Next
            End If

        End Sub

        ''' <summary>
        ''' Writes back only the drawing number (column 1) and the ball valve flag of each outdoor
        ''' unit of ts, reading rows in the order ReadOutdoorUnit wrote them. An empty drawing cell
        ''' leaves the unit's value unchanged. ts must be the system the grid was loaded from.
        ''' </summary>
        Private Sub OutPutOutdoorUnit(ByVal ts As DocumentObjects.TubingSystem)
            With Me.outdoorUnitC1FlexGrid
                Dim ouIndex As Integer = CInt(.Rows.Fixed)
                For Each ou As DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                    If Not (.Item(ouIndex, 1) Is Nothing) Then
                        ou.DrawingNumber = .Item(ouIndex, 1).ToString
                    End If
                    ou.Ballvalve = CType(.Item(ouIndex, CInt(OutdoorUnitCols.ボールバルブ)), Boolean)
                    ouIndex += 1
                Next
            End With
        End Sub

        ''' <summary>
        ''' Writes every indoor column except No and 品番 back to the units of ts, row by row in
        ''' ReadIndoorUnit's order. The remote controller key is reset to None, then set from the
        ''' first list entry whose text equals the cell, so unmatched text stores None. Order, count
        ''' and temperature cells must convert to numbers, or the conversion throws.
        ''' </summary>
        Private Sub OutPutIndoorUnit(ByVal ts As DocumentObjects.TubingSystem)
            With Me.indoorUnitC1FlexGrid
                Dim iuIndex As Integer = CInt(.Rows.Fixed)
                For Each iu As DocumentObjects.IndoorUnit In ts.IndoorUnits
                    iu.Order = CType(.Item(iuIndex, CInt(IndoorUnitCols.室内機No)), Integer)
                    iu.RoomName = .Item(iuIndex, CInt(IndoorUnitCols.室名称)).ToString
                    iu.DrawingNumber = CType(.Item(iuIndex, CInt(IndoorUnitCols.図番)), String)
                    iu.RemoteControllerKey = RemoteControllerKeys.None
                    '#(16873) second_lookのontrolのAdd処理部分を共通化(2014/03/28)
                    For i As Integer = 0 To FixedDatas.RemoteControllers.Count - 1
                        If .Item(iuIndex, CInt(IndoorUnitCols.リモコン種類)).ToString = FixedDatas.RemoteControllers(i) Then
                            iu.RemoteControllerKey = CType(FixedDatas.RemoteControllers.Keys(i), RemoteControllerKeys)
                            Exit For
                        End If
                    Next i
                    iu.RemoteControllerCount = CType(.Item(iuIndex, CInt(IndoorUnitCols.リモコン台数)), Integer)
                    iu.Timer = CType(.Item(iuIndex, CInt(IndoorUnitCols.ウィークリータイマー)), Boolean)
                    iu.RelayBoard = CType(.Item(iuIndex, CInt(IndoorUnitCols.リレー中継基板)), Boolean)
                    iu.Temperature.DB.Summer = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.夏季DB)))
                    iu.Temperature.WB.Summer = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.夏季WB)))
                    iu.Temperature.RH.Summer = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.夏季RH)))
                    iu.Temperature.DB.Winter = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.冬季DB)))
                    iu.Temperature.WB.Winter = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.冬季WB)))
                    iu.Temperature.RH.Winter = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.冬季RH)))
                    iu.Elevation = CDbl(.Item(iuIndex, CInt(IndoorUnitCols.室内外機高低差)))
                    iuIndex += 1
                Next
            End With
        End Sub

        ''' <summary>
        ''' Imports each edited copy into the document system with the same Key. The copies were
        ''' keyed from the document in the constructor, so each document system finds its copy as
        ''' long as the document's systems are unchanged while the dialog is open.
        ''' </summary>
        Private Sub Reflection()
            For Each ts As DocumentObjects.TubingSystem In Me._root.ActiveDocument.TubingSystems
                ts.Import(Me._tubingSystems.Item(ts.Key), True, False)
            Next
        End Sub

        ''' <summary>
        ''' Order matters. The unit grids hold only the selected system, so they are saved first;
        ''' then the system grid is saved for all systems; only then is the copy imported into the
        ''' document. With no systems, _systemIndex stays -1 and the unit step is skipped.
        ''' </summary>
        Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click

            If 0 <= Me._systemIndex And Me._systemIndex <= Me._tubingSystems.Count - 1 Then
                Me.OutPutOutdoorUnit(Me._tubingSystems.ItemAt(Me._systemIndex))
                Me.OutPutIndoorUnit(Me._tubingSystems.ItemAt(Me._systemIndex))
            End If

            Dim ou As DocumentObjects.OutdoorUnit = Nothing
            Me.OutPutTubingSystem(ou)

            Me.Reflection()

            Me.Close()
        End Sub


        Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
            ' Closing without Reflection leaves the document as it was; the edits stay only in the
            ' copy.
            Me.Close()
        End Sub

        ''' <summary>
        ''' Runs the temperature check on the edited system cell. On rejection, the cell gets back
        ''' the value saved when the selection reached it. This grid's AfterEdit also triggers
        ''' c1FlexGrid_Edit.
        ''' </summary>
        Private Sub systemC1FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles systemC1FlexGrid.AfterEdit
            'システム初期表示後に室外機系統タブ側にフォーカスを移しても室外機系統タブ側の項目がアクティブにならない対応(#11409 7/18 追加)
            Dim cancel As Boolean = False
            Me.OnTemperatureValidating(Me.systemC1FlexGrid, cancel)
            If cancel Then
                Me.systemC1FlexGrid.SetData(Me.systemC1FlexGrid.Row, Me.systemC1FlexGrid.Col, Me._preValue, False)  '#(18014) 一覧編集で温度を入力した際の温度の処理を修正
                e.Cancel = True
            End If
        End Sub

        Private Sub systemC1FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles systemC1FlexGrid.BeforeEdit
        End Sub

        ''' <summary>
        ''' Keeps the unit grids in step with the selected system row. Example: with 5 fixed rows,
        ''' moving to row 7 means system 2. If that differs from _systemIndex, the unit grids are
        ''' first saved into the previous system, then reloaded from system 2. Moving within the
        ''' same row only updates _preValue.
        ''' </summary>
        Private Sub systemC1FlexGrid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles systemC1FlexGrid.AfterRowColChange
            If Not Me._headerInitialized Then Exit Sub

            Dim ou As DocumentObjects.OutdoorUnit = Nothing
            Dim ts As DocumentObjects.TubingSystem = Nothing
            ou = Nothing

            If Me._systemIndex <> e.NewRange.r1 - CInt(Me.systemC1FlexGrid.Rows.Fixed) Then

                ' Skips saving while no system has been loaded yet (-1).
                If Me._systemIndex >= 0 Then
                    ts = Me._tubingSystems.ItemAt(Me._systemIndex)
                    Me.OutPutOutdoorUnit(ts)
                    Me.OutPutIndoorUnit(ts)
                End If

                ' The new index is accepted only if it is within the system list.
                If e.NewRange.r1 - CInt(Me.systemC1FlexGrid.Rows.Fixed) <= Me._tubingSystems.Count - 1 Then
                    Me.Cursor = Cursors.WaitCursor

                    Me._systemIndex = e.NewRange.r1 - CInt(Me.systemC1FlexGrid.Rows.Fixed)
                    ts = Me._tubingSystems.ItemAt(Me._systemIndex)

                    Me.ReadOutdoorUnit(ts)
                    Me.ReadIndoorUnit(ts)

                    Me.Cursor = Cursors.Default
                End If
            End If

            '#(18014) 一覧編集画面にてテキストの切り捨て 2013/11/29 追加
            '最大最小温度チェック用に値を保存しておく
            Select Case Me.systemC1FlexGrid.Col
                ' Columns 3 to 8 are the summer and winter DB, WB and RH columns that
                ' OnTemperatureValidating checks; any other column stores 0.
                Case 3, 4, 5, 6, 7, 8
                    Me._preValue = ConvertValue.ToDouble(Me.systemC1FlexGrid.GetData(Me.systemC1FlexGrid.Row, Me.systemC1FlexGrid.Col).ToString)
                Case Else
                    Me._preValue = 0
            End Select
        End Sub

        ''' <summary>
        ''' A changed 室内機No renumbers the other units. Every other column goes through the
        ''' temperature check, which returns without action for non-temperature columns.
        ''' c1FlexGrid_Edit also runs on this event.
        ''' </summary>
        Private Sub indoorUnitC1FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles indoorUnitC1FlexGrid.AfterEdit
            Dim cancel As Boolean

            Select Case e.Col
                Case CInt(IndoorUnitCols.室内機No)
                    Me.RefreshIndoorUnitNumber(e.Row)
                Case Else
                    '#(18014) 一覧編集画面にて テキストの切り捨て 2013/11/29 追加
                    cancel = False
                    Me.OnTemperatureValidating(Me.indoorUnitC1FlexGrid, cancel)

                    If cancel Then
                        Me.indoorUnitC1FlexGrid.SetData(Me.indoorUnitC1FlexGrid.Row, Me.indoorUnitC1FlexGrid.Col, _
                                                        Me._preValue, False) '#(18014) 一覧編集画面にて テキストの切り捨て
                        e.Cancel = True
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Saves the value of the indoor temperature column the selection lands on (columns 9 to
        ''' 14), so a rejected edit can be undone.
        ''' </summary>
        Private Sub indoorUnitC1FlexGrid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles indoorUnitC1FlexGrid.AfterRowColChange
            With Me.indoorUnitC1FlexGrid
                Select Case .Col
                    Case CInt(IndoorUnitCols.夏季DB), CInt(IndoorUnitCols.夏季WB), _
                            CInt(IndoorUnitCols.夏季RH), CInt(IndoorUnitCols.冬季DB), _
                            CInt(IndoorUnitCols.冬季WB), CInt(IndoorUnitCols.冬季RH)
                        Me._preValue = ConvertValue.ToDouble(.GetData(.Row, .Col).ToString)
                    Case Else
                        Me._preValue = 0
                End Select
            End With
        End Sub

        ''' <summary>
        ''' Fixed rows are skipped. The combo list is cleared for every edit and rebuilt only for
        ''' the remote controller column, so other columns open a plain editor. Example: with 5
        ''' fixed rows, editing row 6 builds the list for indoor unit 1 of the selected system.
        ''' </summary>
        Private Sub indoorUnitC1FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles indoorUnitC1FlexGrid.BeforeEdit
            With Me.indoorUnitC1FlexGrid
                If e.Row < .Rows.Fixed Then
                    Exit Sub
                End If

                .ComboList = String.Empty
                Select Case e.Col
                    Case CInt(IndoorUnitCols.リモコン種類)
                        'か処理はメソッドとした
                        Me.indoorUnitC1FlexGrid.ComboList = Me.GetRemoteControllerComboList(Me._tubingSystems.ItemAt(Me._systemIndex).IndoorUnits.ItemAt(e.Row - CInt(Me.indoorUnitC1FlexGrid.Rows.Fixed)))
                    Case Else
                End Select
            End With
        End Sub

        ''' <summary>
        ''' Reformats an edited 水量 entry to one decimal, so "3" becomes "3.0"; the cell content must
        ''' convert to Double.
        ''' </summary>
        Private Sub outdoorUnitC1FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles outdoorUnitC1FlexGrid.AfterEdit
            Dim editValue As Double

            With Me.outdoorUnitC1FlexGrid
                Select Case e.Col
                    Case CInt(OutdoorUnitCols.水量)
                        editValue = CType(.Item(e.Row, e.Col), Double)
                        .Item(e.Row, e.Col) = editValue.ToString("#0.0")
                    Case Else
                End Select
            End With
        End Sub

        ''' <summary>
        ''' Renumbers column 2 of the outdoor grid around the number in changedRow: the remaining
        ''' rows get 1, 2, 3 in turn, skipping newNumber. Each pass picks the entry with the
        ''' smallest stored value, with ties going to the earliest row. Every entry here stores the
        ''' changed row's value, so rows are numbered in row order. The cells must hold boxed
        ''' Integers for DirectCast.
        ''' </summary>
        Private Sub RefreshOutdoorUnitNumber(ByVal changedRow As Integer)
            Me.outdoorUnitC1FlexGrid.Redraw = False
            'ソート済みのList
            Dim newNumber As Integer = DirectCast(Me.outdoorUnitC1FlexGrid.Item(changedRow, 2), Integer)
            Dim sorted As New SortedList(Of Integer, Integer)
            For i As Integer = CInt(Me.outdoorUnitC1FlexGrid.Rows.Fixed) To Me.outdoorUnitC1FlexGrid.Rows.Count - 1
                If i = changedRow Then
                    Continue For
                End If
                Dim val As Integer = DirectCast(Me.outdoorUnitC1FlexGrid.Item(changedRow, 2), Integer)
                sorted.Add(i, val)
            Next

            Dim current As Integer = 0
            While sorted.Count > 0
                current += 1
                If current = newNumber Then
                    current += 1
                End If

                Dim index As Integer = 0
                For i As Integer = 0 To sorted.Count - 1
                    Dim val As Integer = sorted.Values(i)

                    If val < sorted.Values(index) Then
                        index = i
                    End If
                Next

                Me.outdoorUnitC1FlexGrid.Item(sorted.Keys(index), 2) = current
                sorted.RemoveAt(index)
            End While


            Me.outdoorUnitC1FlexGrid.Redraw = True
        End Sub
        ''' <summary>
        ''' Renumbers 室内機No so the numbers stay 1 to N, with the edited row keeping its new value.
        ''' The typed number is first clamped: with four units, 9 becomes 4 and 0 becomes 1. The
        ''' other rows then receive the remaining numbers in order of their old numbers. Example:
        ''' with numbers 1, 2, 3, 4 and the last row changed to 2, current 1 goes to the row holding
        ''' 1. Then 2 is skipped, so 3 goes to the row holding 2 and 4 to the row holding 3, giving
        ''' 1, 3, 4, 2.
        ''' </summary>
        Private Sub RefreshIndoorUnitNumber(ByVal changedRow As Integer)
            Me.indoorUnitC1FlexGrid.Redraw = False

            Dim newNumber As Integer = CType(Me.indoorUnitC1FlexGrid.Item(changedRow, 1), Integer)
            If newNumber > Me.indoorUnitC1FlexGrid.Rows.Count - Me.indoorUnitC1FlexGrid.Rows.Fixed Or
                newNumber <= 0 Then
                newNumber = If(newNumber <= 0, 1, Me.indoorUnitC1FlexGrid.Rows.Count - Me.indoorUnitC1FlexGrid.Rows.Fixed)
                Me.indoorUnitC1FlexGrid.Item(changedRow, 1) = newNumber
            End If

            'ソート済みのList
            Dim sorted As New SortedList(Of Integer, Integer)

            ' Entries are keyed by row index, so Keys run in ascending row order and a tie on the
            ' old number goes to the upper row.
            For i As Integer = CInt(Me.indoorUnitC1FlexGrid.Rows.Fixed) To Me.indoorUnitC1FlexGrid.Rows.Count - 1
                If i = changedRow Then
                    Continue For
                End If

                Dim val As Integer = CInt(Me.indoorUnitC1FlexGrid.Item(i, 1))
                sorted.Add(i, val)
            Next

            Dim current As Integer = 0
            While sorted.Count > 0
                current += 1
                ' One skip is enough, because only one number is reserved.
                If current = newNumber Then
                    current += 1
                End If

                Dim index As Integer = 0
                ' Linear search for the smallest old number among rows not yet renumbered;
                ' RemoveAt then drops that entry, so each row is assigned once.
                For i As Integer = 0 To sorted.Count - 1
                    Dim val As Integer = sorted.Values(i)

                    If val < sorted.Values(index) Then
                        index = i
                    End If
                Next

                Me.indoorUnitC1FlexGrid.Item(sorted.Keys(index), 1) = current
                sorted.RemoveAt(index)
            End While


            Me.indoorUnitC1FlexGrid.Redraw = True
        End Sub

        ''' <summary>
        ''' Reapplies right alignment to columns 2 to 4 on every selection change, the same setting
        ''' the Load handler makes.
        ''' </summary>
        Private Sub systemC1FlexGrid_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles systemC1FlexGrid.SelChange
            'Outdoorの列を非表示にした場合、値が全て消えてしまう。#11091
            Me.systemC1FlexGrid.Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            Me.systemC1FlexGrid.Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            Me.systemC1FlexGrid.Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        End Sub
        ''' <summary>
        ''' Checks the current cell of either grid after an edit and keeps the DB, WB and RH of one
        ''' season consistent. The column chooses the season and the limits: system columns 3 to 8
        ''' use ActiveSystem's GetMin/MaxTemperature, and indoor columns 9 to 14 use the inside
        ''' variants. Any other column returns with cancel False. An out-of-range value shows a
        ''' message with the limits and sets cancel. Otherwise an RH edit recomputes WB from DB and
        ''' RH, and a DB or WB edit recomputes RH from DB and WB, writing the result into the
        ''' sibling cell.
        ''' </summary>
        Private Sub OnTemperatureValidating(ByVal sender As Object, ByRef cancel As Boolean)
            Dim ascMaxTemperature As Temperature = Nothing
            Dim max As Double = 0
            Dim ascMinTemperature As Temperature = Nothing
            Dim min As Double = 0
            Dim cTemp As Double = 0 ' temperature
            Dim cRH As Double = 0
            Dim asc As C1.Win.C1FlexGrid.C1FlexGrid
            Dim temp As Double
            Dim cWB As Double = 0
            Dim tmp As Double = 0

            ' systemFlag marks a summer column and picks the summer DB, WB and RH cells below.
            ' wbFlag marks an RH column, meaning WB must be recomputed. Example: system column 7
            ' (winter WB) sets neither flag, so RH is recomputed into column 8.
            Dim systemFlag As Boolean = False
            Dim wbFlag As Boolean = False

            cancel = False
            asc = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            If asc Is Me.systemC1FlexGrid Then
                ascMaxTemperature = _document.ActiveSystem.GetMaxTemperature
                ascMinTemperature = _document.ActiveSystem.GetMinTemperature
                Select Case asc.Col
                    Case 3
                        min = ascMinTemperature.DB.Summer
                        max = ascMaxTemperature.DB.Summer
                        systemFlag = True
                    Case 6
                        min = ascMinTemperature.DB.Winter
                        max = ascMaxTemperature.DB.Winter
                    Case 4
                        min = ascMinTemperature.WB.Summer
                        max = ascMaxTemperature.WB.Summer
                        systemFlag = True
                    Case 7
                        min = ascMinTemperature.WB.Winter
                        max = ascMaxTemperature.WB.Winter
                    Case 5
                        min = ascMinTemperature.RH.Summer
                        max = ascMaxTemperature.RH.Summer
                        systemFlag = True
                        wbFlag = True
                    Case 8
                        min = ascMinTemperature.RH.Winter
                        max = ascMaxTemperature.RH.Winter
                        wbFlag = True
                    Case Else
                        Exit Sub
                End Select

                ' DB and WB of the chosen season pass through Localize.GetTemperature before the
                ' calculation, while RH is used as entered.
                cTemp = Localize.GetTemperature(ConvertValue.ToDouble(asc.GetData(asc.Row, If(systemFlag, 3, 6)).ToString()))
                cWB = Localize.GetTemperature(ConvertValue.ToDouble(asc.GetData(asc.Row, If(systemFlag, 4, 7)).ToString()))
                tmp = ConvertValue.ToDouble(asc.GetData(asc.Row, If(systemFlag, 5, 8)).ToString())

            Else
                ascMaxTemperature = _document.ActiveSystem.GetMaxInsideTemperature
                ascMinTemperature = _document.ActiveSystem.GetMinInsideTemperature

                Select Case asc.Col
                    Case 9
                        min = ascMinTemperature.DB.Summer
                        max = ascMaxTemperature.DB.Summer
                        systemFlag = True

                    Case 12
                        min = ascMinTemperature.DB.Winter
                        max = ascMaxTemperature.DB.Winter

                    Case 10
                        min = ascMinTemperature.WB.Summer
                        max = ascMaxTemperature.WB.Summer
                        systemFlag = True

                    Case 13
                        min = ascMinTemperature.WB.Winter
                        max = ascMaxTemperature.WB.Winter

                    Case 11
                        min = ascMinTemperature.RH.Summer
                        max = ascMaxTemperature.RH.Summer
                        systemFlag = True
                        wbFlag = True
                    Case 14
                        min = ascMinTemperature.RH.Winter
                        max = ascMaxTemperature.RH.Winter
                        wbFlag = True
                    Case Else
                        Exit Sub
                End Select


                cTemp = Localize.GetTemperature(ConvertValue.ToDouble(asc.GetData(asc.Row, If(systemFlag, 9, 12)).ToString()))
                cWB = Localize.GetTemperature(ConvertValue.ToDouble(asc.GetData(asc.Row, If(systemFlag, 10, 13)).ToString()))
                tmp = ConvertValue.ToDouble(asc.GetData(asc.Row, If(systemFlag, 11, 14)).ToString())
            End If

            ' The range check uses the cell value as entered, without the Localize conversion that
            ' is applied to cTemp and cWB.
            temp = ConvertValue.ToDouble(asc.GetData(asc.Row, asc.Col).ToString())
            If temp < min Or temp > max Then
                Dim strMessage As String
                ' Message 16401 followed by message 16402 formatted with the lower and upper
                ' limits.
                strMessage = Me._root.TextManager.GetText(16401) & vbCrLf & _
                Me._root.TextManager.GetFormattedText(16402, min.ToString, max.ToString)
                MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cancel = True
                Exit Sub
            End If

            '相対湿度関連の編集があった場合は、湿球温度を再計算する。
            '湿球温度の編集があった場合は、相対湿度を再計算する。

            Dim calcTemp As New DocumentObjects.CalcTemperature
            Dim calcWB As Boolean = False
            Dim calcCol As Integer = 0

            ' Example: editing winter RH in the indoor grid (column 14) sets wbFlag but not
            ' systemFlag, so WB is recomputed into column 13.
            If wbFlag Then  '相対湿度が編集済みであれば、相対湿度を使って湿球温度を再計算
                calcWB = True
                ' The WB result goes through Localize.ConvTemperatureF before it is written and is
                ' formatted with one decimal; a recomputed RH is written with no decimals.
                cWB = Localize.ConvTemperatureF(calcTemp.GetWB(cTemp, cWB, tmp))
                If asc Is Me.systemC1FlexGrid Then
                    calcCol = If(systemFlag, 4, 7)
                Else
                    calcCol = If(systemFlag, 10, 13)
                End If
            Else                'それ以外であれば、相対湿度を再計算する。
                tmp = calcTemp.GetRH(cTemp, cWB)
                If asc Is Me.systemC1FlexGrid Then
                    calcCol = If(systemFlag, 5, 8)
                Else
                    calcCol = If(systemFlag, 11, 14)
                End If
            End If

            ' Both branches write the same way. SetData is called with coercion off, so the
            ' formatted text is stored as it is.
            If systemFlag Then
                If calcWB Then
                    asc.SetData(asc.Row, calcCol, cWB.ToString(ConvertFormat("0.0")), False)
                Else
                    asc.SetData(asc.Row, calcCol, tmp.ToString(ConvertFormat("0")), False)
                End If
            Else
                If calcWB Then
                    asc.SetData(asc.Row, calcCol, cWB.ToString(ConvertFormat("0.0")), False)
                Else
                    asc.SetData(asc.Row, calcCol, tmp.ToString(ConvertFormat("0")), False)
                End If
            End If

        End Sub

        ''' <summary>
        ''' After validation on losing focus, the grid shows whole-row selection highlighted even
        ''' without focus. GotFocus switches back to cell selection with no highlight.
        ''' </summary>
        Private Sub systemC1FlexGrid_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles systemC1FlexGrid.Validated
            Me.systemC1FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            Me.systemC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        End Sub

        Private Sub systemC1FlexGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles systemC1FlexGrid.GotFocus
            Me.systemC1FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
            Me.systemC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        End Sub

        '************************************************************
        '   機能      : FlexGridのEditイベント時の入力文字数制限機能
        '   備考      : #(14286) ダイアログに系統Noを追加
        '************************************************************
        Private Sub c1FlexGrid_Edit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles outdoorUnitC1FlexGrid.AfterEdit, _
                                                                                                                          indoorUnitC1FlexGrid.AfterEdit, _
                                                                                                                          systemC1FlexGrid.AfterEdit

            ' Runs on AfterEdit of all three grids, alongside each grid's own AfterEdit handler,
            ' and cuts text to a byte limit measured in Shift_JIS. The limit is 32 bytes for the
            ' system name and the room name, 16 for the outdoor and indoor drawing numbers, and
            ' none for other columns (maxByteCount 0). Characters are removed from the end until
            ' the text fits; for example, a room name of 20 double-byte characters (40 bytes) is
            ' cut to 16 (32 bytes).
            Dim ctrl As C1.Win.C1FlexGrid.C1FlexGrid
            Dim currentStr As String

            currentStr = ""

            Dim inputByteCount As Integer = 0

            Dim maxByteCount As Integer = 0

            ctrl = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            currentStr = ctrl.Item(e.Row, e.Col).ToString

            '受け取った'System.Windows.Forms.Control'が該当する入力制限
            '個所かチェック
            Select Case ctrl.Name
                ' Grids are told apart by Name, so the three grids must keep distinct names.
                Case Me.systemC1FlexGrid.Name
                    '一字分として挙がっているものはすべて(16*2-1)にする。
                    If e.Col = 1 Then '系統名入力は32bytesで制限。
                        maxByteCount = 32
                    End If
                Case Me.outdoorUnitC1FlexGrid.Name
                    If e.Col = 1 Then '室外機図番入力は16bytesで制限。
                        maxByteCount = 16
                    End If
                Case Me.indoorUnitC1FlexGrid.Name
                    If e.Col = 2 Then '室内機室名称は32bytesで制限。
                        maxByteCount = 32
                    ElseIf e.Col = 3 Then '室内機図番入力は16bytesで制限。
                        maxByteCount = 16
                    End If
            End Select

            If maxByteCount > 0 Then
                If currentStr.Length > 0 Then
                    'バイト制限がかかっていれば、バイト制限をオーバーしていないかチェックする。
                    inputByteCount = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(currentStr)

                    If inputByteCount > maxByteCount Then
                        'バイト制限をオーバーしている場合は、maxByteCount以内に収まるよう掲載数を減らしていく。
                        Dim fixedStr As String = ""
                        ' Tries ever shorter prefixes from the full length down, so the first one
                        ' that fits is the longest, and SetData with coercion writes it back.
                        ' Example: 15 double-byte characters plus 3 letters is 33 bytes, and
                        ' dropping the last letter gives 32.
                        For i As Integer = currentStr.Length To 1 Step -1
                            fixedStr = currentStr.Substring(0, i)
                            If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(fixedStr) <= maxByteCount Then

                                ctrl.SetData(e.Row, e.Col, fixedStr, True)
                                Exit For
                            End If
                        Next i
                    End If
                End If
            End If

        End Sub

    End Class
End Namespace
