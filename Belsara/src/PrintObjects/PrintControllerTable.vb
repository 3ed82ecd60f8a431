' Prints a landscape construction-plan table for each controller in the active document, working
' through the groups in a fixed order: system controllers, then multi controllers of the multi
' type, then those of the ON/OFF type, then intelligent controllers, then communication adapters.
' The PrintPage handler hands each controller to one of four table routines. Each routine draws a
' title block, a two-row column header and one detail row per address until the page bottom is
' reached. Progress is kept in fields between PrintPage calls: the last finished group, a
' per-group index and the address index where an overflowing table resumes. This lets the handler
' return after every page and pick up exactly where it stopped. The group key, most indexes and
' the printed count are cleared only by Reset, so Reset has to run before a new pass can start
' from the first controller again.
Namespace PrintObjects
''' <summary>
''' Page layout state is kept in fields rather than locals because the event handler computes the
''' row height, font metrics and draw area once per page, and the table routines read those values
''' and update the cursor and table edges.
''' </summary>
Friend Class PrintControllerTable
		Inherits PrintDocumentBase

#Region "定数"

		''' <summary>
		''' ページ単位で印刷している項目のキー
		''' </summary>
		''' <remarks>その時点まで印刷が完了しているモノを示す<br/>
		''' 印刷中の項目は未完了として扱う</remarks>
		Private Enum PrintBlockKeys
			''' <summary>
			''' The page handler compares _lastPrintBlockKey with these members using less-than, so
			''' it depends on this order: None is 0 and 通信アダプタ is 5, matching the print order of the
			''' groups. Inserting a member elsewhere would change which groups are skipped when
			''' printing resumes on a later page.
			''' </summary>
			None = 0
			システムコントローラ
			マルチコントローラ
			''' <summary>
			''' ONOFF集中コントローラ is a stage of its own, even though its controllers live in the same
			''' MultiControllers collection as the マルチコントローラ stage.
			''' </summary>
			ONOFF集中コントローラ
			インテリジェントコントローラ
			通信アダプタ
		End Enum

		''' <summary>
		''' システムコントローラの列構成
		''' </summary>
		''' <remarks></remarks>
		Private Enum SystemColumns
			''' <summary>
			''' min and 系統名 both have the value 1 and 左余白 is 0, so loops from 系統名 to max visit only
			''' the data columns. 右余白 follows 室内ユニット系統_室内 with the value 9, so those loops never
			''' reach it.
			''' </summary>
			min = 1
			左余白 = 0
			系統名 = 1
			室内機機番
			室名称
			品番
			ゾーン
			グループ
			集中制御アドレス
			室内ユニット系統_室内
			右余白
			''' <summary>
			''' max equals 室内ユニット系統_室内 (8), the last data column. A new data column has to go before
			''' 右余白, and max has to be raised to match, or the header and row loops will not draw
			''' it.
			''' </summary>
			max = 8
		End Enum

		''' <summary>
		''' マルチコントローラの列構成
		''' </summary>
		''' <remarks></remarks>
		Private Enum MultiColumns
			''' <summary>
			''' Numbered like SystemColumns: 左余白 is 0, 系統名 is 1 through 室内ユニット系統_室内 at 9, and 右余白 is
			''' 10. The communication adapter table reuses this layout and enum.
			''' </summary>
			min = 1
			左余白 = 0
			系統名 = 1
			室内機機番
			室名称
			品番
			ゾーン
			設定スイッチ
			ボタン番号
			集中制御アドレス
			室内ユニット系統_室内
			右余白
			''' <summary>
			''' max is 室内ユニット系統_室内 (9), so the loops stop before the right margin.
			''' </summary>
			max = 9
		End Enum

		''' <summary>
		''' インテリジェントコントローラの列構成
		''' </summary>
		''' <remarks></remarks>
		Private Enum IntelligentColumns
			''' <summary>
			''' Values run from 左余白 at 0 and 系統名 at 1 up to アダプタアドレス at 12, with 右余白 at 13. As in
			''' the other layouts, max (12) stops at the last data column.
			''' </summary>
			min = 1
			左余白 = 0
			系統名 = 1
			室内機機番
			室名称
			品番
			ゾーン
			リンク配線
			ユニット名
			集中制御アドレス
			テナント
			按分
			室内ユニット系統_室内
			アダプタアドレス
			右余白
			max = 12
		End Enum

#End Region

#Region "メンバー"

		''' <summary>
		''' 印刷領域
		''' </summary>
		''' <remarks></remarks>
		Private _drawArea As System.Drawing.RectangleF

		''' <summary>
		''' 印刷中の文字列用に確保
		''' </summary>
		''' <remarks></remarks>
		Private _textSize As System.Drawing.SizeF

		''' <summary>
		''' 次に印刷する位置
		''' </summary>
		''' <remarks></remarks>
		Private _currentY As Single

		''' <summary>
		''' 次に印刷する位置
		''' </summary>
		''' <remarks></remarks>
		Private _currentX As Single

		''' <summary>
		''' 標準文字の幅
		''' </summary>
		''' <remarks></remarks>
		Private _normalFontWidth As Single

		''' <summary>
		''' 標準文字の高さ
		''' </summary>
		''' <remarks></remarks>
		Private _normalFontHeight As Single

		''' <summary>
		''' 標準文字の上側スペース
		''' </summary>
		''' <remarks></remarks>
		Private _normalFontTopSpace As Single

		''' <summary>
		''' 現在の表の上端位置
		''' </summary>
		''' <remarks></remarks>
		Private _currentTableTopLine As Single

		''' <summary>
		''' 現在の表の下端位置
		''' </summary>
		''' <remarks></remarks>
		Private _currentTableUnderLine As Single

		''' <summary>
		''' １行の高さ
		''' </summary>
		''' <remarks></remarks>
		Private _rowHeight As Single = 0

		''' <summary>
		''' 文字の上側スペース
		''' </summary>
		''' <remarks></remarks>
		Private _textTopSpace As Single = 0

		''' <summary>
		''' 文字の下側スペース
		''' </summary>
		''' <remarks></remarks>
		Private _textBottomSpace As Single = 0

		''' <summary>
		''' 最後に印刷を完了した項目
		''' </summary>
		''' <remarks>印刷の再開位置の特定に使用<br/>
		''' その時点までは印刷が完了しているモノとして扱う</remarks>
		Private _lastPrintBlockKey As PrintBlockKeys = PrintBlockKeys.None

		''' <summary>
		''' コントローラ毎のアドレスは場所による分割ができないため
		''' アドレス点数が用紙に収まらない場合の記録位置
		''' </summary>
		''' <remarks></remarks>
		Private _lastAddressIndex As Integer = 0

		''' <summary>
		''' システムコントローラの印刷状況
		''' </summary>
		''' <remarks></remarks>
		Private _systemControllerIndex As Integer = 0

		''' <summary>
		''' マルチコントローラの印刷状況
		''' </summary>
		''' <remarks></remarks>
		Private _multiControllerIndex As Integer = 0

		''' <summary>
		''' インテリジェントコントローラの印刷状況
		''' </summary>
		''' <remarks></remarks>
		Private _intelligentControllerIndex As Integer = 0

		''' <summary>
		''' 通信アダプタの印刷状況
		''' </summary>
		''' <remarks></remarks>
		Private _communicationAdapterIndex As Integer = 0

		''' <summary>
		''' これまで印刷したコントローラの数
		''' </summary>
		''' <remarks></remarks>
		Private _printedControllerCount As Integer = 0

		''' <summary>
		''' 使用済みの書類名称
		''' </summary>
		''' <remarks></remarks>
		Private _documentNames As System.Collections.Generic.SortedList(Of Integer, String) = Nothing

#End Region

#Region "コンストラクタ"

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="root">オブジェクトの所有者</param>
		''' <remarks></remarks>
		Public Sub New(ByVal root As Root)
			' The base class receives the root and a text from the construction-plan resource
			' group. The table routines read the same group with offsets to get the page title and
			' column headings.
			MyBase.New(root, root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書))
			_documentNames = New System.Collections.Generic.SortedList(Of Integer, String)
			' Pages default to landscape. Every column width is a fraction of the draw area width,
			' so the orientation directly decides how wide each column becomes.
			_pd.DefaultPageSettings.Landscape = True
		End Sub

#End Region

#Region "IPrintableオーバーライド"

		''' <summary>
		''' 印刷状態をリセットする
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Reset()
			' Clears every progress field so the next PrintPage sequence starts at the first
			' system controller and its first address. Without this, a second print or preview
			' would skip every finished group and end with a page on which nothing is drawn.
			MyBase.Reset()
			_lastPrintBlockKey = PrintBlockKeys.None
			_systemControllerIndex = 0
			_multiControllerIndex = 0
			_intelligentControllerIndex = 0
			_communicationAdapterIndex = 0
			_printedControllerCount = 0
			_lastAddressIndex = 0
		End Sub

#End Region

