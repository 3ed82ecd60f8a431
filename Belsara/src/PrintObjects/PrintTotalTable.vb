' Prints a landscape summary of the document's tubing systems. Every page gets a title block and a
' numbered page box. The first page adds a system list, tube size tables for the non-renewal R410A
' and R32 systems, and a renewal tube table if any system is in renewal mode. Joint, unit and
' controller lists from a manager over all systems follow in that order, each table starting one
' font height below the bottom held in _currentTableUnderLine. Row indexes kept in fields across
' PrintPage calls let a list cut off at the page bottom resume on the next page, and they return
' to zero after the last page.
Imports System.Drawing.Printing
Imports Belsara.FixedDataObjects
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Namespace PrintObjects


    ''' <summary>
    ''' Every table is drawn directly onto the page Graphics. The fields below carry the drawing
    ''' cursor, table edges and list positions from one Set method to the next and from one page to
    ''' the next. _root, _document, the fonts, _linePen, _pageNumber and _outputMode are used here
    ''' but declared outside this class.
    ''' </summary>
    Friend Class PrintTotalTable

        Inherits PrintDocumentBase

        Private Const _rowSystemCount As Integer = 4
        ''' <summary>
        ''' Prefix joined to _pageNumber in the lower cell of the page box, so the third page prints
        ''' "T - 3".
        ''' </summary>
        Private Const _pageHeader As String = "T - "
        ''' <summary>
        ''' Printed instead of a number when a charge figure has nothing to show. That covers a
        ''' non-positive added charge, a zero other charge in the R410A and R32 tables, and a
        ''' non-positive other charge in the renewal table.
        ''' </summary>
        Private Const _noCountString As String = "-"

        ''' <summary>
        ''' Printable area, read again from GetDrawArea on every page, and all column positions are
        ''' fractions of its width. The title and system tables take the left 5/11, the tube, joint,
        ''' unit and controller tables take the right half, and the page box takes the rightmost
        ''' 1/20. Item list rows stop at its Bottom.
        ''' </summary>
        Private _drawArea As RectangleF
        ''' <summary>
        ''' Scratch measurement reused by every DrawString call that centres or right-aligns text.
        ''' It is overwritten constantly, so read it only right after the MeasureString call that
        ''' set it.
        ''' </summary>
        Private _textSize As SizeF
        ''' <summary>
        ''' Drawing cursor shared by all Set methods. _currentY moves down by one row height
        ''' (_normalFontHeight + _normalFontTopSpace) for each data row and by two row heights for
        ''' each two-row header.
        ''' </summary>
        Private _currentY As Single
        Private _currentX As Single
        ''' <summary>
        ''' Width and height of a capital M in _normalFont, measured at the start of each page. They
        ''' serve as the indent unit and as the basis of every row height.
        ''' </summary>
        Private _normalFontWidth As Single
        Private _normalFontHeight As Single
        ''' <summary>
        ''' Padding above the text in a row, 15% of the font height. With a height of 20 it is 3, so
        ''' a data row is 23 high and a two-row header is 46.
        ''' </summary>
        Private _normalFontTopSpace As Single

        Private _systemIndex As Integer = 0
        ''' <summary>
        ''' Top and bottom edges of the table being drawn. Each table after the title starts at the
        ''' previous _currentTableUnderLine plus one font height and then sets that field to its own
        ''' bottom. The call order in PrintPageEventHandler therefore decides how the tables stack
        ''' down the page.
        ''' </summary>
        Private _currentTableTopLine As Single
        Private _currentTableUnderLine As Single
        ''' <summary>
        ''' Bottom of the title block's information row. SetSystemList starts the system list one
        ''' font height below it.
        ''' </summary>
        Private _titleTableUnderLine As Single
        ''' <summary>
        ''' Next row to draw in _ulm.JointList, UnitList and ControllerList. These survive between
        ''' PrintPage calls, so a list cut off at the page bottom restarts at its first undrawn row.
        ''' A value past the last index marks the list as finished.
        ''' </summary>
        Private _jointListIndex As Integer = 0
        Private _unitListIndex As Integer = 0
        Private _controllerListIndex As Integer = 0
        Private _rowCount As Integer = 1

        Private _documentNames As SortedList(Of Integer, String) = Nothing
        Private _usedTubingSystems As SortedList(Of Integer, TubingSystem) = Nothing
        ''' <summary>
        ''' Manager over every tubing system, renewal ones included. It supplies the joint, unit and
        ''' controller lists, the renewal tube list and the renewal charge totals.
        ''' </summary>
        Private _ulm As UnitListManager = Nothing
        ''' <summary>
        ''' Managers over the non-renewal systems only, split by the refrigerant type of each
        ''' system's outdoor unit division. Each one feeds one tube size table and its charge
        ''' figures.
        ''' </summary>
        Private _ulmR32 As UnitListManager = Nothing
        Private _ulmR410A As UnitListManager = Nothing
        ''' <summary>
        ''' True when at least one system is in renewal mode. It adds the renewal table on the first
        ''' page and switches the total label above the quantity and charge headers to a fixed
        ''' literal.
        ''' </summary>
        Private _renewalIncluded As Boolean = False

        ''' <summary>
        ''' Builds the three managers once, so every page of a print run reads the same lists and
        ''' totals. It also records whether any renewal system exists.
        ''' </summary>
        Public Sub New(rootData As Root)
            MyBase.New(rootData, rootData.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表))

            _documentNames = New SortedList(Of Integer, String)
            ' Set on the print document's default page settings, so each page of the run prints in
            ' landscape.
            _pd.DefaultPageSettings.Landscape = True

            'ユニットリストマネージャーの作成
            _ulm = New UnitListManager(_root)
            ' Every system goes into _ulm before UpdateUnitList runs once, so its lists are read
            ' only after the complete set has been added.
            For Each ts As TubingSystem In _document.TubingSystems
                _ulm.TubingSystems.Add(ts.Key, ts)
            Next
            _ulm.UpdateUnitList()

            'R32,R410Aを別のインスタンスにする
            _ulmR32 = New UnitListManager(_root)
            _ulmR410A = New UnitListManager(_root)

            ' Renewal systems are left out of both refrigerant managers; their tubes appear only
            ' in the renewal table built from _ulm. A system whose OutdoorUnitDivision is Nothing
            ' is also left out of both.
            For Each ts As TubingSystem In _document.TubingSystems
                If ts.OperationMode = OperationModeKeys.リニューアル Then
                Else
                    If ts.OutdoorUnitDivision IsNot Nothing Then
                        ' RefrigerantTypeKeys.None is grouped with R410, so a division with no
                        ' refrigerant type lands in the R410A table. A type that is neither R410,
                        ' None nor R32 matches neither test. Such a system appears in no tube size
                        ' table, though _ulm still holds it.
                        If ts.OutdoorUnitDivision.RefrigerantType = RefrigerantTypeKeys.R410 OrElse ts.OutdoorUnitDivision.RefrigerantType = RefrigerantTypeKeys.None Then
                            _ulmR410A.TubingSystems.Add(ts.Key, ts)
                        End If
                        If ts.OutdoorUnitDivision.RefrigerantType = RefrigerantTypeKeys.R32 Then
                            _ulmR32.TubingSystems.Add(ts.Key, ts)
                        End If
                    End If
                End If
            Next
            ' Each refrigerant manager is updated only after all its systems are added. A manager
            ' with no systems is still updated, and SetTubingList then skips its table because
            ' TubingSystems.Count is zero.
            _ulmR32.UpdateUnitList()
            _ulmR410A.UpdateUnitList()

            ' The indexes start at zero so the first page begins every list at its first row.
            _jointListIndex = 0
            _unitListIndex = 0
            _controllerListIndex = 0

            'リニューアル系統が含まれているか
            For Each ts As TubingSystem In _document.TubingSystems
                If ts.OperationMode = OperationModeKeys.リニューアル Then
                    _renewalIncluded = True
                    Exit For
                End If
            Next

        End Sub


        ''' <summary>
        ''' Called once per page. SetTitle runs on every page, and the system and tube tables run
        ''' only when _pageNumber is 1. The joint, unit and controller lists are then tried in that
        ''' order; the first that runs out of room ends the page with HasMorePages set, so the later
        ''' lists wait. For example, if the joint list fills page 1 while stopped at index 30 of 45,
        ''' page 2 shows the title, then joint rows 30 through 44, then as much of the unit list as
        ''' fits.
        ''' </summary>
        Protected Overrides Sub PrintPageEventHandler(sender As Object, e As PrintPageEventArgs)
            'メンバーの初期化
            _drawArea = GetDrawArea(e)

            Dim ts As TubingSystem = _document.TubingSystems.ItemAt(_systemIndex)

            'リスト作成
            _textSize = e.Graphics.MeasureString("M", _normalFont)
            _normalFontWidth = _textSize.Width
            _normalFontHeight = _textSize.Height
            _normalFontTopSpace = _textSize.Height * 0.15F
            ' Incremented before any drawing, so SetTitle prints the number of the page being
            ' drawn. The first-page tables run only on the call where the number becomes 1.
            _pageNumber += 1

            '枠作成
            SetTitle(e)
            '系統名一覧表作成
            If _pageNumber = 1 Then
                ' Only the first page carries the system list and the tube size tables.
                ' SetTubingList draws nothing for a refrigerant that has no systems.
                SetSystemList(e)
                '配管サイズ一覧表作成（冷媒R410A、R32）
                SetTubingList(e)

                ' The renewal table is drawn below whichever table finished last, since it starts
                ' from _currentTableUnderLine.
                If _renewalIncluded = True Then
                    '配管サイズ一覧表作成（リニューアル工事用）
                    SetTubingListRenewal(e)
                End If
            End If
            '継手類リスト作成
            If _jointListIndex <= _ulm.JointList.Count - 1 Then
                ' The list is entered only while its index has rows left. An empty list therefore
                ' draws nothing, not even its header, and a list finished on an earlier page is
                ' skipped. False means the page bottom was reached, so the page ends here and the
                ' next call resumes at the saved index.
                If SetJyointTypeList(e) = False Then
                    e.HasMorePages = True
                    Exit Sub
                End If
            End If
            '機器構成リスト作成
            If _unitListIndex <= _ulm.UnitList.Count - 1 Then
                ' The unit list starts only after the joint list is complete, below it on the same
                ' page when room remains.
                If SetTypeList(e) = False Then
                    e.HasMorePages = True
                    Exit Sub
                End If
            End If

            ' The controller list comes last and starts only after the unit list is complete.
            If _controllerListIndex <= _ulm.ControllerList.Count - 1 Then
                If SetControllerList(e) = False Then
                    e.HasMorePages = True
                    Exit Sub
                End If
            End If


            ' Reached only when all three lists are finished, so this page is the last one.
            e.HasMorePages = False
            ' In preview mode PerformPageCountRefresh is called at this point, once the last page
            ' has been drawn and the page count is final.
            If _outputMode = OutputModes.Preview Then
                PerformPageCountRefresh()
            End If
            ' Resetting the indexes lets the same instance print again from the first row, for
            ' example when printing follows a preview.
            _jointListIndex = 0
            _unitListIndex = 0
            _controllerListIndex = 0
        End Sub

        ''' <summary>
        ''' Draws the parts repeated on every page: a two-row page box at the top right, a title at
        ''' the top left, and a three-column information row under the title. It leaves
        ''' _currentTableUnderLine and _titleTableUnderLine at the bottom of that row. On pages
        ''' after the first, the item lists therefore start one font height below the title block.
        ''' </summary>
        Private Sub SetTitle(e As PrintPageEventArgs)
            Dim text As String = ""
            Dim ci As ColumnInfo
            Dim ciList As SortedList(Of TitleColumns, ColumnInfo)
            With e.Graphics
                '枠
                _currentTableTopLine = _drawArea.Top
                _currentY = _currentTableTopLine
                ' The page box is 1/20 of the width and flush with the right edge. With a width of
                ' 1100 it starts 55 units left of Right, and its text is centred on _currentX plus
                ' Width/40, the middle of the box.
                _currentX = _drawArea.Right - _drawArea.Width / 20
                'ページ
                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 26)
                _textSize = .MeasureString(text, _normalFont)
                ' The upper cell shows resource text at offset 26, with a line under it spanning
                ' the box.
                .DrawString(text, _normalFont, Brushes.Black, _currentX + _drawArea.Width / 40 - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                .DrawLine(_linePen, _currentX, _currentY + _textSize.Height + _normalFontTopSpace, _drawArea.Right, _currentY + _textSize.Height + _normalFontTopSpace)

                text = _pageHeader & _pageNumber.ToString
                _textSize = .MeasureString(text, _normalFont)
                ' The lower cell holds the page number, one text height lower.
                ' _currentTableUnderLine then marks the box bottom at two text heights plus twice
                ' the padding. The box rectangle uses it at once, and the field is overwritten
                ' later in this method.
                .DrawString(text, _normalFont, Brushes.Black, _currentX + _drawArea.Width / 40 - _textSize.Width / 2, _currentY + _textSize.Height + _normalFontTopSpace * 2)
                _currentTableUnderLine = _currentY + _textSize.Height * 2 + _normalFontTopSpace * 2
                .DrawRectangle(_linePen, _currentX, _drawArea.Top, _drawArea.Width / 20, _currentTableUnderLine - _drawArea.Top)

                ' The title has a leading space and is drawn in _titleFont. The line under it
                ' spans the left 5/11 and forms the top of the information row.
                text = " " & _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 27)
                _textSize = .MeasureString(text, _titleFont)
                .DrawString(text, _titleFont, Brushes.Black, _drawArea.Left, _drawArea.Top + _normalFontTopSpace)
                _currentY = _drawArea.Top + _textSize.Height + _normalFontTopSpace
                .DrawLine(_linePen, _drawArea.Left, _currentY, _drawArea.Left + _drawArea.Width * 5 / 11, _currentY)

                ' The information row splits the left 5/11 in the ratio 0.12 : 0.68 : 0.2. At a
                ' width of 1100 that share is 500 units, giving columns of 60, 340 and 100, each
                ' starting where the previous one ended.
                ciList = New SortedList(Of TitleColumns, ColumnInfo)
                ci = New ColumnInfo(_drawArea.Left, _drawArea.Width * 5 / 11 * 0.12)
                ciList.Add(TitleColumns.物件名称, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width * 5 / 11 * 0.68)
                ciList.Add(TitleColumns.物件名称_名称, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width * 5 / 11 * 0.2)
                ciList.Add(TitleColumns.周波数, ci)

                _currentX = _drawArea.Left
                ' Walks the columns in enum order up to max, picking each column's text and its
                ' alignment.
                Dim col As TitleColumns = TitleColumns.物件名称
                Do
                    Select Case col
                        Case TitleColumns.物件名称
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 1)
                        Case TitleColumns.物件名称_名称
                            ' The subject name comes from the document properties unchanged.
                            text = _document.Properties.SubjectName
                        Case TitleColumns.周波数
                            ' Any Cycle other than CycleKeys.Hz50 prints as 60Hz.
                            text = If(_document.Properties.Cycle = CycleKeys.Hz50, "50Hz", "60Hz")
                    End Select
                    _textSize = .MeasureString(text, _normalFont)
                    ' The label and the frequency are centred in their cells. The subject name is
                    ' left-aligned and indented by one M width.
                    If col = TitleColumns.物件名称 Or col = TitleColumns.周波数 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    Else
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    End If

                    ' A divider is drawn at the right edge of every column but the last, whose
                    ' edge is the side of the frame.
                    If col < TitleColumns.max Then
                        .DrawLine(_linePen, ciList(col).Left + ciList(col).Width, _currentY, ciList(col).Left + ciList(col).Width, _currentY + _normalFontHeight + _normalFontTopSpace)
                    End If

                    col += 1
                Loop While col <= TitleColumns.max

                ' The row is one font height plus padding tall. _titleTableUnderLine keeps this
                ' bottom for SetSystemList. _currentY moves two font heights down, but the tables
                ' below position themselves from the table lines.
                _currentTableUnderLine = _currentY + _normalFontHeight + _normalFontTopSpace
                _titleTableUnderLine = _currentTableUnderLine
                _currentY += _normalFontHeight * 2
                ' The frame runs from the top of the title rather than the top of the row, so the
                ' title and the information row share one rectangle.
                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width * 5 / 11, _currentTableUnderLine - _currentTableTopLine)
            End With
        End Sub

        ''' <summary>
        ''' Draws the first-page system list in the left 5/11 under the title block. It has one
        ''' header row and then one row per tubing system, in document order. It finishes by setting
        ''' _currentTableUnderLine to the bottom of the last row and framing the table.
        ''' </summary>
        Private Sub SetSystemList(e As PrintPageEventArgs)
            Dim text As String = ""
            Dim index As Integer = 0
            Dim ns As New SortedList(Of Integer, Object)
            Dim fts As New SortedList(Of Integer, FixedTube)
            Dim ci As ColumnInfo
            Dim ciList As SortedList(Of SystemNameColumns, ColumnInfo)
            Dim defaultTopTableLine As Single
            Dim ts As TubingSystem
            With e.Graphics
                '枠
                _currentTableTopLine = _titleTableUnderLine + _normalFontHeight
                _currentY = _currentTableTopLine

                'サイズ計算
                ciList = New SortedList(Of SystemNameColumns, ColumnInfo)
                ' The column shares are 0.12, 0.28, 0.2, 0.2 and 0.2, which sum to the whole 5/11.
                ' With 500 units that gives 60, 140, 100, 100 and 100.
                ci = New ColumnInfo(_drawArea.Left, _drawArea.Width * 5 / 11 * 0.12)
                ciList.Add(SystemNameColumns.記号, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width * 5 / 11 * 0.28)
                ciList.Add(SystemNameColumns.系統名称, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width * 5 / 11 * 0.2)
                ciList.Add(SystemNameColumns.室外機台数, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width * 5 / 11 * 0.2)
                ciList.Add(SystemNameColumns.室内機台数, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width * 5 / 11 * 0.2)
                ciList.Add(SystemNameColumns.室内外容量比, ci)

                _currentX = _drawArea.Left
                Dim col As SystemNameColumns = SystemNameColumns.記号
                Do
                    Select Case col
                        Case SystemNameColumns.記号
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 2)
                        ' 系統名称 sets no header text of its own, and its branch below draws nothing.
                        ' The 記号 header is centred across the 記号 and 系統名称 widths together, so the
                        ' two form one merged header cell.
                        Case SystemNameColumns.系統名称
                        Case SystemNameColumns.室外機台数
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 3)
                        Case SystemNameColumns.室内機台数
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 4)
                        Case SystemNameColumns.室内外容量比
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 5)
                    End Select
                    _textSize = .MeasureString(text, _normalFont)
                    If col = SystemNameColumns.記号 Then
                        .DrawString(text, _normalFont, Brushes.Black, _currentX + (ciList(col).Width + ciList(SystemNameColumns.系統名称).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    ElseIf col = SystemNameColumns.系統名称 Then
                    Else
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    End If

                    ' The cursor advances by each column's width. No divider is drawn after 記号,
                    ' which keeps the merged header open. The other inner columns get a divider
                    ' one header row tall.
                    If col < SystemNameColumns.max Then
                        _currentX += ciList(col).Width
                        If col <> SystemNameColumns.記号 Then
                            .DrawLine(_linePen, _currentX, _currentY, _currentX, _currentY + _normalFontHeight + _normalFontTopSpace)
                        End If
                    End If

                    'next
                    col += 1
                Loop While col <= SystemNameColumns.max
                ' Data rows begin one row height below the table top.
                _currentY = _currentTableTopLine + _normalFontHeight + _normalFontTopSpace
                defaultTopTableLine = _currentY

                '系統名一覧
                _currentX = _drawArea.Left
                ' Each system gets one row with a line drawn above it, so the header's bottom edge
                ' is also the first row's top line.
                For Each ts In _document.TubingSystems
                    .DrawLine(_linePen, _drawArea.Left, _currentY, _drawArea.Left + _drawArea.Width * 5 / 11, _currentY)
                    col = SystemNameColumns.記号

                    Do
                        Select Case col
                            Case SystemNameColumns.記号
                                ' The symbol is the system's IndexOf plus one, padded to two
                                ' digits. Index 0 prints [01] and index 11 prints [12]; index 99
                                ' prints [100], because "00" sets only a minimum width.
                                text = "[" & (ts.IndexOf + 1).ToString("00") & "]"
                            Case SystemNameColumns.系統名称
                                ' The name is left-aligned at the column edge, with the leading
                                ' space acting as a small indent.
                                text = " " & ts.Text
                            Case SystemNameColumns.室外機台数
                                text = ts.OutdoorUnits.Count.ToString
                            Case SystemNameColumns.室内機台数
                                text = ts.IndoorUnits.Count.ToString
                            Case SystemNameColumns.室内外容量比
                                ' The value indexed by CoolHeatKeys.冷房 is rounded to a whole
                                ' number by the "0" format, so 104.6 prints as "105 %".
                                text = ts(CoolHeatKeys.冷房).ToString("0") & " %"
                        End Select
                        _textSize = .MeasureString(text, _normalFont)
                        ' Counts end at the column centre plus one M width, so numbers of
                        ' different lengths line up on the right. The ratio ends one M width
                        ' further to leave room for its " %" suffix.
                        If col = SystemNameColumns.系統名称 Then
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Left, _currentY + _normalFontTopSpace)
                        ElseIf col = SystemNameColumns.室内外容量比 Then
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center + _normalFontWidth * 2 - _textSize.Width, _currentY + _normalFontTopSpace)
                        Else
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center + _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                        End If

                        'next
                        col += 1
                    Loop While col <= SystemNameColumns.max
                    ' Each system row is one font height plus padding tall.
                    _currentY += _normalFontHeight + _normalFontTopSpace
                Next

                _currentTableUnderLine = _currentY

                ' The divider between 記号 and 系統名称 starts under the header row, so the merged
                ' header cell stays open.
                .DrawLine(_linePen, ciList(SystemNameColumns.記号).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(SystemNameColumns.記号).Right, _currentTableUnderLine)

                ' The bounds 1 to 3 are the enum values of 系統名称, 室外機台数 and 室内機台数. Each of those
                ' columns gets a divider at its right edge over the full table height, and the
                ' last column's edge is the frame.
                For i As SystemNameColumns = 1 To 3
                    .DrawLine(_linePen, ciList(i).Right, _currentTableTopLine, ciList(i).Right, _currentTableUnderLine)
                Next
                _currentY += _normalFontHeight + _normalFontTopSpace
                ' The frame closes the table from its top to the bottom of the last row.
                ' _currentTableUnderLine stays at that bottom, which the renewal table or the
                ' first item list start from when neither refrigerant table is drawn.
                .DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width * 5 / 11, _currentTableUnderLine - _currentTableTopLine)
            End With
        End Sub

        ''' <summary>
        ''' Draws up to two tube size tables in the right half, one for R410A systems and one for
        ''' R32, each only when its manager has systems. Each table has a two-row header, one row
        ''' per entry in the manager's TubeList, and a four-band charge block. The R410A table is
        ''' level with the top of the system list. The R32 table sits one font height below it, or
        ''' takes that top position itself when there is no R410A table.
        ''' </summary>
        Private Sub SetTubingList(e As PrintPageEventArgs)
            Dim text As String = ""
            Dim dammy As String = " × "
            Dim ci As ColumnInfo
            Dim defaultTopTableLine As Single
            Dim firstRenewal As Boolean

            Dim ciList As SortedList(Of TubingSizeColumns, ColumnInfo)
            Dim firstTube As Boolean
            Dim tube As FixedTube
            Dim tubeLine As KeyValuePair(Of Integer, UnitListItem)
            Dim tubeCount As Integer

            '冷媒R410A

            If _ulmR410A.TubingSystems.Count > 0 Then

                ' The R410A table starts at the top edge of the system list, which SetSystemList
                ' left in _currentTableTopLine, so the two tables sit side by side.
                With e.Graphics
                    _currentY = _currentTableTopLine

                    'サイズ計算
                    ciList = New SortedList(Of TubingSizeColumns, ColumnInfo)

                    ' The columns split the right half in sixths: 記号 1/6, 配管サイズ 3/6, 数量 1/6 and
                    ' チャージ量 1/6. With Left 0 and a width of 1100 they start at 550, 641.7, 916.7
                    ' and 1008.3, and the last ends at 1100, the right edge.
                    ci = New ColumnInfo(_drawArea.Left + _drawArea.Width * 5 / 10, _drawArea.Width / 2 / 6)
                    ciList.Add(TubingSizeColumns.記号, ci)

                    ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 2)
                    ciList.Add(TubingSizeColumns.配管サイズ, ci)

                    ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 6)
                    ciList.Add(TubingSizeColumns.数量, ci)

                    ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 6)
                    ciList.Add(TubingSizeColumns.チャージ量, ci)

                    _currentX = _drawArea.Left + _drawArea.Width * 5 / 10
                    Dim col As TubingSizeColumns = TubingSizeColumns.記号
                    Do
                        Select Case col
                            Case TubingSizeColumns.記号
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 18)
                            Case TubingSizeColumns.配管サイズ
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 19)
                            Case TubingSizeColumns.数量
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 9)
                            Case TubingSizeColumns.チャージ量
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 10)
                        End Select
                        _textSize = .MeasureString(text, _normalFont)
                        ' The 記号 column shows a fixed refrigerant label in the upper header row
                        ' and resource text 18 in the lower row. The text measured for it above is
                        ' replaced before drawing.
                        If col = TubingSizeColumns.記号 Then
                            text = "冷媒 R410A"
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 18)
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        ElseIf col = TubingSizeColumns.配管サイズ Then
                            ' 配管サイズ shows resource text 19 in the upper header row and resource
                            ' text 20 in the lower row.
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 20)
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        Else
                            ' 数量 and チャージ量 put their own headers in the lower row. The upper row
                            ' over both columns is one merged cell holding a total label, centred
                            ' across the two widths and drawn once, when col is 数量.
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            If col = TubingSizeColumns.数量 Then
                                ' With a renewal system present the label is a fixed literal.
                                ' Otherwise it is formatted resource text filled with "01" and the
                                ' system count padded to two digits, for example "07" for seven
                                ' systems.
                                If _renewalIncluded Then
                                    text = "リニューアル以外の合計"
                                Else
                                    text = _root.TextManager.GetFormattedText(51017, _
                                                                              1.ToString("00"), _
                                                                              _document.TubingSystems.Count.ToString("00"))       '系統数合計
                                End If
                                _textSize = .MeasureString(text, _normalFont)
                                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            End If
                        End If

                        If col < TubingSizeColumns.max Then
                            _currentX += ciList(col).Width
                            ' After 数量, the row divider is drawn across the whole table width and
                            ' the vertical divider covers only the lower header row, leaving the
                            ' merged total cell open. After 記号 and 配管サイズ the divider runs the full
                            ' two-row height.
                            If col = TubingSizeColumns.数量 Then
                                .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                                .DrawLine(_linePen, _currentX, _currentY + _normalFontHeight + _normalFontTopSpace, _currentX, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                            Else
                                .DrawLine(_linePen, _currentX, _currentTableTopLine, _currentX, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                            End If
                        End If

                        'next
                        col += 1
                    Loop While col <= TubingSizeColumns.max
                    ' The header is two rows high, twice the font height plus twice the padding.
                    _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2

                    .DrawLine(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentY, _drawArea.Right, _currentY)

                    '表示
                    _currentX = _drawArea.Right - _drawArea.Width / 2
                    firstTube = False
                    Dim usedTubingSystems As New List(Of TubingSystem)

                    Dim tubeList As New List(Of FixedTube)
                    ' There is one row per entry of the manager's TubeList, in that list's order.
                    ' The entry's LinkObject supplies the tube dimensions, and the entry itself
                    ' supplies the totals.
                    For Each tubeLine In _ulmR410A.TubeList

                        tube = tubeLine.Value.LinkObject
                        firstRenewal = False
                        For tubeCount = 0 To If(firstRenewal, 1, 0)


                            'R410Aの場合
                            '記号作成
                            _textSize = .MeasureString(tube.Text, _normalFont)
                            .DrawString(tube.Text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                            '配管サイズ
                            text = tube.GasPipeSize.ToString("0.00") & dammy
                            text &= tube.LiquidPipeSize.ToString("0.00")
                            If tube.TubeType = TubeTypes._3Way Then
                                text &= dammy & tube.DischargePipeSize.ToString("0.00")
                            End If
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                            '数量
                            text = tubeLine.Value.LengthTotal.ToString("0.0")
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.数量).Right - _textSize.Width - _normalFontWidth, _currentY + _normalFontTopSpace)

                            '合計
                            text = tubeLine.Value.AddChargeTotalText
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.チャージ量).Right - _textSize.Width - _normalFontWidth, _currentY + _normalFontTopSpace)

                            ' Each tube row is one font height plus padding tall, and the line
                            ' below it spans all four columns.
                            _currentY += _normalFontHeight + _normalFontTopSpace
                            .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, _currentY, ciList(TubingSizeColumns.チャージ量).Right, _currentY)

                        Next
                    Next

                    ' The 記号 and 配管サイズ dividers run from the table top, through the header, to the
                    ' last tube row. The 数量 divider starts one header row down, below the merged
                    ' total cell.
                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Right, _currentTableTopLine, ciList(TubingSizeColumns.記号).Right, _currentY)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Right, _currentTableTopLine, ciList(TubingSizeColumns.配管サイズ).Right, _currentY)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.数量).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(TubingSizeColumns.数量).Right, _currentY)
                    ' defaultTopTableLine marks the top of the charge block that follows the tube
                    ' rows.
                    defaultTopTableLine = _currentY
                    '表記
                    '冷媒追加、同時開栓弁加算
                    Dim freeHeight As Single
                    ' The charge block uses bands 1.2 font heights tall. With a font height of 20
                    ' each band is 24 and the four-band block is 96.
                    freeHeight = _normalFontHeight * 1.2F

                    ' Four labels from resource texts 41 to 44 are centred across 記号 and 配管サイズ.
                    ' Text 41 goes in the first band, 42 and 43 in the double band between
                    ' freeHeight and 3 × freeHeight, and 44 in the last band.
                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 41)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + _normalFontTopSpace)

                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 42)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight + _normalFontTopSpace * 2)
                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 43)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight * 2)
                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 44)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight * 3 + _normalFontTopSpace)


                    '冷媒追加
                    If _ulmR410A.TotalAddCharge > 0 Then
                        ' The added charge goes in the first band, centred across 数量 and チャージ量
                        ' with three decimals. A zero or negative total prints _noCountString
                        ' instead.
                        text = _ulmR410A.TotalAddCharge.ToString("0.000")
                    Else
                        text = _noCountString
                    End If

                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                    ' The other-charge value is centred vertically on the double band's midline at
                    ' 2 × freeHeight. It uses the last measured height, which is that of the
                    ' added-charge text.
                    _currentY = defaultTopTableLine + freeHeight * 2 - _textSize.Height / 2
                    '同時開栓弁
                    If _ulmR410A.TotalOtherCharge <> 0 Then
                        ' Only an exact zero prints the dash here; a negative value prints as a
                        ' number.
                        text = _ulmR410A.TotalOtherCharge.ToString("0.000")
                    Else
                        text = _noCountString
                    End If
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY)

                    ' The total sits in the last band at the same vertical offset as its label.
                    _currentY = defaultTopTableLine + freeHeight * 3 + _normalFontTopSpace

                    ' The total is read straight from TotalCharge rather than summed from the two
                    ' figures above.
                    text = _ulmR410A.TotalCharge.ToString("0.000")
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY)

                    ' The table ends four bands below the tube rows. That bottom is where the R32
                    ' table, the renewal table or the first item list is built.
                    _currentTableUnderLine = defaultTopTableLine + freeHeight * 4

                    '枠線
                    .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Right, defaultTopTableLine, ciList(TubingSizeColumns.配管サイズ).Right, _currentTableUnderLine)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, defaultTopTableLine + freeHeight, ciList(TubingSizeColumns.チャージ量).Right, defaultTopTableLine + freeHeight)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, defaultTopTableLine + freeHeight * 3, ciList(TubingSizeColumns.チャージ量).Right, defaultTopTableLine + freeHeight * 3)

                    ' The frame spans the right half from the table top to the end of the charge
                    ' block.
                    .DrawRectangle(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentTableTopLine, _drawArea.Width / 2, _currentTableUnderLine - _currentTableTopLine)
                End With
            End If

            '冷媒R32
            If _ulmR32.TubingSystems.Count > 0 Then

                ' Same layout as the R410A table, but read from _ulmR32. When an R410A table was
                ' drawn, this one starts one font height below it. Otherwise _currentTableTopLine
                ' still holds the top of the system list, and the R32 table takes the R410A
                ' table's place.
                With e.Graphics
                    '枠
                    If _ulmR410A.TubingSystems.Count > 0 Then
                        _currentY = _currentTableUnderLine + _normalFontHeight
                        _currentTableTopLine = _currentY
                    End If
                    _currentY = _currentTableTopLine

                    'サイズ計算
                    ciList = New SortedList(Of TubingSizeColumns, ColumnInfo)

                    ' The column widths repeat the R410A table's, so the columns of the two tables
                    ' line up.
                    ci = New ColumnInfo(_drawArea.Left + _drawArea.Width * 5 / 10, _drawArea.Width / 2 / 6)
                    ciList.Add(TubingSizeColumns.記号, ci)

                    ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 2)
                    ciList.Add(TubingSizeColumns.配管サイズ, ci)

                    ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 6)
                    ciList.Add(TubingSizeColumns.数量, ci)

                    ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 6)
                    ciList.Add(TubingSizeColumns.チャージ量, ci)

                    _currentX = _drawArea.Left + _drawArea.Width * 5 / 10
                    Dim col As TubingSizeColumns = TubingSizeColumns.記号
                    Do
                        Select Case col
                            Case TubingSizeColumns.記号
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 18)
                            Case TubingSizeColumns.配管サイズ
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 19)
                            Case TubingSizeColumns.数量
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 9)
                            Case TubingSizeColumns.チャージ量
                                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 10)
                        End Select
                        _textSize = .MeasureString(text, _normalFont)
                        If col = TubingSizeColumns.記号 Then
                            ' Only this fixed refrigerant label in the upper 記号 cell differs from
                            ' the R410A header.
                            text = "冷媒 R32"
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 18)
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        ElseIf col = TubingSizeColumns.配管サイズ Then
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 20)
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        Else
                            .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)

                            If col = TubingSizeColumns.数量 Then
                                ' The total label follows the same rule as in the R410A table, so
                                ' both refrigerant tables show the same label.
                                If _renewalIncluded Then
                                    text = "リニューアル以外の合計"
                                Else
                                    text = _root.TextManager.GetFormattedText(51017, _
                                                                              1.ToString("00"), _
                                                                              _document.TubingSystems.Count.ToString("00"))       '系統数合計
                                End If
                                _textSize = .MeasureString(text, _normalFont)
                                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            End If
                        End If


                        If col < TubingSizeColumns.max Then
                            _currentX += ciList(col).Width
                            If col = TubingSizeColumns.数量 Then
                                .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                                .DrawLine(_linePen, _currentX, _currentY + _normalFontHeight + _normalFontTopSpace, _currentX, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                            Else
                                .DrawLine(_linePen, _currentX, _currentTableTopLine, _currentX, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                            End If
                        End If

                        'next
                        col += 1
                    Loop While col <= TubingSizeColumns.max
                    _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2

                    .DrawLine(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentY, _drawArea.Right, _currentY)

                    '表示
                    _currentX = _drawArea.Right - _drawArea.Width / 2
                    firstTube = False
                    Dim usedTubingSystems As New List(Of TubingSystem)

                    Dim tubeList As New List(Of FixedTube)
                    ' Rows come from _ulmR32.TubeList and are formatted exactly like the R410A
                    ' rows.
                    For Each tubeLine In _ulmR32.TubeList

                        tube = tubeLine.Value.LinkObject
                        firstRenewal = False
                        For tubeCount = 0 To If(firstRenewal, 1, 0)



                            'R32の場合
                            '記号作成
                            _textSize = .MeasureString(tube.Text, _normalFont)
                            .DrawString(tube.Text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                            text = tube.GasPipeSize.ToString("0.00") & dammy
                            text &= tube.LiquidPipeSize.ToString("0.00")
                            If tube.TubeType = TubeTypes._3Way Then
                                text &= dammy & tube.DischargePipeSize.ToString("0.00")
                            End If
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                            '数量
                            text = tubeLine.Value.LengthTotal.ToString("0.0")
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.数量).Right - _textSize.Width - _normalFontWidth, _currentY + _normalFontTopSpace)

                            '合計
                            text = tubeLine.Value.AddChargeTotalText
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.チャージ量).Right - _textSize.Width - _normalFontWidth, _currentY + _normalFontTopSpace)

                            _currentY += _normalFontHeight + _normalFontTopSpace
                            .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, _currentY, ciList(TubingSizeColumns.チャージ量).Right, _currentY)

                        Next
                    Next

                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Right, _currentTableTopLine, ciList(TubingSizeColumns.記号).Right, _currentY)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Right, _currentTableTopLine, ciList(TubingSizeColumns.配管サイズ).Right, _currentY)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.数量).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(TubingSizeColumns.数量).Right, _currentY)
                    defaultTopTableLine = _currentY
                    '表記
                    '冷媒追加、同時開栓弁加算
                    Dim freeHeight As Single
                    freeHeight = _normalFontHeight * 1.2F

                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 41)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + _normalFontTopSpace)

                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 42)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight + _normalFontTopSpace * 2)
                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 43)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight * 2)
                    text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 44)
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight * 3 + _normalFontTopSpace)


                    '冷媒追加
                    If _ulmR32.TotalAddCharge > 0 Then
                        ' The three charge figures come from _ulmR32, with the same dash rules as
                        ' the R410A block.
                        text = _ulmR32.TotalAddCharge.ToString("0.000")
                    Else
                        text = _noCountString
                    End If

                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                    _currentY = defaultTopTableLine + freeHeight * 2 - _textSize.Height / 2
                    '同時開栓弁
                    If _ulmR32.TotalOtherCharge <> 0 Then
                        text = _ulmR32.TotalOtherCharge.ToString("0.000")
                    Else
                        text = _noCountString
                    End If
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY)

                    _currentY = defaultTopTableLine + freeHeight * 3 + _normalFontTopSpace

                    text = _ulmR32.TotalCharge.ToString("0.000")
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY)

                    ' This bottom becomes the starting edge for the renewal table or the first
                    ' item list.
                    _currentTableUnderLine = defaultTopTableLine + freeHeight * 4

                    '枠線
                    .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Right, defaultTopTableLine, ciList(TubingSizeColumns.配管サイズ).Right, _currentTableUnderLine)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, defaultTopTableLine + freeHeight, ciList(TubingSizeColumns.チャージ量).Right, defaultTopTableLine + freeHeight)
                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, defaultTopTableLine + freeHeight * 3, ciList(TubingSizeColumns.チャージ量).Right, defaultTopTableLine + freeHeight * 3)

                    .DrawRectangle(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentTableTopLine, _drawArea.Width / 2, _currentTableUnderLine - _currentTableTopLine)
                End With
            End If
        End Sub

        ''' <summary>
        ''' Draws the renewal tube table below the last tube size table, using _ulm's renewal tube
        ''' list and renewal totals. The header and charge block follow the R410A table's layout.
        ''' Rows show a dash for the symbol and the entry's model name for the size. The total is
        ''' the sum of the two renewal charges rather than a separate figure.
        ''' </summary>
        Private Sub SetTubingListRenewal(e As PrintPageEventArgs)
            Dim text As String = ""
            Dim dammy As String = " × "
            Dim ci As ColumnInfo
            Dim defaultTopTableLine As Single

            Dim ciList As SortedList(Of TubingSizeColumns, ColumnInfo)
            Dim tubeLine As KeyValuePair(Of Integer, UnitListItem)

            With e.Graphics
                ' Starts one font height below whichever table last set _currentTableUnderLine:
                ' the R32 table, the R410A table, or the system list when neither was drawn.
                _currentY = _currentTableUnderLine + _normalFontHeight
                _currentTableTopLine = _currentY
                'サイズ計算
                ciList = New SortedList(Of TubingSizeColumns, ColumnInfo)

                ci = New ColumnInfo(_drawArea.Left + _drawArea.Width * 5 / 10, _drawArea.Width / 2 / 6)
                ciList.Add(TubingSizeColumns.記号, ci)

                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 2)
                ciList.Add(TubingSizeColumns.配管サイズ, ci)

                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 6)
                ciList.Add(TubingSizeColumns.数量, ci)

                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 2 / 6)
                ciList.Add(TubingSizeColumns.チャージ量, ci)

                _currentX = _drawArea.Left + _drawArea.Width * 5 / 10
                Dim col As TubingSizeColumns = TubingSizeColumns.記号
                Do
                    Select Case col
                        Case TubingSizeColumns.記号
                            ' Here the header texts for 記号 and 配管サイズ are fixed literals rather
                            ' than resource texts.
                            text = "リニューアル"
                        Case TubingSizeColumns.配管サイズ
                            text = "液管サイズ"
                        Case TubingSizeColumns.数量
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 9)
                        Case TubingSizeColumns.チャージ量
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 10)
                    End Select
                    _textSize = .MeasureString(text, _normalFont)
                    ' The 記号 cell shows two fixed literals, the lower one naming the R410A
                    ' refrigerant.
                    If col = TubingSizeColumns.記号 Then
                        text = "リニューアル"
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                        text = "冷媒 R410A"
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                    ElseIf col = TubingSizeColumns.配管サイズ Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                        text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 20)
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                    Else
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)

                        If col = TubingSizeColumns.数量 Then
                            If _renewalIncluded Then
                                text = "リニューアルの合計"
                            Else
                                text = _root.TextManager.GetFormattedText(51017, _
                                                                          1.ToString("00"), _
                                                                          _document.TubingSystems.Count.ToString("00"))       '系統数合計
                            End If
                            _textSize = .MeasureString(text, _normalFont)
                            .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                        End If

                    End If

                    If col < TubingSizeColumns.max Then
                        _currentX += ciList(col).Width
                        If col = TubingSizeColumns.数量 Then
                            ' This row divider starts at 配管サイズ, not 記号, so the two header rows of
                            ' 記号 form one cell holding both literals.
                            .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _drawArea.Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                            .DrawLine(_linePen, _currentX, _currentY + _normalFontHeight + _normalFontTopSpace, _currentX, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        Else
                            .DrawLine(_linePen, _currentX, _currentTableTopLine, _currentX, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                        End If
                    End If

                    'next
                    col += 1
                Loop While col <= TubingSizeColumns.max
                _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2

                .DrawLine(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentY, _drawArea.Right, _currentY)
                '表示
                _currentX = _drawArea.Right - _drawArea.Width / 2

                ' There is one row per entry of _ulm.TubeListRenewal. The symbol cell always shows
                ' "-", and the size cell shows the entry's ModelName.
                For Each tubeLine In _ulm.TubeListRenewal
                    Dim tube As FixedTube = tubeLine.Value.LinkObject

                    text = "-"
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                    text = tubeLine.Value.ModelName
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                    ' The length and charge texts use the same right alignment and formats as in
                    ' the refrigerant tables.
                    text = tubeLine.Value.LengthTotal.ToString("0.0")
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.数量).Right - _textSize.Width - _normalFontWidth, _currentY + _normalFontTopSpace)

                    '合計
                    text = tubeLine.Value.AddChargeTotalText
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.チャージ量).Right - _textSize.Width - _normalFontWidth, _currentY + _normalFontTopSpace)

                    _currentY += _normalFontHeight + _normalFontTopSpace
                    .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, _currentY, ciList(TubingSizeColumns.チャージ量).Right, _currentY)

                Next

                .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Right, _currentTableTopLine, ciList(TubingSizeColumns.記号).Right, _currentY)
                .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Right, _currentTableTopLine, ciList(TubingSizeColumns.配管サイズ).Right, _currentY)
                .DrawLine(_linePen, ciList(TubingSizeColumns.数量).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(TubingSizeColumns.数量).Right, _currentY)
                defaultTopTableLine = _currentY

                '表記
                '冷媒追加、同時開栓弁加算
                Dim freeHeight As Single
                freeHeight = _normalFontHeight * 1.2F

                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 41)
                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + _normalFontTopSpace)

                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 42)
                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight + _normalFontTopSpace * 2)
                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 43)
                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight * 2)
                text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 44)
                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.記号).Left + (ciList(TubingSizeColumns.記号).Width + ciList(TubingSizeColumns.配管サイズ).Width - _textSize.Width) / 2, _currentY + freeHeight * 3 + _normalFontTopSpace)

                '冷媒追加
                If _ulm.TotalAddChargeRenewal > 0 Then
                    ' TotalAddChargeRenewal is printed with three decimals only when it is
                    ' positive.
                    text = _ulm.TotalAddChargeRenewal.ToString("0.000")
                Else
                    text = _noCountString
                End If

                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY + _normalFontTopSpace)

                _currentY = defaultTopTableLine + freeHeight * 2 - _textSize.Height / 2
                '同時開栓弁
                If _ulm.TotalOtherChargeRenewal > 0 Then
                    ' Unlike in the refrigerant tables, the other charge here prints only when
                    ' positive; a zero or negative value gives _noCountString.
                    text = _ulm.TotalOtherChargeRenewal.ToString("0.000")
                Else
                    text = _noCountString
                End If
                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY)

                _currentY = defaultTopTableLine + freeHeight * 3 + _normalFontTopSpace

                ' The total is the sum of the two renewal charges, computed here, so an added
                ' charge of 1.2 and an other charge of 0.35 print as "1.550". A non-positive part
                ' still adds in, even though its own line shows a dash.
                text = (_ulm.TotalAddChargeRenewal + _ulm.TotalOtherChargeRenewal).ToString("0.000")
                _textSize = .MeasureString(text, _normalFont)
                .DrawString(text, _normalFont, Brushes.Black, ciList(TubingSizeColumns.配管サイズ).Right + (ciList(TubingSizeColumns.数量).Width + ciList(TubingSizeColumns.チャージ量).Width) / 2 - _textSize.Width / 2, _currentY)

                ' This bottom is the edge the first item list starts from on the first page.
                _currentTableUnderLine = defaultTopTableLine + freeHeight * 4

                '枠線
                .DrawLine(_linePen, ciList(TubingSizeColumns.配管サイズ).Right, defaultTopTableLine, ciList(TubingSizeColumns.配管サイズ).Right, _currentTableUnderLine)
                .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, defaultTopTableLine + freeHeight, ciList(TubingSizeColumns.チャージ量).Right, defaultTopTableLine + freeHeight)
                .DrawLine(_linePen, ciList(TubingSizeColumns.記号).Left, defaultTopTableLine + freeHeight * 3, ciList(TubingSizeColumns.チャージ量).Right, defaultTopTableLine + freeHeight * 3)
                .DrawRectangle(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentTableTopLine, _drawArea.Width / 2, _currentTableUnderLine - _currentTableTopLine)
            End With
        End Sub

        ''' <summary>
        ''' Draws the joint list in the right half from _jointListIndex onward, header first, and
        ''' returns True once every row is drawn. A row whose DivisionName matches the row above
        ''' prints the Ditto text instead.
        ''' </summary>
        Private Function SetJyointTypeList(e As PrintPageEventArgs) As Boolean
            Dim text As String = ""
            Dim ci As ColumnInfo
            Dim oldTypeName As String
            Dim ciList As SortedList(Of JointTypeColumns, ColumnInfo)
            Dim unitListItem As UnitListItem
            Dim vcount As Integer
            With e.Graphics
                '枠
                _currentY = _currentTableUnderLine + _normalFontHeight
                _currentX = _drawArea.Right - _drawArea.Width / 2
                _currentTableTopLine = _currentY

                'サイズ計算
                ciList = New SortedList(Of JointTypeColumns, ColumnInfo)
                ' Three equal columns, each 1/6 of the width, fill the right half; with a width of
                ' 1100 each is about 183.3.
                ci = New ColumnInfo(_drawArea.Left + _drawArea.Width * 5 / 10, _drawArea.Width / 6)
                ciList.Add(JointTypeColumns.継手類種類, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 6)
                ciList.Add(JointTypeColumns.品番, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 6)
                ciList.Add(JointTypeColumns.数量, ci)

                Dim col As JointTypeColumns = JointTypeColumns.継手類種類
                Do
                    Select Case col
                        Case JointTypeColumns.継手類種類
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 13)
                        Case JointTypeColumns.品番
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 15)
                        Case JointTypeColumns.数量
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 16)
                    End Select
                    _textSize = .MeasureString(text, _normalFont)
                    ' The 継手類種類 and 品番 headers are centred vertically across both header rows. 数量
                    ' has resource text 16 in the lower row and the formatted system-count text in
                    ' the upper row.
                    If col = JointTypeColumns.継手類種類 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                    ElseIf col = JointTypeColumns.品番 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                    ElseIf col = JointTypeColumns.数量 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        text = _root.TextManager.GetFormattedText(51017, _
                                                                  1.ToString("00"), _
                                                                  _document.TubingSystems.Count.ToString("00"))       '系統数合計
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    End If


                    'next
                    col += 1
                Loop While col <= JointTypeColumns.max
                _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
                ' The header is two rows tall, and the line under it spans the right half.
                .DrawLine(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentY, _drawArea.Right, _currentY)
                'データ
                oldTypeName = ""

                ' Resumes from the saved index, the same way as the unit list. A row that would
                ' pass the page bottom stops the loop, and the list continues on the next page.
                For _jointListIndex = _jointListIndex To _ulm.JointList.Count - 1
                    ' Rows are read by position through Values, in the list's own order, so the
                    ' saved index counts rows in that order.
                    unitListItem = _ulm.JointList.Values(_jointListIndex)
                    ' A row needs one font height plus padding. The test comes before any drawing,
                    ' so every row that is drawn ends at or above the bottom of the draw area.
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then
                        Exit For
                    End If

                    'ラインチェック
                    .DrawLine(_linePen, ciList(JointTypeColumns.継手類種類).Left, _currentY, ciList(JointTypeColumns.数量).Right, _currentY)
                    'タイプ
                    text = unitListItem.DivisionName
                    ' The Ditto text replaces a repeated DivisionName. oldTypeName starts empty on
                    ' each call, so the first row on a page shows the full name.
                    If text = oldTypeName Then
                        text = _root.TextManager.GetText(TextResourceKeys.Ditto)
                    Else
                        oldTypeName = unitListItem.DivisionName
                    End If
                    .DrawString(text, _normalFont, Brushes.Black, ciList(JointTypeColumns.継手類種類).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '品番
                    text = unitListItem.ModelName
                    .DrawString(text, _normalFont, Brushes.Black, ciList(JointTypeColumns.品番).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '数量
                    If unitListItem.CountTotal > 0 Then
                        ' The count prints only when positive; a zero count leaves the cell blank.
                        vcount = unitListItem.CountTotal
                        text = vcount.ToString("0")
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(JointTypeColumns.数量).Center + _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)
                    End If

                    _currentY += _normalFontHeight + _normalFontTopSpace

                Next

                ' The table bottom is the last drawn row, whether the list finished or stopped
                ' early. The frame and the next list therefore fit around what was actually drawn.
                _currentTableUnderLine = _currentY
                .DrawRectangle(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentTableTopLine, _drawArea.Width / 2, _currentTableUnderLine - _currentTableTopLine)

                ' Only the 数量 column gets a line under its upper header row; the other two headers
                ' span both rows.
                .DrawLine(_linePen, ciList(JointTypeColumns.数量).Left, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(JointTypeColumns.数量).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace)
                .DrawLine(_linePen, ciList(JointTypeColumns.継手類種類).Right, _currentTableTopLine, ciList(JointTypeColumns.継手類種類).Right, _currentTableUnderLine)
                .DrawLine(_linePen, ciList(JointTypeColumns.品番).Right, _currentTableTopLine, ciList(JointTypeColumns.品番).Right, _currentTableUnderLine)

                ' True only when every joint row has been drawn. An early exit leaves the index at
                ' the first row that did not fit.
                Return _jointListIndex > _ulm.JointList.Count - 1
            End With

        End Function

        ''' <summary>
        ''' Draws the unit list the same way as the joint list, from _unitListIndex, with its type
        ''' header taken from resource text 14. Unlike in the joint list, every row prints its
        ''' count, zero included.
        ''' </summary>
        Private Function SetTypeList(e As PrintPageEventArgs) As Boolean
            Dim text As String = ""
            Dim ci As ColumnInfo
            Dim oldTypeName As String
            Dim ciList As SortedList(Of TypeColumns, ColumnInfo)
            Dim unitListItem As UnitListItem
            With e.Graphics
                '枠
                _currentY = _currentTableUnderLine + _normalFontHeight
                _currentX = _drawArea.Right - _drawArea.Width / 2
                _currentTableTopLine = _currentY

                'サイズ計算
                ciList = New SortedList(Of TypeColumns, ColumnInfo)
                ci = New ColumnInfo(_drawArea.Left + _drawArea.Width * 5 / 10, _drawArea.Width / 6)
                ciList.Add(TypeColumns.タイプ, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 6)
                ciList.Add(TypeColumns.品番, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 6)
                ciList.Add(TypeColumns.数量, ci)

                Dim col As TypeColumns = TypeColumns.タイプ
                Do
                    Select Case col
                        Case TypeColumns.タイプ
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 14)
                        Case TypeColumns.品番
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 15)
                        Case TypeColumns.数量
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 16)
                    End Select
                    _textSize = .MeasureString(text, _normalFont)
                    If col = TypeColumns.タイプ Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                    ElseIf col = TypeColumns.品番 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                    ElseIf col = TypeColumns.数量 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        text = _root.TextManager.GetFormattedText(51017, _
                                                                  1.ToString("00"), _
                                                                  _document.TubingSystems.Count.ToString("00"))       '系統数合計
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    End If


                    'next
                    col += 1
                Loop While col <= TypeColumns.max
                _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
                .DrawLine(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentY, _drawArea.Right, _currentY)
                'データ
                oldTypeName = ""

                ' The loop variable is the field itself. After a full run it ends at Count, past
                ' the last index. After Exit For it stays on the row that did not fit, and the
                ' next page draws that row first.
                For _unitListIndex = _unitListIndex To _ulm.UnitList.Count - 1
                    unitListItem = _ulm.UnitList.Values(_unitListIndex)
                    'タイトル行分空ける
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then
                        Exit For
                    End If
                    'ラインチェック
                    .DrawLine(_linePen, ciList(TypeColumns.タイプ).Left, _currentY, ciList(TypeColumns.数量).Right, _currentY)
                    'タイプ
                    text = unitListItem.DivisionName
                    ' Names are compared only against the row above within this page and this
                    ' list.
                    If text = oldTypeName Then
                        text = _root.TextManager.GetText(TextResourceKeys.Ditto)
                    Else
                        oldTypeName = unitListItem.DivisionName
                    End If
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TypeColumns.タイプ).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '品番
                    text = unitListItem.ModelName
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TypeColumns.品番).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '数量
                    Dim vcount As Integer = unitListItem.CountTotal
                    ' Unlike in the joint list, the count is printed even when it is zero.
                    text = vcount.ToString("0")
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(TypeColumns.数量).Center + _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)

                    _currentY += _normalFontHeight + _normalFontTopSpace

                Next

                ' The frame and dividers are drawn after the rows, so they span exactly the rows
                ' placed on this page.
                _currentTableUnderLine = _currentY
                .DrawRectangle(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentTableTopLine, _drawArea.Width / 2, _currentTableUnderLine - _currentTableTopLine)

                .DrawLine(_linePen, ciList(TypeColumns.数量).Left, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(TypeColumns.数量).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace)
                .DrawLine(_linePen, ciList(TypeColumns.タイプ).Right, _currentTableTopLine, ciList(TypeColumns.タイプ).Right, _currentTableUnderLine)
                .DrawLine(_linePen, ciList(TypeColumns.品番).Right, _currentTableTopLine, ciList(TypeColumns.品番).Right, _currentTableUnderLine)

                ' True only when every unit row is drawn. Otherwise the handler ends the page and
                ' the controller list waits for a following page.
                Return _unitListIndex > _ulm.UnitList.Count - 1
            End With

        End Function

        ''' <summary>
        ''' Draws the controller list, the last of the three, in two columns. The type column is two
        ''' sixths of the width and the count column one sixth, together filling the right half.
        ''' Paging, the Ditto rule and the always-printed count work as in the unit list.
        ''' </summary>
        Private Function SetControllerList(e As PrintPageEventArgs) As Boolean
            Dim text As String = ""
            Dim ci As ColumnInfo
            Dim oldTypeName As String
            Dim ciList As SortedList(Of ControllerColumns, ColumnInfo)
            Dim unitListItem As UnitListItem
            With e.Graphics
                '枠
                _currentY = _currentTableUnderLine + _normalFontHeight
                _currentX = _drawArea.Right - _drawArea.Width / 2
                _currentTableTopLine = _currentY

                'サイズ計算
                ciList = New SortedList(Of ControllerColumns, ColumnInfo)
                ' With a width of 1100 the type column is about 366.7 wide and the count column
                ' about 183.3.
                ci = New ColumnInfo(_drawArea.Left + _drawArea.Width * 5 / 10, _drawArea.Width / 6 * 2)
                ciList.Add(ControllerColumns.タイプ, ci)
                ci = New ColumnInfo(ci.Left + ci.Width, _drawArea.Width / 6)
                ciList.Add(ControllerColumns.数量, ci)

                Dim col As ControllerColumns = ControllerColumns.タイプ
                Do
                    Select Case col
                        Case ControllerColumns.タイプ
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 29)
                        Case ControllerColumns.数量
                            text = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図集計表, TestResourceOffsetKeys.Base, 16)
                    End Select
                    _textSize = .MeasureString(text, _normalFont)
                    ' The type header is centred vertically across both header rows. The count
                    ' column puts resource text 16 below and the formatted system-count text
                    ' above.
                    If col = ControllerColumns.タイプ Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                    ElseIf col = ControllerColumns.数量 Then
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        text = _root.TextManager.GetFormattedText(51017, _
                                                                  1.ToString("00"), _
                                                                  _document.TubingSystems.Count.ToString("00"))       '系統数合計
                        _textSize = .MeasureString(text, _normalFont)
                        .DrawString(text, _normalFont, Brushes.Black, ciList(col).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                    End If


                    'next
                    col += 1
                Loop While col <= ControllerColumns.max
                _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
                .DrawLine(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentY, _drawArea.Right, _currentY)
                'データ
                oldTypeName = ""

                ' Like the joint list, a row that would pass the page bottom stops the loop, and
                ' the remaining controllers continue on the next page.
                For _controllerListIndex = _controllerListIndex To _ulm.ControllerList.Count - 1
                    unitListItem = _ulm.ControllerList.Values(_controllerListIndex)
                    If _currentY + _normalFontHeight + _normalFontTopSpace > _drawArea.Bottom Then
                        Exit For
                    End If

                    'ラインチェック
                    .DrawLine(_linePen, ciList(ControllerColumns.タイプ).Left, _currentY, ciList(ControllerColumns.数量).Right, _currentY)
                    'タイプ
                    text = unitListItem.DivisionName
                    If text = oldTypeName Then
                        text = _root.TextManager.GetText(TextResourceKeys.Ditto)
                    Else
                        oldTypeName = unitListItem.DivisionName
                    End If
                    .DrawString(text, _normalFont, Brushes.Black, ciList(ControllerColumns.タイプ).Left + _normalFontWidth, _currentY + _normalFontTopSpace)
                    '数量
                    Dim vcount As Integer = unitListItem.CountTotal
                    text = vcount.ToString("0")
                    _textSize = .MeasureString(text, _normalFont)
                    .DrawString(text, _normalFont, Brushes.Black, ciList(ControllerColumns.数量).Center + _normalFontWidth - _textSize.Width, _currentY + _normalFontTopSpace)

                    _currentY += _normalFontHeight + _normalFontTopSpace

                Next

                _currentTableUnderLine = _currentY
                .DrawRectangle(_linePen, _drawArea.Right - _drawArea.Width / 2, _currentTableTopLine, _drawArea.Width / 2, _currentTableUnderLine - _currentTableTopLine)

                ' Only the count column has a line under its upper header row; the type header
                ' spans both rows.
                .DrawLine(_linePen, ciList(ControllerColumns.数量).Left, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace, ciList(ControllerColumns.数量).Right, _currentTableTopLine + _normalFontHeight + _normalFontTopSpace)
                .DrawLine(_linePen, ciList(ControllerColumns.タイプ).Right, _currentTableTopLine, ciList(ControllerColumns.タイプ).Right, _currentTableUnderLine)
                ' True once every controller row is drawn, which lets the handler finish the print
                ' run.
                Return _controllerListIndex > _ulm.ControllerList.Count - 1
            End With

        End Function

        Public Function ConvertFormat(ByVal formatString As String) As String
            Return formatString
        End Function

        ''' <summary>
        ''' Column keys for the information row. The SortedList of ColumnInfo and the header loop
        ''' both run in this declaration order.
        ''' </summary>
        Private Enum TitleColumns
            物件名称
            物件名称_名称
            周波数
            ''' <summary>
            ''' max aliases the last member, so loops ending in "Loop While col &lt;= max" visit
            ''' every column. A column added after it needs max moved as well.
            ''' </summary>
            max = 周波数
        End Enum
        ''' <summary>
        ''' Column keys of the system list. The divider loop in SetSystemList uses the values 1 to 3
        ''' directly, so reordering these members moves its lines.
        ''' </summary>
        Private Enum SystemNameColumns
            記号
            系統名称
            室外機台数
            室内機台数
            室内外容量比
            max = 室内外容量比
        End Enum

        ''' <summary>
        ''' Shared by the R410A, R32 and renewal tables, which all build their column layout from
        ''' these four keys.
        ''' </summary>
        Private Enum TubingSizeColumns
            記号
            配管サイズ
            数量
            チャージ量
            max = チャージ量
        End Enum

        ''' <summary>
        ''' Joint list columns; max is also the last column drawn by the header loop.
        ''' </summary>
        Private Enum JointTypeColumns
            継手類種類
            品番
            数量
            max = 数量
        End Enum

        ''' <summary>
        ''' Unit list columns, laid out the same way as the joint list's.
        ''' </summary>
        Private Enum TypeColumns
            タイプ
            品番
            数量
            max = 数量
        End Enum
        ''' <summary>
        ''' Controller list columns; max equals 数量, so the header loop draws two columns.
        ''' </summary>
        Private Enum ControllerColumns
            タイプ
            数量
            max = 数量
        End Enum
    End Class

End Namespace
