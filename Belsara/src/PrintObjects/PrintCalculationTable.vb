' Prints the actual-capacity calculation table report in landscape, one page per PrintPage event,
' for each tubing system that has an outdoor unit division. Each system is mapped to one of five
' layouts: old, new, capability-calculation DLL, GHP and GHP hybrid. Each layout has its own
' column table, title routine, detail routine and notes routine. A page holds only one layout, so
' when the next system needs a different one the current page gets its notes and ends, and that
' system starts the next page. Progress between pages lives in fields (_systemIndex,
' _OutdoorIndex, _IndoorIndex, _currentLayoutKey), which Reset puts back to the start.
Option Strict On
Option Explicit On
Option Infer Off
Imports Belsara.DocumentObjects
Imports Talvato.SpgDataFileManageModule
Imports Talvato.SpgGlobalModule

Namespace PrintObjects

    ''' <summary>
    ''' 実能力計算表帳票を印刷するクラスです。
    ''' </summary>
    Partial Friend Class PrintCalculationTable
        Inherits PrintDocumentBase

#Region "定数 ================================================================================"
        ''' <summary>
        ''' ページ見出しの文字列です。
        ''' </summary>
        Private Const _pageHeader As String = "A - "

#End Region

#Region "列定義 ===============================================================================" 
        ''' <summary>
        ''' 定格能力を表す文字列書式です。
        ''' </summary>
        ''' <remarks>2010/11/26現在、使われていない。</remarks>
        Private Const _kw_format As String = "#,##0.00"

        ''' <summary>
        ''' 補正能力を表す文字列書式です。
        ''' </summary>
        ''' <remarks>2010/11/26現在、使われていない。</remarks>
        Private Const _kcal_format As String = "#,##0"

        ''' <summary>
        ''' Column table for the old layout, built the first time a page uses that layout and then
        ''' kept for the life of the object. Reset does not clear it, so the positions worked out
        ''' from that first page's draw area are reused afterwards.
        ''' </summary>
        Private _colsA As SortedList(Of AColKeys, ColumnInfo) = Nothing
        ''' <summary>
        ''' Column table for the new layout, built lazily the same way as _colsA.
        ''' </summary>
        Private _colsB As SortedList(Of BColKeys, ColumnInfo) = Nothing
        ''' <summary>
        ''' Column table for the GHP layout, built lazily the same way as _colsA.
        ''' </summary>
        Private _colsC As SortedList(Of CColKeys, ColumnInfo) = Nothing
        ''' <summary>
        ''' Column table for the capability-calculation DLL layout, built lazily the same way as
        ''' _colsA.
        ''' </summary>
        Private _colsD As SortedList(Of DColKeys, ColumnInfo) = Nothing
        ''' <summary>
        ''' Column table for the GHP hybrid layout, built lazily the same way as _colsA.
        ''' </summary>
        Private _colsE As SortedList(Of EColKeys, ColumnInfo) = Nothing
        ''' <summary>
        ''' Created empty by the constructor; nothing in this handler adds to it.
        ''' </summary>
        Private _documentNames As SortedList(Of Integer, String) = Nothing

#End Region

#Region "変数定義 ============================================================================="

        ' 描画サイズ
        Private _drawArea As System.Drawing.RectangleF
        ' 文字列サイズ
        Private _textSize As System.Drawing.SizeF
        '各行の開始Y座標
        Private _currentY As Single
        ' 各行のサイズ
        Private _normalFontWidth As Single
        ''' <summary>
        ''' Row height and top padding are recomputed at the start of every page from the measured
        ''' size of "M" in _normalFont.
        ''' </summary>
        Private _normalFontHeight As Single
        Private _normalFontTopSpace As Single
        Private _systemName As String

        ' その他累積変数
        Private _currentTableUnderLine As Single
        Private _currentTableTopLine As Single
        Private _systemInformationCurrentY As Single
        Private _systemDetailsCurrentY As Single
        Private _BeforeSystemInformationCurrentY As Single
        Private _BeforeSystemDetailsCurrentY As Single

        ' 書き込む系統の数
        Private _systemCount As Single = 0
        '書き込まれる系統のインデックス(CancelやNoneを含む)
        Private _systemIndex As Integer = 0
        ''' <summary>
        ''' Positions within the current system's outdoor and indoor units. The handler sets them to
        ''' 0 only after a system has been written completely, and Reset also sets them to 0. When a
        ''' system does not fit on the page they keep their values for the next page.
        ''' </summary>
        Private _OutdoorIndex As Integer = 0
        Private _IndoorIndex As Integer = 0
        ''' <summary>
        ''' Layout of the table open on the current page. None means no table has been started,
        ''' which stops the layout-switch check from firing on the first system of a page.
        ''' </summary>
        Private _currentLayoutKey As LayoutKeys = LayoutKeys.None