#Region "Printイベントハンドラ"

		''' <summary>
		''' 印刷が必要なページがある場合に実行される
		''' </summary>
		''' <param name="sender"></param>
		''' <param name="e"></param>
		''' <remarks></remarks>
		Protected Overrides Sub PrintPageEventHandler( _
		 ByVal sender As Object, _
		 ByVal e As System.Drawing.Printing.PrintPageEventArgs)

			' The total is recomputed on each page. It counts MultiControllers once, which covers
			' both the multi and the ON/OFF passes over that collection. After each controller the
			' handler compares this total with _printedControllerCount to decide whether another
			' page is needed.
			Dim controllerTotalCount As Integer = _root.ActiveDocument.SystemControllers.Count

			controllerTotalCount += _root.ActiveDocument.MultiControllers.Count
			controllerTotalCount += _root.ActiveDocument.IntelligentControllers.Count
			controllerTotalCount += _root.ActiveDocument.ComunicationAdapters.Count

			'印刷領域の設定
			_drawArea = Me.GetDrawArea(e)

			'ページ数をカウント
			_pageNumber += 1

			'文字の高さを取得(システムコントローラ以外で使用)
			_textSize = e.Graphics.MeasureString("M", _normalFont)
			' The measured size of a single "M" in the normal font sets all vertical spacing for
			' rows and the left indent of left-aligned detail text.
			_normalFontWidth = _textSize.Width
			_normalFontHeight = _textSize.Height
			_normalFontTopSpace = _textSize.Height * 0.15F

			' With a font height of 20, the top and bottom spaces are 4 each, so _rowHeight
			' becomes 28 and the two-row header is 56 high. The title block's line spacing is 15%
			' of the height, which is 3.
			_textTopSpace = _normalFontHeight * 0.2F
			_textBottomSpace = _normalFontHeight * 0.2F

			_rowHeight = _normalFontHeight + _textTopSpace + _textBottomSpace

			'システムコントローラ
			If _lastPrintBlockKey < PrintBlockKeys.システムコントローラ Then
				' The field itself is the loop counter, so the loop resumes where the previous
				' page stopped. When Return leaves the loop, the field still points either at the
				' controller that overflowed or at the next controller to print.
				For _systemControllerIndex = _systemControllerIndex To _root.ActiveDocument.SystemControllers.Count - 1
					'システムコントローラの印刷処理
					Dim sc As Belsara.DocumentObjects.SystemController = _root.ActiveDocument.SystemControllers.ItemAt(_systemControllerIndex)
					' Each controller is drawn from the top of a fresh page. HasMorePages is False
					' on entry to every PrintPage event, and the routine sets it only when the
					' address rows overflow the page.
					Me.SetSystemController(e, sc)
					' False here means every remaining address of this controller fit on this
					' page, so the controller counts as finished.
					If e.HasMorePages = False Then
						_printedControllerCount += 1
						_lastAddressIndex = 0	'組み合わせたコントローラ側で使用
						' Advancing the index here, before the Return below, makes the next page
						' start with the following controller. The loop's own Next increment never
						' runs when Return exits the loop.
						_systemControllerIndex += 1
					End If
					' Any unprinted controller, in this group or a later one, forces another page,
					' so each controller ends its own page however short it is. Example: with two
					' system controllers and one intelligent controller, the count after the
					' second system controller is 2 of 3, and a new page is requested.
					If _printedControllerCount < controllerTotalCount Then
						e.HasMorePages = True
					End If
					If e.HasMorePages = True Then
						' The group key still marks this group as unfinished, so the next page
						' enters this loop again at the stored index.
						Return
					End If
				Next
				' Reached only when the loop ran out without returning. That happens when the
				' group is empty, when its index is already past the end, or when the document's
				' last controller has just been printed.
				_lastPrintBlockKey = PrintBlockKeys.システムコントローラ
			End If

			'マルチコントローラ
			If _lastPrintBlockKey < PrintBlockKeys.マルチコントローラ Then
				' The first pass over MultiControllers prints only the multi type. ON/OFF entries
				' are skipped without using a page, and the second pass below picks them up.
				For _multiControllerIndex = _multiControllerIndex To _root.ActiveDocument.MultiControllers.Count - 1
					'マルチコントローラの印刷処理
					Dim mc As Belsara.DocumentObjects.MultiController = _root.ActiveDocument.MultiControllers.ItemAt(_multiControllerIndex)
					' Skipped entries neither draw anything nor change the printed count, so
					' several can be passed over within one PrintPage call.
					If mc.Type = DocumentObjects.MultiControllerKeys.MultiController Then
						Me.SetMultiController(e, mc)
						If e.HasMorePages = False Then
							_printedControllerCount += 1
							_lastAddressIndex = 0	'組み合わせたコントローラ側で使用
							_multiControllerIndex += 1
						End If
						If _printedControllerCount < controllerTotalCount Then
							e.HasMorePages = True
						End If
						If e.HasMorePages = True Then
							Return
						End If
					End If
				Next
				_lastPrintBlockKey = PrintBlockKeys.マルチコントローラ
				' The shared index is rewound so the ON/OFF pass scans the collection from the
				' start. Example: for entries [multi, ON/OFF, multi], the first pass prints
				' indexes 0 and 2 on two pages, and the second pass prints index 1 on a third.
				_multiControllerIndex = 0
			End If

			If _lastPrintBlockKey < PrintBlockKeys.ONOFF集中コントローラ Then
				' The second pass over the same collection prints only ON/OFF entries, using the
				' same page and resume logic as the multi pass.
				For _multiControllerIndex = _multiControllerIndex To _root.ActiveDocument.MultiControllers.Count - 1
					'マルチコントローラの印刷処理
					Dim mc As Belsara.DocumentObjects.MultiController = _root.ActiveDocument.MultiControllers.ItemAt(_multiControllerIndex)
					' Only ON/OFF entries are printed here. Multi entries were already counted in
					' the first pass and are skipped.
					If mc.Type = DocumentObjects.MultiControllerKeys.ONOFFController Then
						Me.SetMultiController(e, mc)
						If e.HasMorePages = False Then
							_printedControllerCount += 1
							_lastAddressIndex = 0	'組み合わせたコントローラ側で使用
							_multiControllerIndex += 1
						End If
						If _printedControllerCount < controllerTotalCount Then
							e.HasMorePages = True
						End If
						If e.HasMorePages = True Then
							Return
						End If
					End If
				Next
				' All ON/OFF entries are done. _multiControllerIndex keeps its final value, and
				' Reset clears it before the next print pass.
				_lastPrintBlockKey = PrintBlockKeys.ONOFF集中コントローラ
			End If

			'インテリジェントコントローラ
			If _lastPrintBlockKey < PrintBlockKeys.インテリジェントコントローラ Then
				' Intelligent controllers follow the same one-controller-per-page rule, with their
				' own resume index.
				For _intelligentControllerIndex = _intelligentControllerIndex To _root.ActiveDocument.IntelligentControllers.Count - 1
					'インテリジェントコントローラの印刷処理
					Dim ic As Belsara.DocumentObjects.IntelligentController = _root.ActiveDocument.IntelligentControllers.ItemAt(_intelligentControllerIndex)
					Me.SetIntelligentController(e, ic)
					If e.HasMorePages = False Then
						_printedControllerCount += 1
						_lastAddressIndex = 0	'組み合わせたコントローラ側で使用
						_intelligentControllerIndex += 1
					End If
					If _printedControllerCount < controllerTotalCount Then
						e.HasMorePages = True
					End If
					If e.HasMorePages = True Then
						Return
					End If
				Next
				_lastPrintBlockKey = PrintBlockKeys.インテリジェントコントローラ
			End If

			'通信アダプタ
			If _lastPrintBlockKey < PrintBlockKeys.通信アダプタ Then
				' Communication adapters are the last group. When the document's last controller
				' is an adapter, finishing it makes the count equal the total, so the loop falls
				' through to the end of the job.
				For _communicationAdapterIndex = _communicationAdapterIndex To _root.ActiveDocument.ComunicationAdapters.Count - 1
					'通信アダプタの印刷処理
					Dim ic As Belsara.DocumentObjects.ComunicationAdapter = _root.ActiveDocument.ComunicationAdapters.ItemAt(_communicationAdapterIndex)
					Me.SetCommunicationAdapter(e, ic)
					If e.HasMorePages = False Then
						_printedControllerCount += 1
						_lastAddressIndex = 0	'組み合わせたコントローラ側で使用
						_communicationAdapterIndex += 1
					End If
					If _printedControllerCount < controllerTotalCount Then
						e.HasMorePages = True
					End If
					If e.HasMorePages = True Then
						Return
					End If
				Next
				_lastPrintBlockKey = PrintBlockKeys.通信アダプタ
			End If

			'全ての項目の印刷が完了
			e.HasMorePages = False

			' After the final page of a preview, the inherited page-count refresh runs, so the
			' page count is updated once the whole job has been laid out.
			If _outputMode = OutputModes.Preview Then
				Me.PerformPageCountRefresh()
			End If
		End Sub

