' Prints a landscape, multi-page detail summary of the document's tubing systems, taking them
' eight at a time as a page group. For each group, PrintPageEventHandler draws the title block and
' then up to four stacked tables in a fixed order: tube sizes for non-renewal systems, tube items
' for renewal systems, joint kinds, and types, each with one column per system. Before each of the
' first three tables the handler refills the shared UnitListManager with that table's systems.
' Each Set* function draws rows until the page bottom and keeps its row index in a field, so the
' next page resumes where it stopped. _lastPrintBlock, the group start index and the two-part page
' number carry the remaining state between page events.
Imports Belsara.DrawingObjects
Imports Belsara.PrintObjects
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports Talvato
Imports C1.C1Pdf

Namespace PrintObjects
    ''' <summary>
    ''' All paging state lives in fields because PrintDocument raises one PrintPage event per page.
    ''' Row counters and block progress reset after each group's last table, and the system cursor
    ''' and primary page number return to zero after the final group, so the same instance can be
    ''' drawn again.
    ''' </summary>
    Friend Class PrintTotalTableDetails
        Inherits PrintDocumentBase

        'サイズ・位置
        Private _drawArea As RectangleF  'ドキュメント以外の描画領域
        ''' <summary>
        ''' Shared scratch value that each MeasureString call overwrites, so it is only meaningful
        ''' right after the measure that set it.
        ''' </summary>
        Private _textSize As SizeF 'Graphics.MeasureStringの戻り値を入れるSizeF格納変数
        ''' <summary>
        ''' Vertical drawing cursor. Each table starts it at its own top line, adds two header rows,
        ''' then one row height per data line.
        ''' </summary>
        Private _currentY As Single '現在のY座標格納変数
        Private _currentX As Single '現在のX座標格納変数
        ''' <summary>
        ''' Width of "M" in the normal font. It serves as the horizontal text padding and as the
        ''' offset for the per-system counts.
        ''' </summary>
        Private _normalFontWidth As Single
        Private _normalFontHeight As Single
        ''' <summary>
        ''' Fifteen percent of the "M" height. It is added above text and to every row, so one row
        ''' is 1.15 times the font height.
        ''' </summary>
        Private _normalFontTopSpace As Single
        Private _currentTableTopLine As Single '現在の表の上線のY座標格納変数
        ''' <summary>
        ''' Bottom of the most recently drawn table. The next table starts half a font height below
        ''' it, which chains the tables down the page.
        ''' </summary>
        Private _currentTableUnderLine As Single '現在の表の下線のY座標格納変数
        Private _titleTableUnderLine As Single '表題欄表の下線のY座標格納変数

        'ページ数設定用変数
        Private _primaryPageNumber As Integer = 0 '大ページ番号
        ''' <summary>
        ''' Counts pages within the current group. Together with the primary number it forms the
        ''' drawing number "D - primary - sub".
        ''' </summary>
        Private _subPageNumber As Integer = 0 '小ページ番号

        'カウンタ
        Private _systemIndex As Integer = 0 '系統カウンタ
        ''' <summary>
        ''' Row cursors into the four lists. They persist across pages so a table cut off at the
        ''' page bottom resumes at the next row, and they reset to zero once all four tables of a
        ''' group are done.
        ''' </summary>
        Private _tubeListIndex As Integer = 0  '配管用継手カウンタ
        Private _tubeListIndexRenewal As Integer = 0  'リニューアル配管用継手カウンタ
        Private _jointListIndex As Integer = 0 '継手類種類カウンタ
        Private _unitListIndex As Integer = 0 'タイプカウンタ
        ''' <summary>
        ''' Index into _document.TubingSystems where the current group starts. The group's
        ''' table-filling loops all begin here.
        ''' </summary>
        Private _groupFirstSystemIndex As Integer = 0 '現在のページ群の先頭系統

        'ブロック
        Private Enum PrintBlockKeys
            None
            タイトル
            配管サイズ
            配管サイズ_リニューアル
            継手類種類
            タイプ
        End Enum
        ''' <summary>
        ''' Last block fully drawn for the current group. None at the start of a page makes that
        ''' page open a new group.
        ''' </summary>
        Private _lastPrintBlock As PrintBlockKeys = PrintBlockKeys.None 'ブロック内カウンタ

        'UnitListManagerオブジェクト
        Private _ulm As UnitListManager = Nothing

        'カラム
        Private Enum TitleColumns
            物件名称
            物件名称_名称
            周波数
            max = 周波数
        End Enum
        ''' <summary>
        ''' Data columns of the tube tables: two per system, _n for length and _n_1 for additional
        ''' charge, for eight systems.
        ''' </summary>
        Private Enum TubingSizeColumns
            記号
            配管サイズ
            _1
            _1_1
            _2
            _2_1
            _3
            _3_1
            _4
            _4_1
            _5
            _5_1
            _6
            _6_1
            _7
            _7_1
            _8
            _8_1
            max = _8_1
        End Enum
        ''' <summary>
        ''' Header columns of the tube tables: one per system, each spanning the pair of data
        ''' columns below it.
        ''' </summary>
        Private Enum TubingSizeColumnsTitle
            記号
            配管サイズ
            _1
            _2
            _3
            _4
            _5
            _6
            _7
            _8
            max = _8
        End Enum
        Private Enum TubingSizeColumnsUnder
            追加ガスチャージ量
            _1
            _2
            _3
            _4
            _5
            _6
            _7
            _8
            max = _8
        End Enum
        ''' <summary>
        ''' One count column per system, matching the eight-system group size.
        ''' </summary>
        Private Enum JointTypeColumns
            継手類種類
            品番
            _1
            _2
            _3
            _4
            _5
            _6
            _7
            _8
            max = _8
        End Enum
        Private Enum TypeColumns
            タイプ
            品番
            _1
            _2
            _3
            _4
            _5
            _6
            _7
            _8
            max = _8
        End Enum

        '定数
        Private Const _onePageSystemCount As Integer = 8  '１ページの系統数

        '文字列
        Private Const _pageHeader As String = "D - "

        '操作オブジェクト

        ''' <summary>
        ''' 現在処理中の系統
        ''' </summary>
        ''' <value>TubingSystemオブジェクト</value>
        ''' <remarks>SubClassへ実装を委ねる。</remarks>
        Protected WithEvents _activeSystem As TubingSystem = Nothing
        Private _documentNames As SortedList(Of Integer, String) = Nothing
        Private _usedTubingSystems As SortedList(Of Integer, TubingSystem) = Nothing

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="root">ルートオブジェクト</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal root As Root)
            ' The base receives the root and the text at offset 14 of the same resource key the
            ' report uses for all its labels.
            MyBase.New(root, root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 14))
            _documentNames = New SortedList(Of Integer, String)
            ' Pages are landscape; all table widths below are fractions of the resulting draw area
            ' width.
            _pd.DefaultPageSettings.Landscape = True
            Me._systemIndex = 0
            ' Created once and reused for every group and table through Clear and refill.
            _ulm = New UnitListManager(_root)
        End Sub

        ''' <summary>
        ''' ページ印刷処理
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub PrintPageEventHandler(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            '描画領域とテキストサイズのセット
            _drawArea = Me.GetDrawArea(e)
            ' Measured on each page's own Graphics, so the metrics follow the current output
            ' device.
            _textSize = e.Graphics.MeasureString("M", Me._normalFont)
            _normalFontWidth = _textSize.Width
            _normalFontHeight = _textSize.Height
            ' Example: an "M" height of 20 gives a top space of 3 and a row height of 23.
            _normalFontTopSpace = _textSize.Height * 0.15F

            ' The base page counter rises on every page, independent of the group and sub page
            ' numbers.
            Me._pageNumber += 1
            If _lastPrintBlock = PrintBlockKeys.None Then
                '最終描画がなければカウンタを初期化してタイトル印刷
                _ulm.Clear()
                _primaryPageNumber += 1
                _subPageNumber = 1
                ' The new group starts where the joint-kind loop of the previous group stopped,
                ' that is, at the first system it did not take.
                _groupFirstSystemIndex = _systemIndex
            Else
                '小ページ番号カウントアップ
                _subPageNumber += 1
            End If

            'タイトル欄印刷
            SetTitle(e)

            ' _systemIndex is the loop variable of all three loops below, so each loop restarts
            ' from this saved group start rather than from wherever the previous loop stopped.
            Dim lastTubingSystemIndex As Integer = _groupFirstSystemIndex
            '配管用継手
            If _lastPrintBlock < PrintBlockKeys.配管サイズ Then
                _ulm.Clear()
                ' The loop scans forward from the group start and stops once eight non-renewal
                ' systems are held or the list ends.
                For _systemIndex = lastTubingSystemIndex To _document.TubingSystems.Count - 1
                    ' The check comes before adding, so on exit _systemIndex points at the first
                    ' system not taken.
                    If _ulm.TubingSystems.Count >= _onePageSystemCount Then Exit For
                    If Not _document.TubingSystems.ItemAt(_systemIndex).OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                        'リニューアル以外なら
                        _ulm.TubingSystems.Add(_document.TubingSystems.ItemAt(_systemIndex).IndexOf, _document.TubingSystems.ItemAt(_systemIndex))
                    End If
                Next
                ' Must follow the filling of TubingSystems, because the table drawn next reads
                ' _ulm's lists straight after this call.
                _ulm.UpdateUnitList()
                ' False means rows remain. The page ends before the counter reset below, so the
                ' next page continues from _tubeListIndex.
                If Not SetTubingList(e) Then e.HasMorePages = True : Exit Sub
                _lastPrintBlock = PrintBlockKeys.配管サイズ
            End If
            ' Same pattern for renewal systems only, drawn from TubeListRenewal with its own row
            ' cursor.
            If _lastPrintBlock < PrintBlockKeys.配管サイズ_リニューアル Then
                _ulm.Clear()
                For _systemIndex = lastTubingSystemIndex To _document.TubingSystems.Count - 1
                    If _ulm.TubingSystems.Count >= _onePageSystemCount Then Exit For
                    If _document.TubingSystems.ItemAt(_systemIndex).OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                        'リニューアルなら
                        _ulm.TubingSystems.Add(_document.TubingSystems.ItemAt(_systemIndex).IndexOf, _document.TubingSystems.ItemAt(_systemIndex))
                    End If
                Next
                _ulm.UpdateUnitList()
                If Not SetTubingListRenewal(e) Then e.HasMorePages = True : Exit Sub
                _lastPrintBlock = PrintBlockKeys.配管サイズ_リニューアル
            End If
            '継手類種類
            If _lastPrintBlock < PrintBlockKeys.継手類種類 Then
                _ulm.Clear()
                For _systemIndex = lastTubingSystemIndex To _document.TubingSystems.Count - 1
                    If _ulm.TubingSystems.Count >= _onePageSystemCount Then Exit For
                    _ulm.TubingSystems.Add(_document.TubingSystems.ItemAt(_systemIndex).IndexOf, _document.TubingSystems.ItemAt(_systemIndex))
                Next
                _ulm.UpdateUnitList()
                If Not SetJyointTypeList(e) Then e.HasMorePages = True : Exit Sub
                _lastPrintBlock = PrintBlockKeys.継手類種類
            End If
            'タイプ
            If _lastPrintBlock < PrintBlockKeys.タイプ Then If Not SetTypeList(e) Then e.HasMorePages = True : Exit Sub

            ' Example with 20 systems: the joint loop stops at 8, then 16, and the third group
            ' runs to the end, leaving _systemIndex at 20. That equals Count, so printing stops
            ' after group three.
            If _systemIndex <= _document.TubingSystems.Count - 1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
                ' A later run of the same instance (the preview draws it again) starts again
                ' from the first group.
                _systemIndex = 0
                _primaryPageNumber = 0
            End If
            ' All four tables of the group are done, so the row cursors and block progress reset
            ' for the next group.
            _tubeListIndex = 0
            _tubeListIndexRenewal = 0
            _jointListIndex = 0
            _unitListIndex = 0
            _lastPrintBlock = PrintBlockKeys.None

            'プレビュー印刷時のみ、ページカウントを再計算する
            '(系統と機器を混在して印刷したとき、印刷を行わない系統の機器ページ数を合算として行うため)
            If e.HasMorePages = False AndAlso _outputMode = OutputModes.Preview Then
                Me.PerformPageCountRefresh()
            End If
        End Sub

        ''' <summary>
        ''' 表題印刷
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub SetTitle(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Draws the top-right drawing-number box and the title table. It leaves
            ' _currentTableUnderLine at the title table's bottom, which is where the first data
            ' table starts.
            Dim value As String = ""  '印刷するテキスト格納用'
            Dim col As ColumnInfo  'カラム移動用

            With e.Graphics
                ' The title block always starts at the top of the draw area.
                _currentTableTopLine = _drawArea.Top
                _currentY = _currentTableTopLine

                '右上枠の印刷
                _currentX = _drawArea.Right - _drawArea.Width / 20
                value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 2)  '図面番号
                _textSize = .MeasureString(value, _normalFont)
                ' Centering: box left plus Width/40 is the box's middle. Example: for a width of
                ' 1000, the box is 50 wide at Right - 50 and text is centered at Right - 25.
                .DrawString(value, _normalFont, Brushes.Black, _currentX + _drawArea.Width / 40 - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                .DrawLine(_linePen, _currentX, _currentY + _textSize.Height + _normalFontTopSpace, _drawArea.Right, _currentY + _textSize.Height + _normalFontTopSpace)
                ' Example: the third page of the second group prints "D - 2 - 3".
                value = _pageHeader & _primaryPageNumber.ToString & " - " & _subPageNumber.ToString  '図面ページ番号
                _textSize = .MeasureString(value, _normalFont)
                .DrawString(value, _normalFont, Brushes.Black, _currentX + _drawArea.Width / 40 - _textSize.Width / 2, _currentY + _textSize.Height + _normalFontTopSpace)
                ' The box is two text lines tall plus one top space, and the border is drawn to
                ' this height.
                _currentTableUnderLine = _currentY + _textSize.Height * 2 + _normalFontTopSpace
                .DrawRectangle(_linePen, _currentX, _drawArea.Top, _drawArea.Width / 20, _currentTableUnderLine - _drawArea.Top)

                '表題の印刷
                value = " " & _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 0)  '表題
                _textSize = .MeasureString(value, _titleFont)
                .DrawString(value, _titleFont, Brushes.Black, _drawArea.Left, _drawArea.Top + _normalFontTopSpace)
                _currentY = _drawArea.Top + _textSize.Height + _normalFontTopSpace
                ' The rule under the title spans the title table's width, five elevenths of the
                ' draw area.
                .DrawLine(_linePen, _drawArea.Left, _currentY, _drawArea.Left + _drawArea.Width * 5 / 11, _currentY)
                'カラム情報の取得
                Dim titleColumnSortedList = New SortedList(Of TitleColumns, ColumnInfo)
                ' Title table columns take 10%, 70% and 20% of 5/11 of the width. Example: for a
                ' width of 1100 the table is 500, split into 50, 350 and 100.
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 5 / 11 * 0.1)
                titleColumnSortedList.Add(TitleColumns.物件名称, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 5 / 11 * 0.7)
                titleColumnSortedList.Add(TitleColumns.物件名称_名称, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 5 / 11 * 0.2)
                titleColumnSortedList.Add(TitleColumns.周波数, col)

                '物件名称・周波数印刷
                _currentX = _drawArea.Left
                For i As TitleColumns = 0 To TitleColumns.max
                    Select Case i
                        Case TitleColumns.物件名称
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 1)  '物件名称
                        Case TitleColumns.物件名称_名称
                            value = _document.Properties.SubjectName  '物件名
                        Case TitleColumns.周波数
                            ' The stored cycle is cast to CycleKeys and printed as that enum
                            ' member's name.
                            value = CType(_document.Properties.Cycle, CycleKeys).ToString
                    End Select
                    _textSize = .MeasureString(value, _normalFont)
                    ' The label and frequency are centered in their columns, while the property
                    ' name is left-aligned with one "M" of padding.
                    If i = TitleColumns.物件名称 Or i = TitleColumns.周波数 Then
                        .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    Else
                        .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    End If
                    ' Separators are drawn only after the first two columns; the right edge comes
                    ' from the rectangle below.
                    If i < TitleColumns.周波数 Then .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight + _normalFontTopSpace)
                Next
                ' The title table is one row high, directly under the title rule.
                _currentTableUnderLine = _currentY + _normalFontHeight + _normalFontTopSpace
                _titleTableUnderLine = _currentTableUnderLine  '画面下部へ向かって描画する表のポインタ格納用

                _currentY = _currentY + _normalFontHeight * 2
                ' The border spans from the draw area top to the bottom of the property row,
                ' enclosing both the title text and that row.
                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width * 5 / 11, _currentTableUnderLine - _currentTableTopLine)
            End With
        End Sub

        ''' <summary>
        ''' 配管サイズ印刷
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function SetTubingList(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
            ' Draws the tube-size table for _ulm's systems: two header rows, then one row per
            ' TubeList item from _tubeListIndex on. Returns True only when every item has been
            ' drawn.
            Dim value As String = ""  '印刷するテキスト格納用'
            Dim separater As String = " × "  '区切り文字
            Dim col As ColumnInfo  'カラム情報取得用テンポラリ変数

            With e.Graphics
                'タイトル部
                _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2
                _currentY = _currentTableTopLine

                'タイトル部ヘッダ行の実印刷
                'カラム情報の取得
                Dim titleColumnSortedList = New SortedList(Of TubingSizeColumnsTitle, ColumnInfo)
                ' Header widths are 1/11, 2/11 and eight times 1/11, which together fill the full
                ' draw width.
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle.記号, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 2 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle.配管サイズ, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._2, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._3, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._4, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._5, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._6, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._7, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._8, col)

                'ヘッダの文字印字
                _currentX = _drawArea.Left
                For i As TubingSizeColumnsTitle = 0 To TubingSizeColumnsTitle.max
                    Select Case i
                        Case TubingSizeColumnsTitle.記号
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 11)  '記号
                        Case TubingSizeColumnsTitle.配管サイズ
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 12)  '配管サイズ
                        Case Else
                            ' Maps header columns to systems: _1 (value 2) gives systemIndex 1 and
                            ' reads Keys(0); _8 (value 9) reads Keys(7).
                            Dim systemIndex As Integer = i - 1
                            Dim key As Integer
                            ' Columns past the number of systems in _ulm stay blank. Example: with
                            ' three systems, _4 through _8 get no label.
                            If systemIndex <= _ulm.TubingSystems.Count Then
                                key = _ulm.TubingSystems.Keys(systemIndex - 1)
                                ' Example: a system key of 4 is printed as "[05]".
                                value = "[" & (_ulm.TubingSystems.Keys(systemIndex - 1) + 1).ToString("00") & "]"  '系統名
                            Else
                                value = ""
                            End If
                    End Select

                    If value.Length > 0 Then
                        _textSize = .MeasureString(value, _normalFont)
                        ' The symbol label is offset by half a font height, which centers it
                        ' vertically across both header rows.
                        If i = TubingSizeColumnsTitle.記号 Then
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight / 2 + _normalFontTopSpace)
                        ElseIf i = TubingSizeColumnsTitle.配管サイズ Then
                            ' The pipe-size column has two stacked labels, from offsets 12 and 13,
                            ' one in each header row.
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontTopSpace)
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 13)
                            _textSize = .MeasureString(value, _normalFont)
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace * 2)
                        Else
                            ' System labels sit in the lower header row, under a caption that
                            ' spans all system columns.
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace * 2)
                            If i = TubingSizeColumnsTitle._1 Then
                                ' The caption at offset 3 is centered over the span from _1's left
                                ' to _8's right. It is drawn only when _1 has a label, that is,
                                ' when at least one system is present.
                                value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 3)
                                _textSize = .MeasureString(value, _normalFont)
                                .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(TubingSizeColumnsTitle.配管サイズ).Right + (titleColumnSortedList.Item(TubingSizeColumnsTitle._8).Right - titleColumnSortedList.Item(TubingSizeColumnsTitle._1).Left) / 2 - _textSize.Width / 2, _currentTableTopLine + _normalFontTopSpace)
                            End If
                        End If
                    End If
                    If i < TubingSizeColumnsTitle.max Then
                        ' Symbol and size columns get full-height separators; system columns get
                        ' them only in the lower row, leaving the caption row undivided.
                        If i = TubingSizeColumnsTitle.記号 Or i = TubingSizeColumnsTitle.配管サイズ Then
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        Else
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight + _normalFontTopSpace, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        End If
                    End If
                Next
                ' Horizontal divider between the caption row and the system labels. It starts one
                ' 1/11 column from the left, so it also crosses the pipe-size column between its
                ' two labels.
                .DrawLine(_linePen, _drawArea.Left + titleColumnSortedList.Item(TubingSizeColumnsTitle._1).Width, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                ' Moves the cursor below the two header rows, each one font height plus two top
                ' spaces in total.
                _currentY = _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2

                'データ部
                'カラム情報の取得
                Dim dataColumnSortedList = New SortedList(Of TubingSizeColumns, ColumnInfo)
                ' Data widths: 1/11, 2/11, then sixteen columns of 1/22. The sixteen add up to
                ' 8/11, so each header system column splits exactly into its length and charge
                ' pair.
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1 / 11)
                dataColumnSortedList.Add(TubingSizeColumns.記号, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 2 / 11)
                dataColumnSortedList.Add(TubingSizeColumns.配管サイズ, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._1_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._2, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._2_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._3, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._3_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._4, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._4_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._5, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._5_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._6, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._6_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._7, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._7_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._8, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._8_1, col)
                _currentX = _drawArea.Left

                Dim dataLeftLineY As Single = _currentY '縦線の数に邪魔をさせないためのポインタ格納用
                Dim tubeListItem As UnitListItem
                Dim tubeData As FixedTube
                Dim columnIndex As Integer
                Dim systemKey As Integer
                ' The field is the loop variable, so after Exit For it holds the first row not
                ' drawn.
                For _tubeListIndex = _tubeListIndex To _ulm.TubeList.Count - 1
                    ' Stops before a row that would cross the draw area bottom.
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then Exit For
                    tubeListItem = _ulm.TubeList.Values(_tubeListIndex)
                    ' The cast needs every TubeList item's LinkObject to be a FixedTube; CType
                    ' throws otherwise.
                    tubeData = CType(tubeListItem.LinkObject, FixedTube)

                    '横線
                    .DrawLine(_linePen, dataColumnSortedList.Item(TubingSizeColumns.記号).Left, _currentY, dataColumnSortedList.Item(TubingSizeColumns._8_1).Right, _currentY)
                    '記号印字
                    value = tubeData.Text
                    _textSize = .MeasureString(value, _normalFont)
                    .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(TubingSizeColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    '配管サイズ印字
                    value = tubeData.GasPipeSize.ToString("0.00") & separater
                    ' Example: gas 15.88 and liquid 9.52 print as "15.88 × 9.52". A three-way tube
                    ' appends " × " and the discharge size.
                    value = value & tubeData.LiquidPipeSize.ToString("0.00")
                    If tubeData.TubeType = SpgGlobalModule.TubeTypes._3Way Then
                        value = value & separater & tubeData.DischargePipeSize.ToString("0.00")
                    End If
                    _textSize = .MeasureString(value, _normalFont)
                    .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(TubingSizeColumns.配管サイズ).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                    '使用系統一つごとに該当列のカラムへ
                    For columnIndex = 0 To _ulm.TubingSystems.Count - 1
                        systemKey = _ulm.TubingSystems.Values(columnIndex).Key
                        ' A system whose length for this tube is zero or less leaves both of its
                        ' cells empty, and its charge is not printed either.
                        If tubeListItem.Length(systemKey) > 0 Then
                            '長さ印字
                            value = (tubeListItem.Length(systemKey)).ToString(SpgGlobalModule.ConvertFormat("0.0"))
                            _textSize = .MeasureString(value, _normalFont)
                            ' The length goes in column 2 + 2 × columnIndex and the charge in the
                            ' next one. Example: columnIndex 3 uses _4 (8) and _4_1 (9). Text is
                            ' right-aligned with one "M" of padding.
                            .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(2 + columnIndex * 2).Right - _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                            '追加チャージ量印字
                            value = (tubeListItem.AddCharge(systemKey)).ToString(SpgGlobalModule.ConvertFormat("0.000"))
                            _textSize = .MeasureString(value, _normalFont)
                            .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(3 + columnIndex * 2).Right - _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                        End If
                    Next
                    _currentY += _normalFontHeight + _normalFontTopSpace
                Next

                'データ部表より先の処理
                _currentTableUnderLine = _currentY

                '縦線描画
                For i As TubingSizeColumns = 0 To TubingSizeColumns.max
                    ' Vertical lines start at the first data row so they do not cut through the
                    ' header's merged caption.
                    If i < TubingSizeColumns.max Then .DrawLine(_linePen, dataColumnSortedList.Item(i).Right, dataLeftLineY, dataColumnSortedList.Item(i).Right, _currentY)
                Next

                ' The outer border runs from the header top to the last drawn row across the full
                ' width.
                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)

            End With

            ' -1 部分が無ければ余計なページが製造されてしまう
            If _ulm.TubeList.Count - 1 >= _tubeListIndex Then
                ' Example: with five rows all drawn, the index ends at 5 and 4 >= 5 is false, so
                ' True. If the page filled after three rows, the index is 3 and 4 >= 3 gives
                ' False.
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Draws the renewal tube table for renewal systems, using the same layout and paging as
        ''' SetTubingList but reading TubeListRenewal with its own cursor _tubeListIndexRenewal.
        ''' </summary>
        Private Function SetTubingListRenewal(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
            Dim value As String = ""  '印刷するテキスト格納用'
            Dim separater As String = " × "  '区切り文字
            Dim col As ColumnInfo  'カラム情報取得用テンポラリ変数

            With e.Graphics
                'タイトル部
                _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2
                _currentY = _currentTableTopLine

                'タイトル部ヘッダ行の実印刷
                'カラム情報の取得
                Dim titleColumnSortedList = New SortedList(Of TubingSizeColumnsTitle, ColumnInfo)
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle.記号, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 2 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle.配管サイズ, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._2, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._3, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._4, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._5, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._6, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._7, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TubingSizeColumnsTitle._8, col)

                'ヘッダの文字印字
                _currentX = _drawArea.Left
                For i As TubingSizeColumnsTitle = 0 To TubingSizeColumnsTitle.max
                    Select Case i
                        Case TubingSizeColumnsTitle.記号
                            ' Both left header labels are fixed strings here rather than resource
                            ' texts, but the pipe-size column still gets its second label from
                            ' offset 13.
                            value = "リニューアル"
                        Case TubingSizeColumnsTitle.配管サイズ
                            value = "液管サイズ"
                        Case Else
                            Dim systemIndex As Integer = i - 1
                            Dim key As Integer
                            If systemIndex <= _ulm.TubingSystems.Count Then
                                key = _ulm.TubingSystems.Keys(systemIndex - 1)
                                value = "[" & (_ulm.TubingSystems.Keys(systemIndex - 1) + 1).ToString("00") & "]"  '系統名
                            Else
                                value = ""
                            End If
                    End Select

                    If value.Length > 0 Then
                        _textSize = .MeasureString(value, _normalFont)
                        If i = TubingSizeColumnsTitle.記号 Then
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight / 2 + _normalFontTopSpace)
                        ElseIf i = TubingSizeColumnsTitle.配管サイズ Then
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontTopSpace)
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 13)
                            _textSize = .MeasureString(value, _normalFont)
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace * 2)
                        Else
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace * 2)
                            If i = TubingSizeColumnsTitle._1 Then
                                value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 3)
                                _textSize = .MeasureString(value, _normalFont)
                                .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(TubingSizeColumnsTitle.配管サイズ).Right + (titleColumnSortedList.Item(TubingSizeColumnsTitle._8).Right - titleColumnSortedList.Item(TubingSizeColumnsTitle._1).Left) / 2 - _textSize.Width / 2, _currentTableTopLine + _normalFontTopSpace)
                            End If
                        End If
                    End If
                    If i < TubingSizeColumnsTitle.max Then
                        If i = TubingSizeColumnsTitle.記号 Or i = TubingSizeColumnsTitle.配管サイズ Then
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        Else
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight + _normalFontTopSpace, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        End If
                    End If
                Next
                .DrawLine(_linePen, _drawArea.Left + titleColumnSortedList.Item(TubingSizeColumnsTitle._1).Width, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                _currentY = _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2

                'データ部
                'カラム情報の取得
                Dim dataColumnSortedList = New SortedList(Of TubingSizeColumns, ColumnInfo)
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1 / 11)
                dataColumnSortedList.Add(TubingSizeColumns.記号, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 2 / 11)
                dataColumnSortedList.Add(TubingSizeColumns.配管サイズ, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._1_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._2, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._2_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._3, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._3_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._4, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._4_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._5, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._5_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._6, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._6_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._7, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._7_1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._8, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 22)
                dataColumnSortedList.Add(TubingSizeColumns._8_1, col)
                _currentX = _drawArea.Left

                Dim dataLeftLineY As Single = _currentY '縦線の数に邪魔をさせないためのポインタ格納用
                Dim tubeListItem As UnitListItem
                Dim tubeData As FixedTube
                Dim columnIndex As Integer
                Dim systemKey As Integer
                ' Resumes from _tubeListIndexRenewal, which advances separately from the
                ' non-renewal cursor.
                For _tubeListIndexRenewal = _tubeListIndexRenewal To _ulm.TubeListRenewal.Count - 1
                    ' Same fit check as the other tables: a row is drawn only if its full height
                    ' stays above the draw area bottom.
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then Exit For
                    tubeListItem = _ulm.TubeListRenewal.Values(_tubeListIndexRenewal)
                    tubeData = CType(tubeListItem.LinkObject, FixedTube)

                    '横線
                    .DrawLine(_linePen, dataColumnSortedList.Item(TubingSizeColumns.記号).Left, _currentY, dataColumnSortedList.Item(TubingSizeColumns._8_1).Right, _currentY)
                    '記号印字
                    value = "-"
                    _textSize = .MeasureString(value, _normalFont)
                    .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(TubingSizeColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    '配管サイズ印字
                    value = tubeListItem.ModelName
                    _textSize = .MeasureString(value, _normalFont)
                    .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(TubingSizeColumns.配管サイズ).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                    '使用系統一つごとに該当列のカラムへ
                    For columnIndex = 0 To _ulm.TubingSystems.Count - 1
                        systemKey = _ulm.TubingSystems.Values(columnIndex).Key
                        If tubeListItem.Length(systemKey) > 0 Then
                            '長さ印字
                            value = (tubeListItem.Length(systemKey)).ToString(SpgGlobalModule.ConvertFormat("0.0"))
                            _textSize = .MeasureString(value, _normalFont)
                            ' Same column pairing as the non-renewal table: length in 2 + 2 ×
                            ' columnIndex, charge in the column after it.
                            .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(2 + columnIndex * 2).Right - _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                            '追加チャージ量印字
                            value = (tubeListItem.AddCharge(systemKey)).ToString(SpgGlobalModule.ConvertFormat("0.000"))
                            _textSize = .MeasureString(value, _normalFont)
                            .DrawString(value, _normalFont, Brushes.Black, dataColumnSortedList.Item(3 + columnIndex * 2).Right - _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                        End If
                    Next
                    _currentY += _normalFontHeight + _normalFontTopSpace
                Next

                'データ部表より先の処理
                _currentTableUnderLine = _currentY

                '縦線描画
                For i As TubingSizeColumns = 0 To TubingSizeColumns.max
                    If i < TubingSizeColumns.max Then .DrawLine(_linePen, dataColumnSortedList.Item(i).Right, dataLeftLineY, dataColumnSortedList.Item(i).Right, _currentY)
                Next

                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)

            End With

            ' -1 部分が無ければ余計なページが製造されてしまう
            If _ulm.TubeListRenewal.Count - 1 >= _tubeListIndexRenewal Then
                ' Rows remain in TubeListRenewal, so the handler ends the page and this block
                ' continues on the next one.
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' 継手類種類印刷
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function SetJyointTypeList(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
            ' Draws the joint-kind table from JointList: kind and model columns, then one count
            ' column per system in _ulm. Returns True once every row has been drawn.
            Dim value As String = ""  '印刷するテキスト格納用'
            Dim col As ColumnInfo  'カラム情報取得用テンポラリ変数

            With e.Graphics
                'タイトル部
                _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2
                _currentY = _currentTableTopLine

                'タイトル部ヘッダ行の実印刷
                'カラム情報の取得
                Dim titleColumnSortedList = New SortedList(Of JointTypeColumns, ColumnInfo)
                ' Widths are 1.5/11 twice plus eight times 1/11, which fills the full width. The
                ' same columns serve both header and data rows.
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1.5 / 11)
                titleColumnSortedList.Add(JointTypeColumns.継手類種類, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1.5 / 11)
                titleColumnSortedList.Add(JointTypeColumns.品番, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._2, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._3, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._4, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._5, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._6, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._7, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(JointTypeColumns._8, col)

                'ヘッダの文字印字
                _currentX = _drawArea.Left
                For i As JointTypeColumns = 0 To JointTypeColumns.max
                    Select Case i
                        Case JointTypeColumns.継手類種類
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 7)  '継手類種類
                        Case JointTypeColumns.品番
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 9)  '品番
                        Case Else
                            Dim systemIndex As Integer = i - 1
                            Dim key As Integer
                            ' Same mapping as the tube tables: column _n is labelled with the nth
                            ' key of _ulm.TubingSystems plus one.
                            If systemIndex <= _ulm.TubingSystems.Count Then
                                key = _ulm.TubingSystems.Keys(systemIndex - 1)
                                value = "[" & (_ulm.TubingSystems.Keys(systemIndex - 1) + 1).ToString("00") & "]"  '系統名
                            Else
                                value = ""
                            End If
                    End Select

                    ' No empty-string check here, so the caption below is drawn whenever column _1
                    ' is reached, even if no systems are present.
                    _textSize = .MeasureString(value, _normalFont)
                    If i = JointTypeColumns.継手類種類 Or i = JointTypeColumns.品番 Then
                        ' Kind and model labels are centered vertically across both header rows.
                        .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight / 2 + _normalFontTopSpace)
                    Else
                        .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace * 2)
                        If i = JointTypeColumns._1 Then
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 10)
                            _textSize = .MeasureString(value, _normalFont)
                            ' The caption at offset 10 is centered over all eight system columns.
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(JointTypeColumns.品番).Right + (titleColumnSortedList.Item(JointTypeColumns._8).Right - titleColumnSortedList.Item(JointTypeColumns._1).Left) / 2 - _textSize.Width / 2, _currentTableTopLine + _normalFontTopSpace)
                        End If
                    End If
                    If i < JointTypeColumns.max Then
                        If i = JointTypeColumns.継手類種類 Or i = JointTypeColumns.品番 Then
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        Else
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight + _normalFontTopSpace, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        End If
                    End If
                Next
                ' The divider starts after the kind and model columns, three elevenths from the
                ' left, and runs to the right edge.
                .DrawLine(_linePen, _drawArea.Left + titleColumnSortedList.Item(JointTypeColumns.継手類種類).Width + titleColumnSortedList.Item(JointTypeColumns.品番).Width, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                _currentY = _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2

                'データ部
                Dim dataLeftLineY As Single = _currentY '縦線の数に邪魔をさせないためのポインタ格納用
                ' Local to each call, so the first row on every page shows its full division name,
                ' never the ditto mark.
                Dim previousIndent As String = ""
                Dim listItem As UnitListItem
                Dim columnIndex As Integer
                Dim systemKey As Integer
                For _jointListIndex = _jointListIndex To _ulm.JointList.Count - 1
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then Exit For
                    listItem = _ulm.JointList.Values(_jointListIndex)

                    '横線
                    .DrawLine(_linePen, titleColumnSortedList.Item(JointTypeColumns.継手類種類).Left, _currentY, titleColumnSortedList.Item(JointTypeColumns._8).Right, _currentY)
                    '機種名称印字
                    value = listItem.DivisionName
                    ' Example: two consecutive rows in the same division print the name once and
                    ' the Ditto text on the second row.
                    If value = previousIndent Then
                        value = _root.TextManager.GetText(TextResourceKeys.Ditto)  '項目名
                    Else
                        previousIndent = listItem.DivisionName
                    End If
                    .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(JointTypeColumns.継手類種類).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '品番印字
                    value = listItem.ModelName
                    .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(JointTypeColumns.品番).Left + _normalFontWidth, _currentY + _normalFontTopSpace)

                    '使用系統一つごとに該当列のカラムへ
                    For columnIndex = 0 To _ulm.TubingSystems.Count - 1
                        systemKey = _ulm.TubingSystems.Values(columnIndex).Key
                        ' Only positive counts are printed; zero counts leave the cell blank.
                        If listItem.Item(systemKey) > 0 Then
                            value = listItem.Item(systemKey).ToString
                            _textSize = .MeasureString(value, _normalFont)
                            ' The text ends one "M" width right of the column center. Example:
                            ' center 300, "M" width 10 and text width 25 give x 285, so the text
                            ' ends at 310.
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(2 + columnIndex).Center + _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                        End If
                    Next
                    _currentY += _normalFontHeight + _normalFontTopSpace
                Next

                'データ部表より先の処理
                _currentTableUnderLine = _currentY
                For i As JointTypeColumns = 0 To JointTypeColumns.max
                    ' Draws the column separators from the first data row down to the table's
                    ' bottom line.
                    If i < TubingSizeColumns.max Then .DrawLine(_linePen, titleColumnSortedList.Item(i).Right, dataLeftLineY, titleColumnSortedList.Item(i).Right, _currentTableUnderLine)
                Next
                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)

            End With

            ' True only once _jointListIndex has passed the last JointList row.
            If _ulm.JointList.Count - 1 >= _jointListIndex Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' タイプ印刷
        ''' </summary>
        ''' <param name="e"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function SetTypeList(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
            ' Draws the type table from UnitList, with the same layout, ditto handling and paging
            ' as the joint-kind table but its own cursor _unitListIndex.
            Dim value As String = ""  '印刷するテキスト格納用'
            Dim col As ColumnInfo  'カラム情報取得用テンポラリ変数

            With e.Graphics
                'タイトル部
                _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2
                _currentY = _currentTableTopLine

                'タイトル部ヘッダ行の実印刷
                'カラム情報の取得
                Dim titleColumnSortedList = New SortedList(Of TypeColumns, ColumnInfo)
                ' The same 1.5/11, 1.5/11 and eight 1/11 split as the joint-kind table.
                col = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1.5 / 11)
                titleColumnSortedList.Add(TypeColumns.タイプ, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1.5 / 11)
                titleColumnSortedList.Add(TypeColumns.品番, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._1, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._2, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._3, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._4, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._5, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._6, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._7, col)
                col = New ColumnInfo(col.Left + col.Width, _drawArea.Width * 1 / 11)
                titleColumnSortedList.Add(TypeColumns._8, col)

                'ヘッダの文字印字
                _currentX = _drawArea.Left
                For i As TypeColumns = 0 To TypeColumns.max
                    Select Case i
                        Case TypeColumns.タイプ
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 8)  'タイプ
                        Case TypeColumns.品番
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 9)  '品番
                        Case Else
                            Dim systemIndex As Integer = i - 1
                            Dim key As Integer
                            ' System labels come from the same _ulm contents the joint-kind block
                            ' filled, because the handler does not refill before this table.
                            If systemIndex <= _ulm.TubingSystems.Count Then
                                key = _ulm.TubingSystems.Keys(systemIndex - 1)
                                value = "[" & (_ulm.TubingSystems.Keys(systemIndex - 1) + 1).ToString("00") & "]"  '系統名
                            Else
                                value = ""
                            End If
                    End Select

                    _textSize = .MeasureString(value, _normalFont)
                    If i = TypeColumns.タイプ Or i = TypeColumns.品番 Then
                        .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight / 2 + _normalFontTopSpace)
                    Else
                        .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(i).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace * 2)
                        If i = TypeColumns._1 Then
                            value = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表_詳細, TestResourceOffsetKeys.Base, 10)
                            _textSize = .MeasureString(value, _normalFont)
                            ' The caption at offset 10 is centered over the system columns, as in
                            ' the joint-kind table.
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(TypeColumns.品番).Right + (titleColumnSortedList.Item(TypeColumns._8).Right - titleColumnSortedList.Item(TypeColumns._1).Left) / 2 - _textSize.Width / 2, _currentTableTopLine + _normalFontTopSpace)
                        End If
                    End If
                    If i < TypeColumns.max Then
                        If i = TypeColumns.タイプ Or i = TypeColumns.品番 Then
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        Else
                            .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight + _normalFontTopSpace, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        End If
                    End If
                Next
                ' The divider starts three elevenths from the left, which equals the combined
                ' width of the type and model columns.
                .DrawLine(_linePen, _drawArea.Left + _drawArea.Width * 3 / 11, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                _currentY = _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2

                'データ部
                Dim dataLeftLineY As Single = _currentY '縦線の数に邪魔をさせないためのポインタ格納用'
                ' Reset on every call, so a new page restarts the ditto comparison.
                Dim previousIndent As String = ""
                Dim listItem As UnitListItem
                Dim columnIndex As Integer
                Dim systemKey As Integer
                ' Resumes at _unitListIndex; after Exit For it holds the first row not drawn.
                For _unitListIndex = _unitListIndex To _ulm.UnitList.Count - 1
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then Exit For
                    listItem = _ulm.UnitList.Values(_unitListIndex)

                    '横線
                    .DrawLine(_linePen, titleColumnSortedList.Item(TypeColumns.タイプ).Left, _currentY, titleColumnSortedList.Item(TypeColumns._8).Right, _currentY)
                    '機種名称印字
                    value = listItem.DivisionName
                    ' A division name equal to the previous row's is replaced by the Ditto text.
                    If value = previousIndent Then
                        value = _root.TextManager.GetText(TextResourceKeys.Ditto)  '項目名
                    Else
                        previousIndent = listItem.DivisionName
                    End If
                    .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(TypeColumns.タイプ).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '品番印字
                    value = listItem.ModelName
                    .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(TypeColumns.品番).Left + _normalFontWidth, _currentY + _normalFontTopSpace)

                    '使用系統一つごとに該当列のカラムへ
                    For columnIndex = 0 To _ulm.TubingSystems.Count - 1
                        systemKey = _ulm.TubingSystems.Values(columnIndex).Key
                        If listItem.Item(systemKey) > 0 Then
                            value = listItem.Item(systemKey).ToString
                            _textSize = .MeasureString(value, _normalFont)
                            ' Counts use the same position as the joint-kind table: text ending
                            ' one "M" width right of the column center.
                            .DrawString(value, _normalFont, Brushes.Black, titleColumnSortedList.Item(2 + columnIndex).Center + _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                        End If
                    Next
                    _currentY += _normalFontHeight + _normalFontTopSpace
                Next

                'データ部表より先の処理
                _currentTableUnderLine = _currentY
                For i As TypeColumns = 0 To TypeColumns.max
                    ' Separators are computed from Left + Width, which gives the same edge as
                    ' Right. They run from the first data row to the table bottom.
                    If i < TypeColumns.max Then .DrawLine(_linePen, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, dataLeftLineY, titleColumnSortedList.Item(i).Left + titleColumnSortedList.Item(i).Width, _currentTableUnderLine)
                Next
                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)

            End With

            ' This is the last block, so True lets the handler close the group, and False carries
            ' the type rows onto another page of the same group.
            If _ulm.UnitList.Count - 1 >= _unitListIndex Then
                Return False
            Else
                Return True
            End If
        End Function

    End Class
End Namespace