#End Region

#Region "コンストラクタ ======================================================================="
        ''' <summary>
        ''' 実能力計算表帳票オブジェクトを生成します。
        ''' </summary>
        ''' <param name="root">ルートオブジェクト。</param>
        Public Sub New(ByVal root As Root)
            ' The report title passed to the base class comes from the text manager.
            MyBase.New(root, root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新))

            ' 帳票名称を設定する
            _documentNames = New SortedList(Of Integer, String)()

            ' 印刷の向きを設定する(横向き)
            _pd.DefaultPageSettings.Landscape = True
        End Sub
#End Region

#Region "記述開始 ============================================================================="
        ''' <summary>
        ''' Puts printing back to the first system with no layout open, so a new print or preview
        ''' run starts from the beginning. The column tables in _colsA to _colsE are left as built.
        ''' </summary>
        Public Overrides Sub Reset()
            MyBase.Reset()
            _systemIndex = 0
            _systemCount = 0
            _OutdoorIndex = 0
            _IndoorIndex = 0
            _currentLayoutKey = LayoutKeys.None
        End Sub

#End Region

#Region "印刷する(PrintPageイベント) ========================================================="
        ''' <summary>
        ''' Draws one page: it continues from _systemIndex, writes systems while they share one
        ''' layout and fit, and then adds that layout's notes. When anything is left to print it
        ''' sets HasMorePages.
        ''' </summary>
        Protected Overrides Sub PrintPageEventHandler(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            ' ページのカウントを行う
            _pageNumber += 1

            ' 描画範囲の取得
            _drawArea = GetDrawArea(e)
            ' 文字列の大きさを図る
            _textSize = e.Graphics.MeasureString("M", _normalFont)
            ' 標準的な文字サイズを設定する
            _normalFontWidth = _textSize.Width
            ' Rows are 1.2 times the text height. For example, a measured height of 10 gives rows
            ' 12 high and a top space of 2.5.
            _normalFontHeight = _textSize.Height * 1.2F
            _normalFontTopSpace = _textSize.Height * 0.25F

            ' Records whether this page has drawn its layout title yet. It is local, so every
            ' page, including one that continues an interrupted layout, draws its own title once.
            Dim irititle As Boolean = False
            ' Holds the energy type of the last system given a layout on this page, which decides
            ' whether the old layout gets its PAC notes. It stays All if no system had a
            ' division.
            Dim curEnergy As Talvato.SpgGlobalModule.EnergyTypes = Talvato.SpgGlobalModule.EnergyTypes.All
            ' The field itself is the loop variable, so the position survives between PrintPage
            ' calls. After a Return or GoTo it still points at the system being handled, and after
            ' a normal finish it equals the system count.
            For _systemIndex = _systemIndex To _document.TubingSystems.Count - 1
                Dim ts As Belsara.DocumentObjects.TubingSystem = _document.TubingSystems.ItemAt(_systemIndex)
                ' Systems without an outdoor unit division are skipped without a row and take no
                ' part in layout selection.
                If ts.OutdoorUnitDivision Is Nothing Then Continue For

                ' The tests run in order, and the first match wins. The cancel flag beats
                ' everything, then the DLL calculation pattern, then the new-layout flag, then the
                ' PAC energy type. For example, a PAC system with IsActualCapacityNewLayout set
                ' gets the new layout, not the old one. Anything left over is GHP.
                Dim nowLayoutKey As LayoutKeys

                '旧レイアウト
                If ts.IsCancelActualCapacity Then
                    nowLayoutKey = LayoutKeys.旧レイアウト
                ElseIf ts.OutdoorUnitDivision.CalcPatternKey = CalcPatternKeys.能力計算DLL Then
                    nowLayoutKey = LayoutKeys.能力計算DLL
                ElseIf ts.IsActualCapacityNewLayout Then
                    nowLayoutKey = LayoutKeys.新レイアウト
                ElseIf ts.OutdoorUnitDivision.Type = Talvato.SpgGlobalModule.EnergyTypes.PAC Then
                    nowLayoutKey = LayoutKeys.旧レイアウト
                Else
                    'GHP型式毎にハイブリッドの計算書帳票をだす為に記述
                    Dim hybridFlag As Boolean = False
                    If ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム OrElse ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                        For Each ou As Belsara.DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                            ' The pattern matches master text whose second and third characters
                            ' are "-E" (any first character, then "-E"). One matching outdoor unit
                            ' is enough to make the whole system hybrid, because the flag is only
                            ' ever set to True.
                            If ou.Master IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(ou.Master.Text, "^.-E") Then
                                hybridFlag = True
                            End If
                        Next
                    End If

                    If hybridFlag Then
                        nowLayoutKey = LayoutKeys.GHPレイアウト_ハイブリッド
                    Else
                        nowLayoutKey = LayoutKeys.GHPレイアウト
                    End If

                End If

                ' A layout change ends the page. The previous layout gets its notes, HasMorePages
                ' asks for another page, and _currentLayoutKey goes to None so the next page opens
                ' the new layout without triggering this branch again. Return leaves _systemIndex
                ' on this system, so it becomes the first one written on the next page.
                If nowLayoutKey <> _currentLayoutKey And _currentLayoutKey <> LayoutKeys.None Then

                    'レイアウトの切り替え

                    '前のレイアウトのノート
                    Select Case _currentLayoutKey
                        Case LayoutKeys.新レイアウト
                            SetNotes_B(e)
                        Case LayoutKeys.GHPレイアウト
                            SetNotes_C(e)
                        Case LayoutKeys.GHPレイアウト_ハイブリッド
                            SetNotes_E(e)
                        ' curEnergy still holds the previous system's energy type here, because it
                        ' is updated only after this check. Old-layout notes are therefore drawn
                        ' only when that system was PAC.
                        Case LayoutKeys.旧レイアウト
                            '旧レイアウトでも電力のみ作成するノートは当括弧内に記述
                            If curEnergy = Talvato.SpgGlobalModule.EnergyTypes.PAC Then
                                SetNotes_A(e)
                            End If
                    End Select

                    '一旦ページを終わる
                    e.HasMorePages = True
                    _currentLayoutKey = LayoutKeys.None
                    Return
                End If
                ' The layout and energy type are recorded only after the switch check, so the
                ' notes written at L_END match the last system placed on this page.
                _currentLayoutKey = nowLayoutKey
                curEnergy = ts.OutdoorUnitDivision.Type

                ' The column table and title are set up once per page, before the first system's
                ' details.
                If irititle = False Then

                    '新しいページを作成した時の初回処理

                    Select Case _currentLayoutKey
                        Case LayoutKeys.旧レイアウト
                            ' Fourteen columns share 51 units of width and their multipliers add
                            ' up to exactly 51, so the table spans 90% of the draw area. For
                            ' example, with a width of 1000, colWidth is 900/51, about 17.65, and
                            ' the first column is about 158.8 wide starting at Left+50.
                            If _colsA Is Nothing Then
                                Dim colCount As Integer = 51
                                Dim colWidth As Single = _drawArea.Width * 0.9F / colCount
                                _colsA = New SortedList(Of AColKeys, ColumnInfo)()
                                ' The old layout is centred with a 5% margin on each side. Each
                                ' following column starts at the previous column's Right, so the
                                ' order of the Add calls fixes the left-to-right order.
                                Dim col As ColumnInfo = New ColumnInfo(_drawArea.Left + _drawArea.Width * 0.05F, colWidth * 9.0F)
                                _colsA.Add(AColKeys.系統名, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsA.Add(AColKeys.番号_機番, col)
                                col = New ColumnInfo(col.Right, colWidth * 5.5F)
                                _colsA.Add(AColKeys.室名_品名, col)
                                col = New ColumnInfo(col.Right, colWidth * 1.5F)
                                _colsA.Add(AColKeys.冷暖房, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsA.Add(AColKeys.定格能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.5F)
                                _colsA.Add(AColKeys.室内ユニット補正能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsA.Add(AColKeys.室内温湿度条件, col)
                                col = New ColumnInfo(col.Right, colWidth * 4.5F)
                                _colsA.Add(AColKeys.温度条件による能力補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsA.Add(AColKeys.配管相当長_高低差, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsA.Add(AColKeys.配管相当長_相当長, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsA.Add(AColKeys.配管相当長_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsA.Add(AColKeys.実能力_kW, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.5F)
                                _colsA.Add(AColKeys.実能力_kcal_h, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.5F)
                                _colsA.Add(AColKeys.電気ヒータ, col)
                            End If
                            SetActualCapacityOfIndoorAndOutdoorUnitsTitle_A(e)

                        Case LayoutKeys.新レイアウト
                            ' Eighteen columns whose multipliers add up to 57, so the table fills
                            ' the full draw-area width from its left edge. For example, with a
                            ' width of 1140, colWidth is 20 and the first column is 135 wide.
                            If _colsB Is Nothing Then
                                Dim colCount As Integer = 57
                                Dim colWidth As Single = _drawArea.Width / colCount
                                _colsB = New SortedList(Of BColKeys, ColumnInfo)()
                                Dim col As ColumnInfo = New ColumnInfo(_drawArea.Left, colWidth * 6.75F)
                                _colsB.Add(BColKeys.系統名, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.25F)
                                _colsB.Add(BColKeys.番号_図番, col)
                                col = New ColumnInfo(col.Right, colWidth * 4.75F)
                                _colsB.Add(BColKeys.品番_室名, col)
                                col = New ColumnInfo(col.Right, colWidth * 1.5F)
                                _colsB.Add(BColKeys.冷暖房, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.75F)
                                _colsB.Add(BColKeys.定格能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsB.Add(BColKeys.機種による能力補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsB.Add(BColKeys.空気条件_温湿度, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsB.Add(BColKeys.空気条件_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsB.Add(BColKeys.配管相当長_高低差, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsB.Add(BColKeys.配管相当長_相当長, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsB.Add(BColKeys.配管相当長_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.5F)
                                _colsB.Add(BColKeys.着霜除霜_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsB.Add(BColKeys.補正能力_kW, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsB.Add(BColKeys.補正能力_kcal_h, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.5F)
                                _colsB.Add(BColKeys.室内外補正能力比_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsB.Add(BColKeys.実能力_kW, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsB.Add(BColKeys.実能力_kcal_h, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsB.Add(BColKeys.電気ヒータ, col)
                            End If
                            SetActualCapacityOfIndoorAndOutdoorUnitsTitle_B(e)

                        Case LayoutKeys.GHPレイアウト
                            ' Fifteen columns: four of widths 5, 3, 6 and 2 and eleven of 3,
                            ' adding up to 49, so the table fills the full draw-area width.
                            If _colsC Is Nothing Then
                                Dim colCount As Integer = 49
                                Dim colWidth As Single = _drawArea.Width / colCount
                                _colsC = New SortedList(Of CColKeys, ColumnInfo)()
                                Dim col As ColumnInfo = New ColumnInfo(_drawArea.Left, colWidth * 5.0F)
                                _colsC.Add(CColKeys.系統名, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.番号_図番, col)
                                col = New ColumnInfo(col.Right, colWidth * 6.0F)
                                _colsC.Add(CColKeys.室名_品番, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.0F)
                                _colsC.Add(CColKeys.冷暖房, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.定格能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.室内外接続容量比, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.空気条件_温湿度, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.空気条件_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.補正能力_kW, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.配管相当長_高低差, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.配管相当長_相当長, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.配管相当長_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.室内機配分比率, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.室内機補正能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsC.Add(CColKeys.実能力_kW, col)
                            End If
                            SetActualCapacityOfIndoorAndOutdoorUnitsTitle_C(e)

                        Case LayoutKeys.能力計算DLL
                            ' Sixteen columns whose multipliers add up to 55, so the table fills
                            ' the full draw-area width from its left edge.
                            If _colsD Is Nothing Then
                                Dim colCount As Integer = 55
                                Dim colWidth As Single = _drawArea.Width / colCount
                                _colsD = New SortedList(Of DColKeys, ColumnInfo)()
                                Dim col As ColumnInfo = New ColumnInfo(_drawArea.Left, colWidth * 6.75F)
                                _colsD.Add(DColKeys.系統名, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.25F)
                                _colsD.Add(DColKeys.番号_図番, col)
                                col = New ColumnInfo(col.Right, colWidth * 5.0F)
                                _colsD.Add(DColKeys.品番_室名, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.0F)
                                _colsD.Add(DColKeys.冷暖房, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsD.Add(DColKeys.定格能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.空気条件_温度, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.空気条件_湿度, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.空気条件_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.補正能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.配管相当長_高低差, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.配管相当長_相当長, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.配管相当長_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.5F)
                                _colsD.Add(DColKeys.着霜除霜_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.電気ヒータ, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.実能力_kW, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.25F)
                                _colsD.Add(DColKeys.実能力_kcal_h, col)
                            End If
                            SetActualCapacityOfIndoorAndOutdoorUnitsTitle_能力計算DLL(e)

                        Case LayoutKeys.GHPレイアウト_ハイブリッド
                            ' Sixteen columns whose multipliers add up to 49, filling the full
                            ' width. Compared with the GHP table, it narrows several columns to
                            ' make room for the frost/defrost factor column.
                            If _colsE Is Nothing Then
                                Dim colCount As Integer = 49
                                Dim colWidth As Single = _drawArea.Width / colCount
                                _colsE = New SortedList(Of EColKeys, ColumnInfo)()
                                Dim col As ColumnInfo = New ColumnInfo(_drawArea.Left, colWidth * 5.0F)
                                _colsE.Add(EColKeys.系統名, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsE.Add(EColKeys.番号_図番, col)
                                col = New ColumnInfo(col.Right, colWidth * 6.0F)
                                _colsE.Add(EColKeys.室名_品番, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.0F)
                                _colsE.Add(EColKeys.冷暖房, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.定格能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsE.Add(EColKeys.室内外接続容量比, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.空気条件_温湿度, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.空気条件_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.補正能力_kW, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsE.Add(EColKeys.着霜除霜_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsE.Add(EColKeys.配管相当長_高低差, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsE.Add(EColKeys.配管相当長_相当長, col)
                                col = New ColumnInfo(col.Right, colWidth * 2.5F)
                                _colsE.Add(EColKeys.配管相当長_補正係数, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.室内機配分比率, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.室内機補正能力, col)
                                col = New ColumnInfo(col.Right, colWidth * 3.0F)
                                _colsE.Add(EColKeys.実能力_kW, col)
                            End If
                            SetActualCapacityOfIndoorAndOutdoorUnitsTitle_E(e)

                    End Select

                    irititle = True
                End If

                '系統の内容を書き出す
                Select Case _currentLayoutKey
                    Case LayoutKeys.旧レイアウト
                        ' A False result ends the page early. The jump to L_END skips the index
                        ' reset below, so _systemIndex, _OutdoorIndex and _IndoorIndex keep their
                        ' values and the next page continues with this same system.
                        If SetActualCapacityOfIndoorAndOutdoorUnitsDetails_A(e, ts) = False Then
                            e.HasMorePages = True
                            ' Only the old layout counts systems, and it starts again from 0 on
                            ' each new page.
                            _systemCount = 0
                            GoTo L_END
                        End If
                        _systemCount += 1
                    Case LayoutKeys.新レイアウト
                        If SetActualCapacityOfIndoorAndOutdoorUnitsDetails_B(e, ts) = False Then
                            e.HasMorePages = True
                            GoTo L_END
                        End If
                    Case LayoutKeys.GHPレイアウト
                        If SetActualCapacityOfIndoorAndOutdoorUnitsDetails_C(e, ts) = False Then
                            e.HasMorePages = True
                            GoTo L_END
                        End If
                    Case LayoutKeys.能力計算DLL
                        If SetActualCapacityOfIndoorAndOutdoorUnitsDetails_能力計算DLL(e, ts) = False Then
                            e.HasMorePages = True
                            GoTo L_END
                        End If
                    Case LayoutKeys.GHPレイアウト_ハイブリッド
                        If SetActualCapacityOfIndoorAndOutdoorUnitsDetails_E(e, ts) = False Then
                            e.HasMorePages = True
                            GoTo L_END
                        End If
                End Select
                ' Cleared only after a system has been written completely, so the next system
                ' starts from its first outdoor and indoor unit.
                _OutdoorIndex = 0
                _IndoorIndex = 0
            Next

' Reached both when the loop ends normally and when a system overflows the page. Either way the
' page closes with the notes of its open layout. The layout-switch Return above has already
' written its notes and does not come here.
L_END:

            '前のレイアウトのノート
            Select Case _currentLayoutKey
                Case LayoutKeys.新レイアウト
                    SetNotes_B(e)
                Case LayoutKeys.GHPレイアウト
                    SetNotes_C(e)
                Case LayoutKeys.GHPレイアウト_ハイブリッド
                    SetNotes_E(e)
                Case LayoutKeys.旧レイアウト
                    '旧レイアウトでも電力のみ作成するノートは当括弧内に記述
                    If curEnergy = Talvato.SpgGlobalModule.EnergyTypes.PAC Then
                        SetNotes_A(e)
                    End If
            End Select

            '最後のページかどうか確認
            If e.HasMorePages = False AndAlso _outputMode = OutputModes.Preview Then
                PerformPageCountRefresh()
            End If

        End Sub

#End Region

    End Class

End Namespace