#End Region

#Region "表の作成・印刷"

		''' <summary>
		''' システムコントローラの印刷処理
		''' </summary>
		''' <param name="sc">印刷するシステムコントローラ</param>
		''' <remarks></remarks>
		Private Sub SetSystemController(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal sc As Belsara.DocumentObjects.SystemController)
			' Draws one page for a system controller: a title block, a two-row header, then
			' address rows starting at _lastAddressIndex. When the rows overflow, it leaves
			' HasMorePages True and _lastAddressIndex on the first address not drawn; otherwise it
			' does not touch HasMorePages. Each continuation page redraws the whole title block
			' and header before resuming the rows.
			Dim value As String = ""

			Dim g As System.Drawing.Graphics = e.Graphics

			'使用する列情報の定義
			Dim printColumns As New System.Collections.Generic.SortedList(Of SystemColumns, ColumnInfo)
			Dim c As ColumnInfo '印刷する列情報の作成用
			' Widths are thirtieths of the draw area and add up to 30/30 (5+4+3+3+3+1+2+2+2+5).
			' Each column starts at the previous column's Right. With a width of 1050, the left
			' margin spans 0 to 175 from the area's left edge, and 系統名 spans 175 to 315.
			c = New ColumnInfo(_drawArea.Left, _drawArea.Width * 5 / 30)	'左余白
			printColumns.Add(SystemColumns.左余白, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 4 / 30)	'系統名
			printColumns.Add(SystemColumns.系統名, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室内機機番
			printColumns.Add(SystemColumns.室内機機番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室名称
			printColumns.Add(SystemColumns.室名称, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'品番
			printColumns.Add(SystemColumns.品番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 1 / 30)	'ゾーン
			printColumns.Add(SystemColumns.ゾーン, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'グループ
			printColumns.Add(SystemColumns.グループ, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'集中制御アドレス
			printColumns.Add(SystemColumns.集中制御アドレス, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'室内ユニット系統_室内
			printColumns.Add(SystemColumns.室内ユニット系統_室内, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 5 / 30)	'右余白
			printColumns.Add(SystemColumns.右余白, c)

#Region "ヘッダー部の文字を追加"

			'印刷開始位置を設定
			_currentTableTopLine = _drawArea.Top
			' Header text starts at the top of the draw area. _currentTableTopLine is moved again
			' once the title block is done.
			_currentY = _currentTableTopLine

			'タイトル
			value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 31)
			_textSize = g.MeasureString(value, _titleFont)
			' Centers the title. With an area 1050 wide and a title 300 wide, X is Left + 525 -
			' 150 = Left + 375.
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _textSize.Width / 2
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			' Each title-block line moves Y down by its measured height plus 15% of the normal
			' font height as spacing.
			_currentY += _textSize.Height + _normalFontTopSpace

			'提出案件とページ数
			value = _root.TextManager.GetFormattedText( _
			 50604, _
			 _root.ActiveDocument.Properties.SubjectName, _
			 "C - " + _pageNumber.ToString())
			' The subject line carries the label "C - n", built from the page counter that rises
			' once per PrintPage. A controller spanning two pages therefore shows two consecutive
			' numbers.
			_textSize = g.MeasureString(value, _normalFont)
			_currentX = _drawArea.Left + (_drawArea.Width - _textSize.Width) / 2
			g.DrawString(value, _normalFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'左余白の右端に現在地を移動
			_currentX = printColumns(SystemColumns.左余白).Right
			'コントローラ名
			value = _root.TextManager.GetFormattedText( _
			 50601, _
			 sc.Number.ToString())
			' The controller heading is left-aligned with the table's left edge, which is the
			' right edge of the left margin column.
			_textSize = g.MeasureString(value, _titleFont)
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height

#End Region

#Region "表の表題行を印刷"

			' The outer table rectangle drawn at the end starts here, just below the controller
			' heading, so it encloses the header rows as well as the detail rows.
			_currentTableTopLine = _currentY

			'表を印刷するための座標にあわせる
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			' Visits data columns 1 through 8. The margin columns only supply positions and are
			' never drawn as cells.
			For columnIdx As SystemColumns = SystemColumns.系統名 To SystemColumns.max
				'１行目の文字を作成
				Select Case columnIdx
					Case SystemColumns.系統名
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 5)
					Case SystemColumns.室内機機番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 6)
					Case SystemColumns.室名称
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 8)
					Case SystemColumns.品番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 9)
					Case SystemColumns.ゾーン
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 15)
					Case SystemColumns.グループ
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 12)
					Case SystemColumns.集中制御アドレス
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 18)
					Case SystemColumns.室内ユニット系統_室内
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 24)
				End Select
				_textSize = g.MeasureString(value, _normalFont)
				' These headings are centered across both header rows. With rowHeight 28 and text
				' 20 high, the Y offset is (56 - 20) / 2 = 18.
				If columnIdx = SystemColumns.系統名 _
				 Or columnIdx = SystemColumns.室名称 _
				 Or columnIdx = SystemColumns.品番 Then
					'文字を左右上下中央揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + (_rowHeight * 2 - _textSize.Height) / 2)
				ElseIf columnIdx = SystemColumns.室内機機番 _
				 Or columnIdx = SystemColumns.室内ユニット系統_室内 Then
					'２行に跨るタイトルの１行目は文字を左右中央下側揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + _rowHeight - _textSize.Height)
					'２行に跨るタイトルの２行目を作成
					If columnIdx = SystemColumns.室内機機番 Then
						' The second half of a split heading sits at the top of the lower header
						' row, directly under the first half, which was bottom-aligned in the
						' upper row.
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 7)
						_textSize = g.MeasureString(value, _normalFont)
						'文字を左右中央上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight)
					ElseIf columnIdx = SystemColumns.室内ユニット系統_室内 Then
						'２行に跨るタイトルの２行目を作成
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 25)
						_textSize = g.MeasureString(value, _normalFont)
						'文字を左右中央上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight)
					End If
				ElseIf columnIdx >= SystemColumns.ゾーン _
				 And columnIdx <= SystemColumns.集中制御アドレス Then
					'１行に跨るタイトルは文字を左右揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + _rowHeight + _textTopSpace)
					' On the first grouped column only, the shared caption is centered over the
					' combined width of ゾーン through 集中制御アドレス in the upper row and underlined at
					' the row boundary. The individual titles of those columns sit in the lower
					' row.
					If columnIdx = SystemColumns.ゾーン Then
						'集中制御・リモコンバスラインの項目を表示
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 10)
						_textSize = g.MeasureString(value, _normalFont)
						Dim columnWidth As Single = 0
						' Example: the grouped widths of 1/30, 2/30 and 2/30 of 1050 are 35, 70
						' and 70, a total of 175, so the caption is centered 87.5 to the right of
						' 品番's right edge.
						For i As SystemColumns = SystemColumns.ゾーン To SystemColumns.集中制御アドレス
							columnWidth += printColumns(i).Width
						Next
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(SystemColumns.品番).Right + _
						  columnWidth / 2 - _textSize.Width / 2, _
						 _currentY + _textTopSpace)
						'「集中制御・リモコンバスライン」の下線
						g.DrawLine( _
						 _linePen, _
						 printColumns(SystemColumns.ゾーン).Left, _
						 _currentY + _rowHeight, _
						 printColumns(SystemColumns.集中制御アドレス).Right, _
						 _currentY + _rowHeight)
					End If
				End If
				' No divider is drawn after the last data column, because the outer rectangle
				' drawn at the end supplies that edge.
				If columnIdx < SystemColumns.max Then
					' Dividers inside the caption group run only through the lower row, so the
					' caption reads as one cell. The divider after 集中制御アドレス closes the group and
					' runs the full height.
					If columnIdx >= SystemColumns.ゾーン _
					 And columnIdx <= SystemColumns.グループ Then
						'表題を共有する列間は縦に線を引く(下半分のみ)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					Else
						'列間を縦に線を引く(上下とも)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					End If
				End If
			Next

#End Region

#Region "２行分、下がる"

			' Moves to where the first detail row begins, two header rows below the table top.
			_currentY += _rowHeight * 2

#End Region

			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			' The line under the header runs from the left margin's right edge to the right
			' margin's left edge, which is the full table width.
			g.DrawLine( _
			 _linePen, _
			 printColumns(SystemColumns.左余白).Right, _
			 _currentY, _
			 printColumns(SystemColumns.右余白).Left, _
			 _currentY)

#Region "表の明細行"

			' oldSystemName is a local variable, so on a continuation page the first row shows its
			' system name again even when it matches the last row of the previous page.
			Dim oldSystemName As String = ""
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			'既にコントローラ側で印刷されていた場合は最初の印刷位置に移動
			For i As Integer = _lastAddressIndex To sc.Addresses.Count - 1
				'罫線の座標を取得
				'(印刷領域を超えた位置に書こうとしている場合は改ページを行う)
				If _currentY + _rowHeight > _drawArea.Bottom Then
					' A row is drawn only if its full height fits above the bottom of the draw
					' area. Otherwise the index of the row that did not fit is stored, and the
					' page handler calls this routine again on a new page starting at that
					' address.
					e.HasMorePages = True
					_lastAddressIndex = i
					Exit For
				End If

				' Each row's top line starts at 室内機機番 and leaves the 系統名 cell open, so consecutive
				' rows of one system read as a single merged cell.
				g.DrawLine( _
				 _linePen, _
				 printColumns(SystemColumns.室内機機番).Left, _
				 _currentY, _
				 printColumns(SystemColumns.室内ユニット系統_室内).Right, _
				 _currentY)

				' Every data column is visited for every row, and each gets its right-hand divider
				' even when its text is empty.
				Dim adr As Belsara.DocumentObjects.ControllerAddress = sc.Addresses.ItemAt(i)
				'印刷する内容を作成(列単位)
				For columnIdx As SystemColumns = SystemColumns.系統名 To SystemColumns.max

					Select Case columnIdx
						Case SystemColumns.系統名
							value = adr.IndoorUnit.OwnerCollection.TubingSystem.Text
							' Example: system names A, A, B print as "A", blank, "B". A line is
							' drawn across the 系統名 cell only above the B row, which closes the A
							' cell.
							If value = oldSystemName Then
								'既に印刷されている系統名の場合は省略
								value = ""
							Else
								'初回は実行せずかつ、値がない間は実行しない
								If oldSystemName.Length > 0 Then
									g.DrawLine( _
									 _linePen, _
									 printColumns(SystemColumns.系統名).Left, _
									 _currentY, _
									 printColumns(SystemColumns.系統名).Right, _
									 _currentY)
								End If
								oldSystemName = value
							End If
						Case SystemColumns.室内機機番
							value = adr.IndoorUnit.DrawingNumber
						Case SystemColumns.室名称
							value = adr.IndoorUnit.RoomName
						Case SystemColumns.品番
							value = adr.IndoorUnit.Master.ModelName
						Case SystemColumns.ゾーン
							value = adr.ZoneNumber.ToString
						Case SystemColumns.グループ
							value = adr.GroupNumber.ToString
						Case SystemColumns.集中制御アドレス
							value = adr.Address.ToString
						Case SystemColumns.室内ユニット系統_室内
							'値を１マス毎に分ける
							value = adr.SystemNumber.ToString + " － " + adr.IndoorUnitNumber.ToString
					End Select
					' Empty text skips drawing but not the divider that follows. A 系統名 suppressed
					' as a repeat reaches this check as an empty string.
					If value.Length > 0 Then
						If columnIdx = SystemColumns.室内ユニット系統_室内 Then
							'「－」
							'分けるのでここで系統とユニット番号を取得
							value = "－"
							' The combined string exists only to pass the empty check. The cell is
							' drawn as three parts: a centered dash, the system number a quarter
							' of the width to the left, and the indoor unit number a quarter to
							' the right.
							_textSize = g.MeasureString(value, _normalFont)
							g.DrawString(value, _normalFont, Brushes.Black, _
							 printColumns(SystemColumns.室内ユニット系統_室内).Center - (_textSize.Width / 2), _
							 _currentY + _textTopSpace)
							' A number of 0 is left out, leaving only the dash on that side.
							' Example: in a cell 70 wide centered at 500, the system number is
							' centered at 482.5 and the unit number at 517.5.
							If adr.SystemNumber > 0 Then
								'系統番号の印刷
								value = adr.SystemNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(SystemColumns.室内ユニット系統_室内).Center - _
								 (printColumns(SystemColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

							If adr.IndoorUnitNumber > 0 Then
								'ユニット番号の作成
								value = adr.IndoorUnitNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(SystemColumns.室内ユニット系統_室内).Center + _
								 (printColumns(SystemColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

						Else
							_textSize = g.MeasureString(value, _normalFont)
							' The text columns 系統名 through 品番 are left-aligned and indented by
							' half an "M" width. The numeric columns are centered in their cells.
							If columnIdx >= SystemColumns.系統名 _
							 And columnIdx <= SystemColumns.品番 Then
								'文字を左寄せで印刷
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(columnIdx).Left + (_normalFontWidth / 2), _
								 _currentY + _textTopSpace)
							Else
								'文字を中央揃えで印刷
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(columnIdx).Center - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If
						End If
					End If

					'罫線を印刷
					g.DrawLine( _
					 _linePen, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY + _rowHeight)
				Next

				'印刷位置の更新
				_currentY += _rowHeight
			Next
#End Region

			' The bottom of the last drawn row closes the outer rectangle. It spans from the
			' header top down to here, and from the left margin's right edge to the right margin's
			' left edge, framing the header and every detail row on this page.
			_currentTableUnderLine = _currentY
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8

			'印刷位置を元に戻す
			_currentY += _currentTableUnderLine

			'罫線を引く
			g.DrawRectangle( _
			 _linePen, _
			 printColumns(SystemColumns.左余白).Right, _
			 _currentTableTopLine, _
			 printColumns(SystemColumns.右余白).Left - printColumns(SystemColumns.左余白).Right, _
			 _currentTableUnderLine - _currentTableTopLine)

			g = Nothing
		End Sub

		''' <summary>
		''' マルチコントローラの印刷処理
		''' </summary>
		''' <param name="mc">印刷するマルチコントローラ</param>
		''' <remarks></remarks>
		Private Sub SetMultiController(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal mc As Belsara.DocumentObjects.MultiController)
			' Draws one page for either a multi controller or an ON/OFF controller, following the
			' same steps as the system table. The controller heading and the group caption are
			' chosen by the controller's Type, and two columns always show placeholders. Overflow
			' is handled through HasMorePages and _lastAddressIndex exactly as in the system
			' table.
			Dim value As String = ""

			Dim g As System.Drawing.Graphics = e.Graphics

			'使用する列情報の定義
			Dim printColumns As New System.Collections.Generic.SortedList(Of MultiColumns, ColumnInfo)
			Dim c As ColumnInfo '印刷する列情報の作成用
			' Widths again total 30/30 (4+4+3+3+3+1+2+2+2+2+4). The margins are one thirtieth
			' narrower than in the system table, which makes room for the extra data column.
			c = New ColumnInfo(_drawArea.Left, _drawArea.Width * 4 / 30)	'左余白
			printColumns.Add(MultiColumns.左余白, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 4 / 30)	'系統名
			printColumns.Add(MultiColumns.系統名, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室内機機番
			printColumns.Add(MultiColumns.室内機機番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室名称
			printColumns.Add(MultiColumns.室名称, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'品番
			printColumns.Add(MultiColumns.品番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 1 / 30)	'ゾーン
			printColumns.Add(MultiColumns.ゾーン, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'設定スイッチ
			printColumns.Add(MultiColumns.設定スイッチ, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'ボタン番号
			printColumns.Add(MultiColumns.ボタン番号, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'集中制御アドレス
			printColumns.Add(MultiColumns.集中制御アドレス, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'室内ユニット系統_室内
			printColumns.Add(MultiColumns.室内ユニット系統_室内, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 4 / 30)	'右余白
			printColumns.Add(MultiColumns.右余白, c)

#Region "ヘッダー部の文字を追加"

			'印刷開始位置を設定
			_currentTableTopLine = _drawArea.Top
			_currentY = _currentTableTopLine

			'タイトル
			value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 31)
			_textSize = g.MeasureString(value, _titleFont)
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _textSize.Width / 2
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'提出案件とページ数
			value = _root.TextManager.GetFormattedText( _
			 50604, _
			 _root.ActiveDocument.Properties.SubjectName, _
			 "C - " + _pageNumber.ToString())
			_textSize = g.MeasureString(value, _normalFont)
			_currentX = _drawArea.Left + (_drawArea.Width - _textSize.Width) / 2
			g.DrawString(value, _normalFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'左余白の右端に現在地を移動
			_currentX = printColumns(MultiColumns.左余白).Right
			'コントローラ名
			If mc.Type = DocumentObjects.MultiControllerKeys.MultiController Then
				' The handler calls this routine only for the multi and ON/OFF types, so every
				' ON/OFF controller gets the literal heading in the Else branch instead of the
				' formatted resource text.
				value = _root.TextManager.GetFormattedText( _
				 50602, _
				 mc.Number.ToString())
			Else
				value = "ON/OFF集中コントローラー(" & mc.Number.ToString & ")"
			End If
			_textSize = g.MeasureString(value, _titleFont)
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height

#End Region

#Region "表の表題行を印刷"

			_currentTableTopLine = _currentY

			'表を印刷するための座標にあわせる
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			' Visits data columns 1 through 9.
			For columnIdx As MultiColumns = MultiColumns.系統名 To MultiColumns.max
				'１行目の文字を作成
				Select Case columnIdx
					Case MultiColumns.系統名
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 5)
					Case MultiColumns.室内機機番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 6)
					Case MultiColumns.室名称
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 8)
					Case MultiColumns.品番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 9)
					Case MultiColumns.ゾーン
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 15)
					Case MultiColumns.設定スイッチ
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 16)
					Case MultiColumns.ボタン番号
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 17)
					Case MultiColumns.集中制御アドレス
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 18)
					Case MultiColumns.室内ユニット系統_室内
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 24)
				End Select
				_textSize = g.MeasureString(value, _normalFont)
				If columnIdx = MultiColumns.系統名 _
				 Or columnIdx = MultiColumns.室名称 _
				 Or columnIdx = MultiColumns.品番 Then
					'文字を左右上下中央揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + (_rowHeight * 2 - _textSize.Height) / 2)
				ElseIf columnIdx = MultiColumns.室内機機番 _
				 Or columnIdx = MultiColumns.室内ユニット系統_室内 Then
					'２行に跨るタイトルの１行目は文字を左右中央下側揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + _rowHeight - _textSize.Height)
					'２行に跨るタイトルの２行目を作成
					If columnIdx = MultiColumns.室内機機番 Then
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 7)
						_textSize = g.MeasureString(value, _normalFont)
						'文字を左右中央上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight)
					ElseIf columnIdx = MultiColumns.室内ユニット系統_室内 Then
						'２行に跨るタイトルの２行目を作成
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 25)
						_textSize = g.MeasureString(value, _normalFont)
						'文字を左右中央上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight)
					End If
				ElseIf columnIdx >= MultiColumns.ゾーン _
				 And columnIdx <= MultiColumns.集中制御アドレス Then
					'１行に跨るタイトルは文字を左右揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + _rowHeight + _textTopSpace)
					If columnIdx = MultiColumns.ゾーン Then
						'コントローラ種別の項目を表示
						If mc.Type = DocumentObjects.MultiControllerKeys.MultiController Then
							' The caption over ゾーン through 集中制御アドレス follows the same Type split as
							' the controller heading.
							value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 14)
						Else
							value = "ON/OFF集中コントローラー"
						End If
						_textSize = g.MeasureString(value, _normalFont)
						Dim columnWidth As Single = 0
						For i As MultiColumns = MultiColumns.ゾーン To MultiColumns.集中制御アドレス
							columnWidth += printColumns(i).Width
						Next
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(MultiColumns.品番).Right + _
						  columnWidth / 2 - _textSize.Width / 2, _
						 _currentY + _textTopSpace)
						'項目名の下線
						g.DrawLine( _
						 _linePen, _
						 printColumns(MultiColumns.ゾーン).Left, _
						 _currentY + _rowHeight, _
						 printColumns(MultiColumns.集中制御アドレス).Right, _
						 _currentY + _rowHeight)
					End If
				End If
				If columnIdx < MultiColumns.max Then
					' The lower-row-only dividers stop after ボタン番号, so the caption group is ゾーン,
					' 設定スイッチ, ボタン番号 and 集中制御アドレス.
					If columnIdx >= MultiColumns.ゾーン _
					 And columnIdx <= MultiColumns.ボタン番号 Then
						'表題を共有する列間は縦に線を引く(下半分のみ)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					Else
						'列間を縦に線を引く(上下とも)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					End If
				End If
			Next

#End Region

#Region "２行分、下がる"

			_currentY += _rowHeight * 2

#End Region

			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			g.DrawLine( _
			 _linePen, _
			 printColumns(MultiColumns.左余白).Right, _
			 _currentY, _
			 printColumns(MultiColumns.右余白).Left, _
			 _currentY)

#Region "表の明細行"

			' As in the system table, the repeated-name suppression starts fresh on each page.
			Dim oldSystemName As String = ""
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			'既にコントローラ側で印刷されていた場合は最初の印刷位置に移動
			For i As Integer = _lastAddressIndex To mc.Addresses.Count - 1
				'罫線の座標を取得
				'(印刷領域を超えた位置に書こうとしている場合は改ページを行う)
				If _currentY + _rowHeight > _drawArea.Bottom Then
					' Same overflow rule as the system table: the index of the row that did not
					' fit is stored for the next page.
					e.HasMorePages = True
					_lastAddressIndex = i
					Exit For
				End If

				g.DrawLine( _
				 _linePen, _
				 printColumns(MultiColumns.室内機機番).Left, _
				 _currentY, _
				 printColumns(MultiColumns.室内ユニット系統_室内).Right, _
				 _currentY)

				' Addresses are read by position, so the stored resume index addresses the same
				' entry as long as the collection is unchanged between pages.
				Dim adr As Belsara.DocumentObjects.ControllerAddress = mc.Addresses.ItemAt(i)
				'印刷する内容を作成(列単位)
				For columnIdx As MultiColumns = MultiColumns.系統名 To MultiColumns.max

					Select Case columnIdx
						Case MultiColumns.系統名
							value = adr.IndoorUnit.OwnerCollection.TubingSystem.Text
							If value = oldSystemName Then
								'既に印刷されている系統名の場合は省略
								value = ""
							Else
								'初回は実行せずかつ、値がない間は実行しない
								If oldSystemName.Length > 0 Then
									g.DrawLine( _
									 _linePen, _
									 printColumns(MultiColumns.系統名).Left, _
									 _currentY, _
									 printColumns(MultiColumns.系統名).Right, _
									 _currentY)
								End If
								oldSystemName = value
							End If
						Case MultiColumns.室内機機番
							value = adr.IndoorUnit.DrawingNumber
						Case MultiColumns.室名称
							value = adr.IndoorUnit.RoomName
						Case MultiColumns.品番
							value = adr.IndoorUnit.Master.ModelName
						Case MultiColumns.ゾーン
							value = adr.ZoneNumber.ToString
						Case MultiColumns.設定スイッチ
							' 設定スイッチ and ボタン番号 are printed as a fixed "-" for every address,
							' centered like the other numeric cells.
							value = "-"
						Case MultiColumns.ボタン番号
							value = "-"
						Case MultiColumns.集中制御アドレス
							value = adr.Address.ToString
						Case MultiColumns.室内ユニット系統_室内
							'値を１マス毎に分ける
							value = adr.SystemNumber.ToString + " － " + adr.IndoorUnitNumber.ToString
					End Select
					' Every column assigns value in the Select above, so no stale text from a
					' previous column reaches this check.
					If value.Length > 0 Then
						If columnIdx = MultiColumns.室内ユニット系統_室内 Then
							'「－」
							'分けるのでここで系統とユニット番号を取得
							value = "－"
							_textSize = g.MeasureString(value, _normalFont)
							g.DrawString(value, _normalFont, Brushes.Black, _
							 printColumns(MultiColumns.室内ユニット系統_室内).Center - (_textSize.Width / 2), _
							 _currentY + _textTopSpace)
							If adr.SystemNumber > 0 Then
								'系統番号の印刷
								value = adr.SystemNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(MultiColumns.室内ユニット系統_室内).Center - _
								 (printColumns(MultiColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

							If adr.IndoorUnitNumber > 0 Then
								'ユニット番号の作成
								value = adr.IndoorUnitNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(MultiColumns.室内ユニット系統_室内).Center + _
								 (printColumns(MultiColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

						Else
							_textSize = g.MeasureString(value, _normalFont)
							If columnIdx >= MultiColumns.系統名 _
							 And columnIdx <= MultiColumns.品番 Then
								'文字を左寄せで印刷
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(columnIdx).Left + (_normalFontWidth / 2), _
								 _currentY + _textTopSpace)
							Else
								'文字を中央揃えで印刷
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(columnIdx).Center - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If
						End If
					End If

					'罫線を印刷
					g.DrawLine( _
					 _linePen, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY + _rowHeight)

				Next

				'印刷位置の更新
				_currentY += _rowHeight
			Next
#End Region

			' Closes the outer rectangle in the same way as the system table, from the header top
			' to the last row drawn.
			_currentTableUnderLine = _currentY
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8

			'印刷位置を元に戻す
			_currentY += _currentTableUnderLine

			'罫線を引く
			g.DrawRectangle( _
			 _linePen, _
			 printColumns(MultiColumns.左余白).Right, _
			 _currentTableTopLine, _
			 printColumns(MultiColumns.右余白).Left - printColumns(MultiColumns.左余白).Right, _
			 _currentTableUnderLine - _currentTableTopLine)

			g = Nothing
		End Sub

		''' <summary>
		''' インテリジェントコントローラーの印刷処理
		''' </summary>
		''' <param name="ic">印刷するインテリジェントコントローラー</param>
		''' <remarks></remarks>
		Private Sub SetIntelligentController(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal ic As Belsara.DocumentObjects.IntelligentController)
			' Draws one page for an intelligent controller using fourteen columns, among them
			' tenant, apportion and adapter address. The caption group spans ゾーン through 按分, and
			' the column cases are chosen with Select Case where the other tables use If chains.
			' Overflow handling matches the other tables.
			Dim value As String = ""

			Dim g As System.Drawing.Graphics = e.Graphics

			'使用する列情報の定義
			Dim printColumns As New System.Collections.Generic.SortedList(Of IntelligentColumns, ColumnInfo)
			Dim c As ColumnInfo '印刷する列情報の作成用
			' The margins shrink to 1/30 each so the twelve data columns fit: 1+4+3+3+3+1+2×7+1 =
			' 30 thirtieths.
			c = New ColumnInfo(_drawArea.Left, _drawArea.Width * 1 / 30)	'左余白
			printColumns.Add(IntelligentColumns.左余白, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 4 / 30)	'系統名
			printColumns.Add(IntelligentColumns.系統名, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室内機機番
			printColumns.Add(IntelligentColumns.室内機機番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室名称
			printColumns.Add(IntelligentColumns.室名称, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'品番
			printColumns.Add(IntelligentColumns.品番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 1 / 30)	'ゾーン
			printColumns.Add(IntelligentColumns.ゾーン, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'リンク配線
			printColumns.Add(IntelligentColumns.リンク配線, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'ユニット名
			printColumns.Add(IntelligentColumns.ユニット名, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'集中制御アドレス
			printColumns.Add(IntelligentColumns.集中制御アドレス, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'テナント
			printColumns.Add(IntelligentColumns.テナント, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'按分
			printColumns.Add(IntelligentColumns.按分, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'室内ユニット系統_室内
			printColumns.Add(IntelligentColumns.室内ユニット系統_室内, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'アダプタアドレス
			printColumns.Add(IntelligentColumns.アダプタアドレス, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 1 / 30)	'右余白
			printColumns.Add(IntelligentColumns.右余白, c)

#Region "ヘッダー部の文字を追加"

			'印刷開始位置を設定
			_currentTableTopLine = _drawArea.Top
			_currentY = _currentTableTopLine

			'タイトル
			value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 31)
			_textSize = g.MeasureString(value, _titleFont)
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _textSize.Width / 2
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'提出案件とページ数
			value = _root.TextManager.GetFormattedText( _
			 50604, _
			 _root.ActiveDocument.Properties.SubjectName, _
			 "C - " + _pageNumber.ToString())
			_textSize = g.MeasureString(value, _normalFont)
			_currentX = _drawArea.Left + (_drawArea.Width - _textSize.Width) / 2
			g.DrawString(value, _normalFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'左余白の右端に現在地を移動
			_currentX = printColumns(IntelligentColumns.左余白).Right
			'コントローラ名
			value = _root.TextManager.GetFormattedText( _
			 50603, _
			 ic.Number.ToString())
			_textSize = g.MeasureString(value, _titleFont)
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height

#End Region

#Region "表の表題行を印刷"

			_currentTableTopLine = _currentY

			'表を印刷するための座標にあわせる
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			' Visits data columns 1 through 12.
			For columnIdx As IntelligentColumns = IntelligentColumns.系統名 To IntelligentColumns.max
				'１行目の文字を作成
				Select Case columnIdx
					Case IntelligentColumns.系統名
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 5)
					Case IntelligentColumns.室内機機番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 6)
					Case IntelligentColumns.室名称
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 8)
					Case IntelligentColumns.品番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 9)
					Case IntelligentColumns.ゾーン
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 15)
					Case IntelligentColumns.リンク配線
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 21)
					Case IntelligentColumns.ユニット名
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 26)
					Case IntelligentColumns.集中制御アドレス
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 18)
					Case IntelligentColumns.テナント
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 27)
					Case IntelligentColumns.按分
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 28)
					Case IntelligentColumns.室内ユニット系統_室内
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 24)
					Case IntelligentColumns.アダプタアドレス
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 30)
				End Select
				_textSize = g.MeasureString(value, _normalFont)
				' Every data column falls into exactly one of three header cases: centered across
				' both rows, split over two lines, or titled in the lower row under the shared
				' caption.
				Select Case columnIdx
					Case IntelligentColumns.系統名, _
					 IntelligentColumns.室名称, _
					 IntelligentColumns.品番
						'文字を左右上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + (_rowHeight * 2 - _textSize.Height) / 2)
					' Three headings are split over two lines here, アダプタアドレス among them, each
					' taking a second resource text for its lower half.
					Case IntelligentColumns.室内機機番, _
					 IntelligentColumns.室内ユニット系統_室内, _
					 IntelligentColumns.アダプタアドレス
						'２行に跨るタイトルの１行目は文字を左右中央下側揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight - _textSize.Height)
						'２行に跨るタイトルの２行目を作成
						If columnIdx = IntelligentColumns.室内機機番 Then
							value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 7)
							_textSize = g.MeasureString(value, _normalFont)
							'文字を左右中央上下中央揃えで表示
							g.DrawString( _
							 value, _normalFont, Brushes.Black, _
							 printColumns(columnIdx).Center - (_textSize.Width / 2), _
							 _currentY + _rowHeight)
						ElseIf columnIdx = IntelligentColumns.室内ユニット系統_室内 Then
							'２行に跨るタイトルの２行目を作成
							value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 25)
							_textSize = g.MeasureString(value, _normalFont)
							'文字を左右中央上下中央揃えで表示
							g.DrawString( _
							 value, _normalFont, Brushes.Black, _
							 printColumns(columnIdx).Center - (_textSize.Width / 2), _
							 _currentY + _rowHeight)
						ElseIf columnIdx = IntelligentColumns.アダプタアドレス Then
							'２行に跨るタイトルの２行目を作成
							value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 29)
							_textSize = g.MeasureString(value, _normalFont)
							'文字を左右中央上下中央揃えで表示
							g.DrawString( _
							 value, _normalFont, Brushes.Black, _
							 printColumns(columnIdx).Center - (_textSize.Width / 2), _
							 _currentY + _rowHeight)
						End If
					' Six columns share the caption in the upper row, so their own titles go in
					' the lower row.
					Case IntelligentColumns.ゾーン, _
					 IntelligentColumns.リンク配線, _
					 IntelligentColumns.ユニット名, _
					 IntelligentColumns.集中制御アドレス, _
					 IntelligentColumns.テナント, _
					 IntelligentColumns.按分
						'１行に跨るタイトルは文字を左右揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight + _textTopSpace)
						If columnIdx = IntelligentColumns.ゾーン Then
							'コントローラ種別の項目を表示
							value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 14)
							_textSize = g.MeasureString(value, _normalFont)
							Dim columnWidth As Single = 0
							' The caption width is the sum of six columns, ゾーン through 按分:
							' 1+2+2+2+2+2 = 11 thirtieths.
							For i As IntelligentColumns = IntelligentColumns.ゾーン To IntelligentColumns.按分
								columnWidth += printColumns(i).Width
							Next
							g.DrawString( _
							 value, _normalFont, Brushes.Black, _
							 printColumns(IntelligentColumns.品番).Right + _
							  columnWidth / 2 - _textSize.Width / 2, _
							 _currentY + _textTopSpace)
							'項目名の下線
							g.DrawLine( _
							 _linePen, _
							 printColumns(IntelligentColumns.ゾーン).Left, _
							 _currentY + _rowHeight, _
							 printColumns(IntelligentColumns.按分).Right, _
							 _currentY + _rowHeight)
						End If
				End Select
				If columnIdx < IntelligentColumns.max Then
					' Dividers inside the caption group, after ゾーン through テナント, run only through
					' the lower row. The divider after 按分 closes the group at full height.
					If columnIdx >= IntelligentColumns.ゾーン _
					 And columnIdx <= IntelligentColumns.テナント Then
						'表題を共有する列間は縦に線を引く(下半分のみ)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					Else
						'列間を縦に線を引く(上下とも)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					End If
				End If
			Next

#End Region

#Region "２行分、下がる"

			_currentY += _rowHeight * 2

#End Region

			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			g.DrawLine( _
			 _linePen, _
			 printColumns(IntelligentColumns.左余白).Right, _
			 _currentY, _
			 printColumns(IntelligentColumns.右余白).Left, _
			 _currentY)

#Region "表の明細行"

			Dim oldSystemName As String = ""
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			'既にコントローラ側で印刷されていた場合は最初の印刷位置に移動
			For i As Integer = _lastAddressIndex To ic.Addresses.Count - 1
				'罫線の座標を取得
				'(印刷領域を超えた位置に書こうとしている場合は改ページを行う)
				If _currentY + _rowHeight > _drawArea.Bottom Then
					' Same overflow rule: the index of the row that did not fit is stored, and the
					' whole header is redrawn on the next page.
					e.HasMorePages = True
					_lastAddressIndex = i
					Exit For
				End If

				' The row top line here reaches アダプタアドレス, the last data column.
				g.DrawLine( _
				 _linePen, _
				 printColumns(IntelligentColumns.室内機機番).Left, _
				 _currentY, _
				 printColumns(IntelligentColumns.アダプタアドレス).Right, _
				 _currentY)

				Dim adr As Belsara.DocumentObjects.ControllerAddress = ic.Addresses.ItemAt(i)
				'印刷する内容を作成(列単位)
				For columnIdx As IntelligentColumns = IntelligentColumns.系統名 To IntelligentColumns.max

					' value is cleared for every column because テナント and 按分 assign it only for
					' positive numbers. Without this reset, the previous column's text would be
					' drawn again in those cells.
					value = ""
					Select Case columnIdx
						Case IntelligentColumns.系統名
							value = adr.IndoorUnit.OwnerCollection.TubingSystem.Text
							If value = oldSystemName Then
								'既に印刷されている系統名の場合は省略
								value = ""
							Else
								'初回は実行せずかつ、値がない間は実行しない
								If oldSystemName.Length > 0 Then
									g.DrawLine( _
									 _linePen, _
									 printColumns(IntelligentColumns.系統名).Left, _
									 _currentY, _
									 printColumns(IntelligentColumns.系統名).Right, _
									 _currentY)
								End If
								oldSystemName = value
							End If
						Case IntelligentColumns.室内機機番
							value = adr.IndoorUnit.DrawingNumber
						Case IntelligentColumns.室名称
							value = adr.IndoorUnit.RoomName
						Case IntelligentColumns.品番
							value = adr.IndoorUnit.Master.ModelName
						Case IntelligentColumns.ゾーン
							value = adr.ZoneNumber.ToString
						Case IntelligentColumns.リンク配線
							' リンク配線 shows the address's GroupNumber, centered like the other
							' numeric cells.
							value = adr.GroupNumber.ToString
						Case IntelligentColumns.ユニット名
							value = adr.UnitName
						Case IntelligentColumns.集中制御アドレス
							value = adr.Address.ToString
						Case IntelligentColumns.テナント
							' A tenant number of zero or below leaves the cell blank instead of
							' printing 0.
							If adr.Tenant > 0 Then
								value = adr.Tenant.ToString
							End If
						Case IntelligentColumns.按分
							' The apportion value follows the same rule: zero or below leaves the
							' cell blank.
							If adr.Devide > 0 Then
								value = adr.Devide.ToString
							End If
						Case IntelligentColumns.室内ユニット系統_室内
							'値を１マス毎に分ける
							value = adr.SystemNumber.ToString + " － " + adr.IndoorUnitNumber.ToString
						Case IntelligentColumns.アダプタアドレス
							' The adapter address cell is blank for every address in this table,
							' although the column keeps its heading and dividers.
							value = ""
					End Select
					If value.Length > 0 Then
						If columnIdx = IntelligentColumns.室内ユニット系統_室内 Then
							'「－」
							'分けるのでここで系統とユニット番号を取得
							value = "－"
							_textSize = g.MeasureString(value, _normalFont)
							g.DrawString(value, _normalFont, Brushes.Black, _
							 printColumns(IntelligentColumns.室内ユニット系統_室内).Center - (_textSize.Width / 2), _
							 _currentY + _textTopSpace)
							If adr.SystemNumber > 0 Then
								'系統番号の印刷
								value = adr.SystemNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(IntelligentColumns.室内ユニット系統_室内).Center - _
								 (printColumns(IntelligentColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

							If adr.IndoorUnitNumber > 0 Then
								'ユニット番号の作成
								value = adr.IndoorUnitNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(IntelligentColumns.室内ユニット系統_室内).Center + _
								 (printColumns(IntelligentColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If
						Else
							_textSize = g.MeasureString(value, _normalFont)
							' ユニット名 joins the left-aligned text columns, and every other column is
							' centered.
							Select Case columnIdx
								Case IntelligentColumns.系統名, _
								 IntelligentColumns.室内機機番, _
								 IntelligentColumns.室名称, _
								 IntelligentColumns.品番, _
								 IntelligentColumns.ユニット名
									'文字を左寄せで印刷
									g.DrawString(value, _normalFont, Brushes.Black, _
									 printColumns(columnIdx).Left + (_normalFontWidth / 2), _
									 _currentY + _textTopSpace)
								Case Else
									'文字を中央揃えで印刷
									g.DrawString(value, _normalFont, Brushes.Black, _
									 printColumns(columnIdx).Center - (_textSize.Width / 2), _
									 _currentY + _textTopSpace)
							End Select
						End If
					End If

					'罫線を印刷
					g.DrawLine( _
					 _linePen, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY + _rowHeight)

				Next

				'印刷位置の更新
				_currentY += _rowHeight
			Next
#End Region

			' Closes the outer rectangle around the header and the rows drawn on this page.
			_currentTableUnderLine = _currentY
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8

			'印刷位置を元に戻す
			_currentY += _currentTableUnderLine

			'罫線を引く
			g.DrawRectangle( _
			 _linePen, _
			 printColumns(IntelligentColumns.左余白).Right, _
			 _currentTableTopLine, _
			 printColumns(IntelligentColumns.右余白).Left - printColumns(IntelligentColumns.左余白).Right, _
			 _currentTableUnderLine - _currentTableTopLine)

			g = Nothing
		End Sub

		''' <summary>
		''' 通信アダプタの印刷処理
		''' </summary>
		''' <param name="ca">印刷する通信アダプタ</param>
		''' <remarks></remarks>
		Private Sub SetCommunicationAdapter(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal ca As Belsara.DocumentObjects.ComunicationAdapter)
			' Draws one page for a communication adapter using the multi-controller column layout
			' and enum. Literal texts replace the resource texts for the heading and the caption.
			' As in the multi table, 設定スイッチ and ボタン番号 are a fixed "-" and overflow resumes from
			' _lastAddressIndex.
			Dim value As String = ""

			Dim g As System.Drawing.Graphics = e.Graphics

			'使用する列情報の定義
			Dim printColumns As New System.Collections.Generic.SortedList(Of MultiColumns, ColumnInfo)
			Dim c As ColumnInfo '印刷する列情報の作成用
			' Same widths as the multi table, 30 thirtieths in total.
			c = New ColumnInfo(_drawArea.Left, _drawArea.Width * 4 / 30)	'左余白
			printColumns.Add(MultiColumns.左余白, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 4 / 30)	'系統名
			printColumns.Add(MultiColumns.系統名, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室内機機番
			printColumns.Add(MultiColumns.室内機機番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'室名称
			printColumns.Add(MultiColumns.室名称, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 3 / 30)	'品番
			printColumns.Add(MultiColumns.品番, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 1 / 30)	'ゾーン
			printColumns.Add(MultiColumns.ゾーン, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'設定スイッチ
			printColumns.Add(MultiColumns.設定スイッチ, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'ボタン番号
			printColumns.Add(MultiColumns.ボタン番号, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'集中制御アドレス
			printColumns.Add(MultiColumns.集中制御アドレス, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 2 / 30)	'室内ユニット系統_室内
			printColumns.Add(MultiColumns.室内ユニット系統_室内, c)
			c = New ColumnInfo(c.Right, _drawArea.Width * 4 / 30)	'右余白
			printColumns.Add(MultiColumns.右余白, c)

#Region "ヘッダー部の文字を追加"

			'印刷開始位置を設定
			_currentTableTopLine = _drawArea.Top
			_currentY = _currentTableTopLine

			'タイトル
			value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 31)
			_textSize = g.MeasureString(value, _titleFont)
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _textSize.Width / 2
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'提出案件とページ数
			value = _root.TextManager.GetFormattedText( _
			 50604, _
			 _root.ActiveDocument.Properties.SubjectName, _
			 "C - " + _pageNumber.ToString())
			_textSize = g.MeasureString(value, _normalFont)
			_currentX = _drawArea.Left + (_drawArea.Width - _textSize.Width) / 2
			g.DrawString(value, _normalFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height + _normalFontTopSpace

			'左余白の右端に現在地を移動
			_currentX = printColumns(MultiColumns.左余白).Right
			'コントローラ名
			value = "通信アダプタ(" & ca.Number.ToString & ")"
			' The heading, built from a literal label and the adapter's Number, is measured in the
			' title font so Y moves down by its height.
			_textSize = g.MeasureString(value, _titleFont)
			g.DrawString(value, _titleFont, Brushes.Black, _currentX, _currentY)
			_currentY += _textSize.Height

#End Region

#Region "表の表題行を印刷"

			_currentTableTopLine = _currentY

			'表を印刷するための座標にあわせる
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			For columnIdx As MultiColumns = MultiColumns.系統名 To MultiColumns.max
				'１行目の文字を作成
				Select Case columnIdx
					Case MultiColumns.系統名
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 5)
					Case MultiColumns.室内機機番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 6)
					Case MultiColumns.室名称
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 8)
					Case MultiColumns.品番
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 9)
					Case MultiColumns.ゾーン
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 15)
					Case MultiColumns.設定スイッチ
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 16)
					Case MultiColumns.ボタン番号
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 17)
					Case MultiColumns.集中制御アドレス
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 18)
					Case MultiColumns.室内ユニット系統_室内
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 24)
				End Select
				_textSize = g.MeasureString(value, _normalFont)
				If columnIdx = MultiColumns.系統名 _
				 Or columnIdx = MultiColumns.室名称 _
				 Or columnIdx = MultiColumns.品番 Then
					'文字を左右上下中央揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + (_rowHeight * 2 - _textSize.Height) / 2)
				ElseIf columnIdx = MultiColumns.室内機機番 _
				 Or columnIdx = MultiColumns.室内ユニット系統_室内 Then
					'２行に跨るタイトルの１行目は文字を左右中央下側揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + _rowHeight - _textSize.Height)
					'２行に跨るタイトルの２行目を作成
					If columnIdx = MultiColumns.室内機機番 Then
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 7)
						_textSize = g.MeasureString(value, _normalFont)
						'文字を左右中央上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight)
					ElseIf columnIdx = MultiColumns.室内ユニット系統_室内 Then
						'２行に跨るタイトルの２行目を作成
						value = _root.TextManager.GetText(TextResourceKeys.印刷_コントローラ施工計画書, TestResourceOffsetKeys.Base, 25)
						_textSize = g.MeasureString(value, _normalFont)
						'文字を左右中央上下中央揃えで表示
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(columnIdx).Center - (_textSize.Width / 2), _
						 _currentY + _rowHeight)
					End If
				ElseIf columnIdx >= MultiColumns.ゾーン _
				 And columnIdx <= MultiColumns.集中制御アドレス Then
					'１行に跨るタイトルは文字を左右揃えで表示
					g.DrawString( _
					 value, _normalFont, Brushes.Black, _
					 printColumns(columnIdx).Center - (_textSize.Width / 2), _
					 _currentY + _rowHeight + _textTopSpace)
					' The caption over ゾーン through 集中制御アドレス is the literal adapter label, centered
					' over the combined width of those four columns.
					If columnIdx = MultiColumns.ゾーン Then
						'通信アダプタの項目を表示
						value = "通信アダプタ"
						_textSize = g.MeasureString(value, _normalFont)
						Dim columnWidth As Single = 0
						For i As MultiColumns = MultiColumns.ゾーン To MultiColumns.集中制御アドレス
							columnWidth += printColumns(i).Width
						Next
						g.DrawString( _
						 value, _normalFont, Brushes.Black, _
						 printColumns(MultiColumns.品番).Right + _
						  columnWidth / 2 - _textSize.Width / 2, _
						 _currentY + _textTopSpace)
						'「通信アダプタ」の下線
						g.DrawLine( _
						 _linePen, _
						 printColumns(MultiColumns.ゾーン).Left, _
						 _currentY + _rowHeight, _
						 printColumns(MultiColumns.集中制御アドレス).Right, _
						 _currentY + _rowHeight)
					End If
				End If
				If columnIdx < MultiColumns.max Then
					If columnIdx >= MultiColumns.ゾーン _
					 And columnIdx <= MultiColumns.ボタン番号 Then
						'表題を共有する列間は縦に線を引く(下半分のみ)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					Else
						'列間を縦に線を引く(上下とも)
						g.DrawLine( _
						 _linePen, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY, _
						 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
						 _currentY + _rowHeight * 2)
					End If
				End If
			Next

#End Region

#Region "２行分、下がる"

			_currentY += _rowHeight * 2

#End Region

			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			g.DrawLine( _
			 _linePen, _
			 printColumns(MultiColumns.左余白).Right, _
			 _currentY, _
			 printColumns(MultiColumns.右余白).Left, _
			 _currentY)

#Region "表の明細行"

			Dim oldSystemName As String = ""
			_currentX = _drawArea.Width / 2 - _drawArea.Width * 3 / 8
			'既にコントローラ側で印刷されていた場合は最初の印刷位置に移動
			For i As Integer = _lastAddressIndex To ca.Addresses.Count - 1
				'罫線の座標を取得
				'(印刷領域を超えた位置に書こうとしている場合は改ページを行う)
				If _currentY + _rowHeight > _drawArea.Bottom Then
					' Same overflow rule: the index of the row that did not fit is stored, and the
					' handler does not count the adapter as printed until a later page finishes
					' its rows.
					e.HasMorePages = True
					_lastAddressIndex = i
					Exit For
				End If

				g.DrawLine( _
				 _linePen, _
				 printColumns(MultiColumns.室内機機番).Left, _
				 _currentY, _
				 printColumns(MultiColumns.室内ユニット系統_室内).Right, _
				 _currentY)

				' Each row reads the address at the current index, so the first row on a
				' continuation page is the one that did not fit before.
				Dim adr As Belsara.DocumentObjects.ControllerAddress = ca.Addresses.ItemAt(i)
				'印刷する内容を作成(列単位)
				For columnIdx As MultiColumns = MultiColumns.系統名 To MultiColumns.max

					Select Case columnIdx
						Case MultiColumns.系統名
							value = adr.IndoorUnit.OwnerCollection.TubingSystem.Text
							If value = oldSystemName Then
								'既に印刷されている系統名の場合は省略
								value = ""
							Else
								'初回は実行せずかつ、値がない間は実行しない
								If oldSystemName.Length > 0 Then
									g.DrawLine( _
									 _linePen, _
									 printColumns(MultiColumns.系統名).Left, _
									 _currentY, _
									 printColumns(MultiColumns.系統名).Right, _
									 _currentY)
								End If
								oldSystemName = value
							End If
						Case MultiColumns.室内機機番
							value = adr.IndoorUnit.DrawingNumber
						Case MultiColumns.室名称
							value = adr.IndoorUnit.RoomName
						Case MultiColumns.品番
							value = adr.IndoorUnit.Master.ModelName
						Case MultiColumns.ゾーン
							value = adr.ZoneNumber.ToString
						Case MultiColumns.設定スイッチ
							' Placeholder columns show "-" for every adapter address.
							value = "-"
						Case MultiColumns.ボタン番号
							value = "-"
						Case MultiColumns.集中制御アドレス
							value = adr.Address.ToString
						Case MultiColumns.室内ユニット系統_室内
							'値を１マス毎に分ける
							value = adr.SystemNumber.ToString + " － " + adr.IndoorUnitNumber.ToString
					End Select
					' Every column assigns value in the Select above, so an empty value here can
					' only come from a suppressed repeat of the system name or from empty source
					' text.
					If value.Length > 0 Then
						If columnIdx = MultiColumns.室内ユニット系統_室内 Then
							'「－」
							'分けるのでここで系統とユニット番号を取得
							value = "－"
							_textSize = g.MeasureString(value, _normalFont)
							g.DrawString(value, _normalFont, Brushes.Black, _
							 printColumns(MultiColumns.室内ユニット系統_室内).Center - (_textSize.Width / 2), _
							 _currentY + _textTopSpace)
							If adr.SystemNumber > 0 Then
								'系統番号の印刷
								value = adr.SystemNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(MultiColumns.室内ユニット系統_室内).Center - _
								 (printColumns(MultiColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

							If adr.IndoorUnitNumber > 0 Then
								'ユニット番号の作成
								value = adr.IndoorUnitNumber.ToString
								_textSize = g.MeasureString(value, _normalFont)
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(MultiColumns.室内ユニット系統_室内).Center + _
								 (printColumns(MultiColumns.室内ユニット系統_室内).Width / 4) - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If

						Else
							_textSize = g.MeasureString(value, _normalFont)
							If columnIdx >= MultiColumns.系統名 _
							 And columnIdx <= MultiColumns.品番 Then
								'文字を左寄せで印刷
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(columnIdx).Left + (_normalFontWidth / 2), _
								 _currentY + _textTopSpace)
							Else
								'文字を中央揃えで印刷
								g.DrawString(value, _normalFont, Brushes.Black, _
								 printColumns(columnIdx).Center - (_textSize.Width / 2), _
								 _currentY + _textTopSpace)
							End If
						End If
					End If

					'罫線を印刷
					g.DrawLine( _
					 _linePen, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY, _
					 printColumns(columnIdx).Left + printColumns(columnIdx).Width, _
					 _currentY + _rowHeight)
				Next

				'印刷位置の更新
				_currentY += _rowHeight
			Next
#End Region

			' Closes the outer rectangle from the header top to the last row drawn, spanning the
			' full width between the two margins.
			_currentTableUnderLine = _currentY
			_currentX = _drawArea.Left + _drawArea.Width / 2 - _drawArea.Width * 3 / 8

			'印刷位置を元に戻す
			_currentY += _currentTableUnderLine

			'罫線を引く
			g.DrawRectangle( _
			 _linePen, _
			 printColumns(MultiColumns.左余白).Right, _
			 _currentTableTopLine, _
			 printColumns(MultiColumns.右余白).Left - printColumns(MultiColumns.左余白).Right, _
			 _currentTableUnderLine - _currentTableTopLine)

			g = Nothing
		End Sub

#End Region

	End Class
End Namespace
