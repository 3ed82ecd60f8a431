' Prints the equipment list as a landscape, multi-page document in which every page repeats a
' heading block and then fills rows with one tubing system after another until the page is full.
' PrintPageEventHandler measures the normal font and calls SetEquipmentList, SetControler and
' SetEquipmentListTitle in that order to draw the switch legend, the controller legend and the
' two-tier column header. It then calls SetEquipmentListDetails for each system from _systemIndex
' on. The drawing methods pass the pen position through _currentX and _currentY, pass table edges
' through _currentTableTopLine and _currentTableUnderLine, and reuse _textSize as scratch for
' every measurement. Paging depends on _systemIndex, _OutdoorIndex and _IndoorIndex keeping their
' values between PrintPage events, so a system cut off at the page bottom resumes on the next
' page, and DrawDipSwitch draws the switch pictures that encode addresses and unit counts.
Imports System.Drawing.Printing
Imports Belsara.DrawingObjects
Imports C1.Win.C1FlexGrid
Imports Belsara.DocumentObjects
Imports Talvato.SPGDS.ModuleGlobal
Imports Talvato.SpgGlobalModule

Namespace PrintObjects

    ''' <summary>
    ''' 機器一覧表の印刷クラス
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class PrintEquipmentList
		Inherits PrintDocumentBase

		''' <summary>
		''' ページヘッダー内文字列
		''' </summary>
		''' <remarks></remarks>
		Private Const _pageHeader As String = "E - "

		''' <summary>
		''' 印刷エリア(マージンを差し引いた領域)
		''' </summary>
		''' <remarks></remarks>
		Private _drawArea As RectangleF
		''' <summary>
		''' 文字列の縦横のサイズ
		''' </summary>
		''' <remarks></remarks>
		Private _textSize As SizeF
		''' <summary>
		''' 印刷位置(Y座標)
		''' </summary>
		''' <remarks></remarks>
		Private _currentY As Single
		''' <summary>
		''' 印刷位置(X座標)
		''' </summary>
		''' <remarks></remarks>
		Private _currentX As Single
		''' <summary>
		''' 通常サイズフォントの文字幅
		''' </summary>
		''' <remarks></remarks>
		Private _normalFontWidth As Single
		''' <summary>
		''' 通常サイズフォントの文字の高さ
		''' </summary>
		''' <remarks></remarks>
		Private _normalFontHeight As Single
		''' <summary>
		''' 通常サイズフォントの上部のあき
		''' </summary>
		''' <remarks></remarks>
		Private _normalFontTopSpace As Single
		''' <summary>
		''' 小文字フォントの文字幅
		''' </summary>
		''' <remarks></remarks>
		Private _FontWidth As Single
		''' <summary>
		''' 小文字フォントの文字の高さ
		''' </summary>
		''' <remarks></remarks>
		Private _FontHeight As Single
		''' <summary>
		''' テーブルの下線
		''' </summary>
		''' <remarks></remarks>
		Private _currentTableUnderLine As Single
		''' <summary>
		''' テーブルの表題の上端
		''' </summary>
		''' <remarks></remarks>
		Private _currentTableTopLine As Single
		''' <summary>
		''' 次の系統の印刷位置
		''' </summary>
		''' <remarks></remarks>
		Private _systemIndex As Integer = 0
		''' <summary>
		''' 次の室外機の印刷位置
		''' </summary>
		''' <remarks></remarks>
		Private _OutdoorIndex As Integer = 0
		''' <summary>
		''' 次の室内機の印刷位置
		''' </summary>
		''' <remarks></remarks>
		Private _IndoorIndex As Integer = 0

		''' <summary>
		''' Created empty in the constructor as an integer-keyed list of strings.
		''' </summary>
		Private _documentNames As SortedList(Of Integer, String) = Nothing

		''' <summary>
		''' 列挙型：機器一覧表のテーブルの表題の列
		''' </summary>
		''' <remarks></remarks>
		Private Enum TitleColumns
			''' <summary>
			''' 記号
			''' </summary>
			''' <remarks></remarks>
			記号 = 0
			''' <summary>
			''' 室外基板スイッチ名称
			''' </summary>
			''' <remarks></remarks>
			室外基板スイッチ名称
			''' <summary>
			''' 記号(次項)
			''' </summary>
			''' <remarks></remarks>
			記号２
			''' <summary>
			''' 室外基板スイッチ名称(次項)
			''' </summary>
			''' <remarks></remarks>
			室外基板スイッチ名称２
			''' <summary>
			''' 列挙体最大値
			''' </summary>
			''' <remarks></remarks>
			max = 室外基板スイッチ名称２
		End Enum

		''' <summary>
		''' 列挙型：機器一覧表のテーブルの列
		''' </summary>
		''' <remarks></remarks>
		Private Enum TableColumns
            ''' <summary>
            ''' 系統名
            ''' </summary>
            ''' <remarks></remarks>
            系統名 = 0
            ''' <summary>
            ''' 室外機_図番
            ''' </summary>
            ''' <remarks></remarks>
            室外機_図番
            ''' <summary>
            ''' 室外機_品番
            ''' </summary>
            ''' <remarks></remarks>
            室外機_品番
            ''' <summary>
            ''' 室外機_S1
            ''' </summary>
            ''' <remarks></remarks>
            S1
            ''' <summary>
            ''' 室外機_S3
            ''' </summary>
            ''' <remarks></remarks>
            S3
            ''' <summary>
            ''' 室外機_S2
            ''' </summary>
            ''' <remarks></remarks>
            S2
            ''' <summary>
            ''' 室外機_S5
            ''' </summary>
            ''' <remarks></remarks>
            S5
            ''' <summary>
            ''' 室外機_S4
            ''' </summary>
            ''' <remarks></remarks>
            S4
            ''' <summary>
            ''' 室外機_S6
            ''' </summary>
            ''' <remarks></remarks>
            S6
            ''' <summary>
            ''' 室外機_S10
            ''' </summary>
            ''' <remarks></remarks>
            S10
            ''' <summary>
            ''' 室内機_番号
            ''' </summary>
            ''' <remarks></remarks>
            室内機_番号
            ''' <summary>
            ''' 室内機_図番
            ''' </summary>
            ''' <remarks></remarks>
            室内機_図番
            ''' <summary>
            ''' 室内機_室名
            ''' </summary>
            ''' <remarks></remarks>
            室内機_室名
            ''' <summary>
            ''' 室内機_タイプ
            ''' </summary>
            ''' <remarks></remarks>
            室内機_タイプ
            ''' <summary>
            ''' 室内機_品番
            ''' </summary>
            ''' <remarks></remarks>
            室内機_品番
            ''' <summary>
            ''' コントローラ_システムコントローラ
            ''' </summary>
            ''' <remarks></remarks>
            コントローラ_SC
            ''' <summary>
            ''' コントローラ_スイッチ式集中コントローラー
            ''' </summary>
            ''' <remarks></remarks>
            コントローラ_MC
            ''' <summary>
            ''' コントローラ_インテリジェントコントローラー
            ''' </summary>
            ''' <remarks></remarks>
            コントローラ_IC
            ''' <summary>
            ''' 列挙体最大値
            ''' </summary>
            ''' <remarks></remarks>
            max = コントローラ_IC
        End Enum

        ''' <summary>
        ''' 列挙型：機器一覧表のテーブルの表題の列
        ''' </summary>
        ''' <remarks></remarks>
        Private Enum ControllerColumns
            ''' <summary>
            ''' 記号
            ''' </summary>
            ''' <remarks></remarks>
            記号 = 0
            ''' <summary>
            ''' コントローラ等の種類
            ''' </summary>
            ''' <remarks></remarks>
            コントローラ等の種類
            ''' <summary>
            ''' 品番
            ''' </summary>
            ''' <remarks></remarks>
            品番
            ''' <summary>
            ''' 列挙体最大値
            ''' </summary>
            ''' <remarks></remarks>
            max = 品番
        End Enum

        ''' <summary>
        ''' Set once in the constructor and read by SetControler and SetEquipmentListTitle. When it
        ''' is True, the second controller row uses resource texts 19 and 23 and the
        ''' "multi_controller" image. When it is False, those places use literal strings and the
        ''' "onoff_controller" image.
        ''' </summary>
        Private _multiControllerIncluded As Boolean = False

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="root">データの保持、相互参照を行うRootオブジェクト</param>
        ''' <remarks></remarks>
		Public Sub New(ByVal root As Root)

			' The base class receives the root and the document title text. _pd, _document, _root,
			' the fonts and _linePen used below all come from PrintDocumentBase.
			MyBase.New(root, root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表))

			' The list must exist before any page is printed, because the field starts as Nothing.
			_documentNames = New SortedList(Of Integer, String)

            ' Landscape is required because the detail table divides the full drawing width into
            ' 71 parts across 18 columns. A portrait page would make the narrow switch and
            ' controller columns too small for their images.
            _pd.DefaultPageSettings.Landscape = True

            ' The loop stops at the first controller whose Type is
            ' MultiControllerKeys.MultiController. If the document has no such controller,
            ' including when it has no multi controllers at all, the flag stays False.
            For Each controller As Belsara.DocumentObjects.MultiController In Me._document.MultiControllers
                If controller.Type = MultiControllerKeys.MultiController Then
                    _multiControllerIncluded = True
                    Exit For
                End If
            Next


        End Sub

        ''' <summary>
        ''' 機器一覧表の印刷イベントハンドラー
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub PrintPageEventHandler(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

			' The system currently being printed. It is fetched by index on each loop pass so that
			' the loop can resume mid-list on a later page.
			Dim ts As Belsara.DocumentObjects.TubingSystem

			' The margin-reduced area is fetched again on every page, so every position below is
			' relative to this page's settings.
			_drawArea = Me.GetDrawArea(e)

			' The counter is incremented before any drawing, so the first page shows "E - 1" in
			' the header built by SetEquipmentList.
			Me._pageNumber += 1

			' The width and height of "M" in the normal font act as the unit for row height,
			' padding and indents throughout the class. The top padding is 15% of that height. For
			' example, a height of 20 gives _normalFontTopSpace 3.
			_textSize = e.Graphics.MeasureString("M", Me._normalFont)
			_normalFontWidth = _textSize.Width
			_normalFontHeight = _textSize.Height
			_normalFontTopSpace = _textSize.Height * 0.15F

			' These three calls must run in this order. SetControler reads the table top and
			' bottom lines that SetEquipmentList leaves in the fields. SetEquipmentListTitle
			' starts from the _currentY that SetControler leaves and then overwrites both
			' table-line fields for the detail area.
			Me.SetEquipmentList(e)
			Me.SetControler(e)
			Me.SetEquipmentListTitle(e)

			' The loop variable is the field itself, so the loop starts at the system where the
			' previous page stopped. When the loop runs to completion, VB leaves the field at
			' Count.
			For Me._systemIndex = _systemIndex To _document.TubingSystems.Count - 1
				ts = _document.TubingSystems.ItemAt(_systemIndex)
				' A False result means the page bottom was reached inside this system.
				' _systemIndex, _OutdoorIndex and _IndoorIndex are left unchanged, so the next
				' PrintPage event redraws the headings and continues this same system.
				If SetEquipmentListDetails(e, ts) = False Then
					e.HasMorePages = True
					Exit Sub
				End If

                ' These indexes are reset only after a system has printed completely, so the next
                ' system starts at its first outdoor and indoor unit.
                _OutdoorIndex = 0
                _IndoorIndex = 0

            Next
			' The page count is refreshed only in preview mode, once the last page has been
			' produced.
			If _outputMode = OutputModes.Preview Then
				Me.PerformPageCountRefresh()
			End If
			' Resetting the index lets a later print or preview run of the same object start again
			' from the first system.
			_systemIndex = 0
			e.HasMorePages = False

		End Sub

		''' <summary>
		''' 機器一覧表の表題を印刷する
		''' </summary>
		''' <param name="e"></param>
		''' <remarks></remarks>
		Private Sub SetEquipmentList(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

			' The graphics object comes from the event arguments. Setting it to Nothing at the end
			' only clears the local reference.
			Dim g As Graphics
			g = e.Graphics

			Dim text As String = ""

			' The block starts at the top of the drawing area. The document title is centred
			' horizontally using its own measured width in the DrawString call below.
			Me._currentY = _drawArea.Top
			Me._currentX = _drawArea.Left + _drawArea.Width / 2 - Me._textSize.Width / 2

			text = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 1)
			Me._textSize = g.MeasureString(text, Me._titleFont)
			g.DrawString(text _
						 , Me._titleFont _
						 , Brushes.Black _
						 , _drawArea.Left + _drawArea.Width / 2 - Me._textSize.Width / 2 _
						 , Me._drawArea.Top _
						 )
			' The header line is moved back up by its own height after dropping below the title,
			' so its bottom edge lines up with the bottom of the title. It is drawn flush with the
			' right edge of the drawing area.
			_currentY += _textSize.Height
			' The header text is formatted from the subject name and the page label, which is
			' _pageHeader followed by the page number, for example "E - 3".
			text = Me._root.TextManager.GetFormattedText(TextResourceKeys.印刷_機器一覧表_ヘッダー, Me._root.ActiveDocument.Properties.SubjectName, _pageHeader & Me._pageNumber.ToString)
			Me._textSize = g.MeasureString(text, Me._normalFont)
			_currentY -= _textSize.Height
			Me._currentX = _drawArea.Right - Me._textSize.Width
			g.DrawString(text, Me._normalFont, Brushes.Black, Me._currentX, Me._currentY)

			' The switch legend table starts one padding below the header line. Its top is stored
			' for SetControler, which draws its own table at the same height.
			Me._currentY += Me._textSize.Height + Me._normalFontTopSpace
			Me._currentTableTopLine = Me._currentY
			' Every legend column's Left starts at _drawArea.Left, and drawing adds _currentX on
			' top. The table therefore begins at _drawArea.Left plus one fifth of the width,
			' measured from _currentX. With Left 20 and Width 1000, _currentX is 220 and the table
			' spans from 240 to 740.
			Me._currentX = Me._drawArea.Left + Me._drawArea.Width * 1 / 5

			Dim title As String
			'テーブルの行の幅を設定するためのリスト
			Dim Columns As New SortedList(Of TitleColumns, ColumnInfo)
			' Each ColumnInfo starts at the previous column's Left plus Width, so the columns are
			' laid end to end.
			Dim ColumnInfo As ColumnInfo

			'記号
			ColumnInfo = New ColumnInfo(Me._drawArea.Left, Me._drawArea.Width / 2 * 0.1)
			Columns.Add(TitleColumns.記号, ColumnInfo)
			'室外基板スイッチ名称
			ColumnInfo = New ColumnInfo(ColumnInfo.Left + ColumnInfo.Width, Me._drawArea.Width / 2 * 0.4)
			Columns.Add(TitleColumns.室外基板スイッチ名称, ColumnInfo)
			'記号
			ColumnInfo = New ColumnInfo(ColumnInfo.Left + ColumnInfo.Width, Me._drawArea.Width / 2 * 0.1)
			Columns.Add(TitleColumns.記号２, ColumnInfo)
			'室外基板スイッチ名称
			ColumnInfo = New ColumnInfo(ColumnInfo.Left + ColumnInfo.Width, Me._drawArea.Width / 2 * 0.4)
			Columns.Add(TitleColumns.室外基板スイッチ名称２, ColumnInfo)


			' The first row draws the column captions, each centred in its column. Both symbol
			' columns use caption text 2 and both name columns use text 6.
			For i As TitleColumns = 0 To TitleColumns.max

				Select Case i
					Case TitleColumns.記号
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 2)
					Case TitleColumns.室外基板スイッチ名称
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 6)
					Case TitleColumns.記号２
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 2)
					Case TitleColumns.室外基板スイッチ名称２
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 6)
				End Select
				Me._textSize = g.MeasureString(title, Me._normalFont)
				g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(i).Center - Me._textSize.Width / 2, Me._currentY + _normalFontTopSpace)
				' A divider is drawn only to the right of the first three columns. The last
				' column's right edge is the side of the outer rectangle drawn at the end.
				If i < TitleColumns.室外基板スイッチ名称２ Then
					g.DrawLine(Me._linePen _
					  , Me._currentX + Columns.Item(i).Left + Columns.Item(i).Width _
					  , Me._currentY _
					  , Me._currentX + Columns.Item(i).Left + Columns.Item(i).Width _
					  , Me._currentY + Me._textSize.Height + Me._normalFontTopSpace _
					  )
				End If
			Next

			' This horizontal line separates the caption row from the three-line content row. Its
			' right end works out to _currentX plus _drawArea.Left plus half the width, the same
			' right edge as the outer rectangle.
			Me._currentY += Me._textSize.Height + Me._normalFontTopSpace
			g.DrawLine(Me._linePen _
						, Me._currentX + Me._drawArea.Left _
						, Me._currentY _
						, Me._drawArea.Left * 2 + Me._drawArea.Width * 1 / 5 + _drawArea.Width * 1 / 2 _
						, Me._currentY _
						)

			' The content row is fixed at three normal text lines. The first two columns hold
			' three vbCrLf-joined texts, while the last two hold only two.
			Dim TitleImageHeight As Single
			TitleImageHeight = Me._normalFontHeight * 3

			For i As TitleColumns = 0 To TitleColumns.max


				Select Case i
					Case TitleColumns.記号
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 3) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 4) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 5)
					Case TitleColumns.室外基板スイッチ名称
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 7) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 8) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 9)
					Case TitleColumns.記号２
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 11) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 12)
					Case TitleColumns.室外基板スイッチ名称２
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 14) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 15)
				End Select
                ' Symbol columns are centred. Name columns are left-aligned, indented by one
                ' character width from the column's Left.
                If i = TitleColumns.記号 Or i = TitleColumns.記号２ Then
                    Me._textSize = g.MeasureString(title, Me._normalFont)
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(i).Center - Me._textSize.Width / 2, Me._currentY + _normalFontTopSpace)
                Else
                    Me._textSize = g.MeasureString(title, Me._normalFont)
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(i).Left + _normalFontWidth, Me._currentY + _normalFontTopSpace)
                End If

                Dim DipSwicthLeftMerge As Single
                DipSwicthLeftMerge = 0

                ' Each column gets a full-height divider, including the last. The last one falls
                ' on the outer rectangle's right side.
                g.DrawLine(Me._linePen _
                      , Me._currentX + Columns.Item(i).Left + Columns.Item(i).Width _
                      , Me._currentY - Me._normalFontTopSpace _
                      , Me._currentX + Columns.Item(i).Left + Columns.Item(i).Width _
                      , Me._currentY + TitleImageHeight + Me._normalFontTopSpace _
                      )

			Next

			Me._currentY += TitleImageHeight + Me._normalFontTopSpace

			' The bottom of this table is stored in _currentTableUnderLine. SetControler draws its
			' own dividers down to this line and closes its rectangle at it, so both legend tables
			' end at the same height.
			Me._currentTableUnderLine = Me._currentY
			g.DrawRectangle(Me._linePen, Me._currentX + Me._drawArea.Left _
						, Me._currentTableTopLine _
						, Me._drawArea.Width / 2 _
						, Me._currentTableUnderLine - Me._currentTableTopLine _
						)

			g = Nothing
		End Sub

        ''' <summary>
        ''' コントローラー設置表を印刷する
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub SetControler(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            Dim g As Graphics
            g = e.Graphics

            Dim text As String = ""

            ' The controller legend shares the switch legend's top line. It occupies the rightmost
            ' fifth of the drawing area, starting at _drawArea.Right minus one fifth of the width.
            Me._currentY = Me._currentTableTopLine
            Me._currentX = _drawArea.Right - _drawArea.Width * 1 / 5

            Dim title As String
            'テーブルの行の幅を設定するためのリスト
            Dim Columns As New SortedList(Of ControllerColumns, ColumnInfo)
            ' All three ColumnInfo entries are given the same Left, so only their widths are used.
            ' Horizontal positions below are built by adding the widths of the preceding columns
            ' to _currentX.
            Dim ColumnInfo As ColumnInfo

            '記号
            ColumnInfo = New ColumnInfo(Me._drawArea.Left, Me._drawArea.Width / 5 * 0.15)
            Columns.Add(ControllerColumns.記号, ColumnInfo)
            'コントロー等の種類
            ColumnInfo = New ColumnInfo(Me._drawArea.Left, Me._drawArea.Width / 5 * 0.52)
            Columns.Add(ControllerColumns.コントローラ等の種類, ColumnInfo)
            '品番
            ColumnInfo = New ColumnInfo(Me._drawArea.Left, Me._drawArea.Width / 5 * 0.33)
            Columns.Add(ControllerColumns.品番, ColumnInfo)


            For i As ControllerColumns = 0 To ControllerColumns.max

                Select Case i
                    Case ControllerColumns.記号
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 16)
                    Case ControllerColumns.コントローラ等の種類
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 17)
                    Case ControllerColumns.品番
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 21)
                End Select
                Me._textSize = g.MeasureString(title, Me._normalFont)
                ' Each caption is centred inside its own column. The offset of a column is the sum
                ' of the widths of the columns before it.
                If (i = ControllerColumns.記号) Then
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(i).Width / 2 - Me._textSize.Width / 2, Me._currentY + _normalFontTopSpace)
                ElseIf i = ControllerColumns.コントローラ等の種類 Then
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(i).Width / 2 - Me._textSize.Width / 2, Me._currentY + _normalFontTopSpace)
                Else
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(ControllerColumns.コントローラ等の種類).Width + Columns.Item(i).Width / 2 - Me._textSize.Width / 2, Me._currentY + _normalFontTopSpace)
                End If
                ' Only the first two columns get a divider in the caption row. The third column's
                ' right side is the rectangle's edge.
                If (i = ControllerColumns.記号) Then
                    g.DrawLine(Me._linePen, Me._currentX + Columns.Item(i).Width, Me._currentY, Me._currentX + Columns.Item(i).Width, Me._currentY + Me._textSize.Height + Me._normalFontTopSpace)
                ElseIf i = ControllerColumns.コントローラ等の種類 Then
                    g.DrawLine(Me._linePen, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(i).Width, Me._currentY, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(i).Width, Me._currentY + Me._textSize.Height + Me._normalFontTopSpace)
                End If
            Next

            ' The caption row height here is based on _normalFontHeight, not on the measured
            ' caption, so all captions share one row height.
            Me._currentY += Me._normalFontHeight + Me._normalFontTopSpace
            g.DrawLine(Me._linePen _
                        , Me._currentX _
                        , Me._currentY _
                        , Me._drawArea.Right _
                        , Me._currentY _
                        )

            For i As ControllerColumns = 0 To ControllerColumns.max

                Select Case i
                    Case ControllerColumns.記号
                        ' This text only provides a measurement. The symbol column draws three
                        ' images instead of text.
                        title = "P" & vbCrLf & "P" & vbCrLf & "P"
                    Case ControllerColumns.コントローラ等の種類
                        ' When no multi controller is included, the middle line of the type column
                        ' and of the model column is a literal string instead of resource texts 19
                        ' and 23.
                        If _multiControllerIncluded = True Then
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 18) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 19) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 20)
                        Else
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 18) + vbCrLf + "ON/OFF集中コントローラー" + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 20)
                        End If
                    Case ControllerColumns.品番
                        If _multiControllerIncluded = True Then
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 22) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 23) + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 24)
                        Else
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 22) + vbCrLf + "CZ-10AN3" + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 24)
                        End If
                End Select
                Me._textSize = g.MeasureString(title, Me._normalFont)
                If (i = ControllerColumns.記号) Then

                    Dim TitleImageHeight As Single
                    ' Each icon is a square 0.9 of a text line high. Icon n is drawn n
                    ' icon-heights below the row top, so the three icons stack in the order
                    ' system, multi or on/off, and intelligent.
                    TitleImageHeight = Me._normalFontHeight * 0.9

                    Dim _surface As Image = Nothing
                    For n As Integer = 0 To 2
                        Select Case n
                            Case 0
                                _surface = Me._root.ImageManager.GetImage("system_controller")
                            Case 1
                                If _multiControllerIncluded = True Then
                                    _surface = Me._root.ImageManager.GetImage("multi_controller")
                                Else
                                    _surface = Me._root.ImageManager.GetImage("onoff_controller")
                                End If
                            Case 2
                                _surface = Me._root.ImageManager.GetImage("intelligent_controller")
                        End Select
                        ' GetImage may return Nothing, and in that case the slot is left blank
                        ' instead of failing the page.
                        If _surface IsNot Nothing Then
                            g.DrawImage(_surface, Me._currentX + (Columns.Item(ControllerColumns.記号).Width - TitleImageHeight) / 2, Me._currentY + _normalFontTopSpace + n * TitleImageHeight, TitleImageHeight, TitleImageHeight)
                        End If

                    Next


                ElseIf i = ControllerColumns.コントローラ等の種類 Then
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Me._normalFontWidth, Me._currentY + _normalFontTopSpace)
                Else
                    g.DrawString(title, Me._normalFont, Brushes.Black, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(ControllerColumns.コントローラ等の種類).Width + Me._normalFontWidth, Me._currentY + _normalFontTopSpace)
                End If

                If (i = ControllerColumns.記号) Then
                    ' The dividers in the content row run down to _currentTableUnderLine from
                    ' SetEquipmentList. They do not depend on this table's own text height.
                    g.DrawLine(Me._linePen, Me._currentX + Columns.Item(i).Width, Me._currentY, Me._currentX + Columns.Item(i).Width, Me._currentTableUnderLine)
                ElseIf i = ControllerColumns.コントローラ等の種類 Then
                    g.DrawLine(Me._linePen, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(i).Width, Me._currentY, Me._currentX + Columns.Item(ControllerColumns.記号).Width + Columns.Item(i).Width, Me._currentTableUnderLine)
                End If


            Next

            ' _currentY ends at the shared bottom line. SetEquipmentListTitle starts from here.
            Me._currentY = Me._currentTableUnderLine

            g.DrawRectangle(Me._linePen, Me._currentX _
                        , Me._currentTableTopLine _
                        , Me._drawArea.Width / 5 _
                        , Me._currentTableUnderLine - Me._currentTableTopLine _
                        )

            g = Nothing
        End Sub


        ''' <summary>
        ''' 機器一覧表のテーブルの見出しを印刷する
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub SetEquipmentListTitle(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

			Dim g As Graphics
			g = e.Graphics

			Dim title As String = ""
            
            Dim TitleImageHeight As Single

            ' Two paddings below the legend tables, the detail header begins. Its top replaces the
            ' legend top line in _currentTableTopLine.
            Me._currentY += Me._normalFontTopSpace * 2

			Me._currentTableTopLine = Me._currentY
			Me._currentX = Me._drawArea.Left

			'テーブルの行の幅を設定するためのリスト
			Dim Columns As New SortedList(Of TableColumns, ColumnInfo)
			Dim ColumnInfo As ColumnInfo

			'系統名
			ColumnInfo = New ColumnInfo(Me._drawArea.Left, Me._drawArea.Width * 7.75 / 71)
			Columns.Add(TableColumns.系統名, ColumnInfo)

            ' Each column starts at the previous column's Right. Any width change here must be
            ' repeated in SetEquipmentListDetails, which builds the same column list again so that
            ' the rows line up with this header.
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 4.2 / 71)
            Columns.Add(TableColumns.室外機_図番, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 7 / 71)
            Columns.Add(TableColumns.室外機_品番, ColumnInfo)
			ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 3.1 / 71)
			Columns.Add(TableColumns.S1, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2.3 / 71)
            Columns.Add(TableColumns.S3, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 3.1 / 71)
            Columns.Add(TableColumns.S2, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2.3 / 71)
            Columns.Add(TableColumns.S5, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2 / 71)
            Columns.Add(TableColumns.S4, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2.3 / 71)
            Columns.Add(TableColumns.S6, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 6 / 71)
            Columns.Add(TableColumns.S10, ColumnInfo)

            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1.5 / 71)
            Columns.Add(TableColumns.室内機_番号, ColumnInfo)

			ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 4.2 / 71)
			Columns.Add(TableColumns.室内機_図番, ColumnInfo)

			ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 7.75 / 71)
			Columns.Add(TableColumns.室内機_室名, ColumnInfo)

			ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 9.25 / 71)
			Columns.Add(TableColumns.室内機_タイプ, ColumnInfo)

			ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 5.25 / 71)
			Columns.Add(TableColumns.室内機_品番, ColumnInfo)

			ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1 / 71)
            Columns.Add(TableColumns.コントローラ_SC, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1 / 71)
            Columns.Add(TableColumns.コントローラ_MC, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1 / 71)
            Columns.Add(TableColumns.コントローラ_IC, ColumnInfo)

			' The header has two bands, each one text line plus one padding high. The upper band
			' holds group labels that span several columns, and the lower band holds each column's
			' own label. The system-name column spans both bands.
			For i As TableColumns = 0 To TableColumns.max

				Select Case i
					Case TableColumns.系統名
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 26)
					Case TableColumns.室外機_図番
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 28)
                    Case TableColumns.室外機_品番
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 29)
                    Case TableColumns.S1
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 31)
                    Case TableColumns.S3
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 32)
                    Case TableColumns.S2
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 33)
                    Case TableColumns.S5
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 34)
                    Case TableColumns.S4
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 35)
                    Case TableColumns.S6
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 36)
                    Case TableColumns.S10
                        title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 37)
                    Case TableColumns.室内機_番号
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 39)
					Case TableColumns.室内機_図番
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 40)
					Case TableColumns.室内機_室名
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 41)
					Case TableColumns.室内機_タイプ
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 42)
					Case TableColumns.室内機_品番
						title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 43)
				End Select

				Me._textSize = g.MeasureString(title, Me._normalFont)
                Select Case i
                    ' The three controller columns show an icon in the lower band instead of a
                    ' label. The icon is centred in its column, and its size is 0.9 of a text
                    ' line.
                    Case TableColumns.コントローラ_SC, TableColumns.コントローラ_MC, TableColumns.コントローラ_IC
                        TitleImageHeight = Me._normalFontHeight * 0.9

                        Dim _surface As Image = Nothing
                        Select Case i
                            Case TableColumns.コントローラ_SC
                                _surface = Me._root.ImageManager.GetImage("system_controller")
                            Case TableColumns.コントローラ_MC
                                If _multiControllerIncluded = True Then
                                    _surface = Me._root.ImageManager.GetImage("multi_controller")
                                Else
                                    _surface = Me._root.ImageManager.GetImage("onoff_controller")
                                End If
                            Case TableColumns.コントローラ_IC
                                _surface = Me._root.ImageManager.GetImage("intelligent_controller")
                        End Select
                        If _surface IsNot Nothing Then
                            g.DrawImage(_surface, Columns.Item(i).Left + (Columns.Item(i).Width - TitleImageHeight) / 2, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace * 2, TitleImageHeight, TitleImageHeight)
                        End If

                        ' When the loop reaches the first controller column, it draws the group's
                        ' left divider in the upper band. It also centres group label 44 over the
                        ' span from this column's Left to the intelligent-controller column's
                        ' Right.
                        If i = TableColumns.コントローラ_SC Then
                            g.DrawLine(Me._linePen, Me._currentX, Me._currentY, Me._currentX, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace)

                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 44)
                            Me._textSize = g.MeasureString(title, Me._normalFont)
                            g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Left + (Columns.Item(TableColumns.コントローラ_IC).Right - Columns.Item(i).Left) / 2 - Me._textSize.Width / 2, Me._currentY + Me._normalFontTopSpace)
                        End If


                    Case Else

                        ' The system-name label is placed half a line lower than the others, which
                        ' puts it roughly across both bands.
                        If i = TableColumns.系統名 Then
                            g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Center - Me._textSize.Width / 2, Me._currentY + Me._normalFontHeight / 2 + Me._normalFontTopSpace * 2)
                        ElseIf i >= TableColumns.室外機_図番 Then
                            g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Center - Me._textSize.Width / 2, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace * 2)
                            ' The columns that begin a group get a divider in the upper band at
                            ' _currentX, which at this point is the Right of the previous column.
                            ' These are outdoor drawing number, S1 and indoor number.
                            If i = TableColumns.室外機_図番 Or i = TableColumns.S1 Or i = TableColumns.室内機_番号 Or i = TableColumns.コントローラ_SC Then
                                g.DrawLine(Me._linePen, Me._currentX, Me._currentY, Me._currentX, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace)
                                ' Label 27 is centred across the two outdoor columns, drawing
                                ' number and model. The horizontal line under the upper band
                                ' starts here and runs to the right edge, so it spans every group
                                ' but not the system-name column.
                                If i = TableColumns.室外機_図番 Then
                                    title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 27)
                                    Me._textSize = g.MeasureString(title, Me._normalFont)
                                    g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Left + (Columns.Item(i).Width + Columns.Item(TableColumns.室外機_品番).Width) / 2 - Me._textSize.Width / 2, Me._currentY + Me._normalFontTopSpace)
                                    g.DrawLine(Me._linePen, Me._currentX, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace, _drawArea.Right, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace)

                                ElseIf i = TableColumns.S1 Then
                                    title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 30)
                                    Me._textSize = g.MeasureString(title, Me._normalFont)
                                    ' Label 30 is centred across the seven switch columns, from
                                    ' S1's Left to S10's Right.
                                    g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Left + (Columns.Item(TableColumns.S10).Right - Columns.Item(i).Left) / 2 - Me._textSize.Width / 2, Me._currentY + Me._normalFontTopSpace)

                                ElseIf i = TableColumns.室内機_番号 Then
                                    title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 38)
                                    Me._textSize = g.MeasureString(title, Me._normalFont)
                                    ' Label 38 is centred across the five indoor columns, from the
                                    ' number column to the model column.
                                    g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Left + (Columns.Item(TableColumns.室内機_品番).Right - Columns.Item(i).Left) / 2 - Me._textSize.Width / 2, Me._currentY + Me._normalFontTopSpace)

                                ElseIf i = TableColumns.コントローラ_SC Then
                                    title = Me._root.TextManager.GetText(TextResourceKeys.印刷_機器一覧表, TestResourceOffsetKeys.Base, 44)
                                    Me._textSize = g.MeasureString(title, Me._normalFont)
                                    g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Left + (Columns.Item(TableColumns.コントローラ_IC).Right - Columns.Item(i).Left) / 2 - Me._textSize.Width / 2, Me._currentY + Me._normalFontTopSpace)

                                End If
                            End If
                        Else
                            g.DrawString(title, Me._normalFont, Brushes.Black, Columns.Item(i).Center - Me._textSize.Width / 2, Me._normalFontHeight + Me._normalFontTopSpace)
                        End If
                End Select


                ' _currentX moves to this column's right edge and is then used by the next
                ' iteration's group divider. The per-column divider is drawn only in the lower
                ' band, and the last column relies on the outer rectangle.
                If i < TableColumns.max Then
                    Me._currentX = Columns.Item(i).Right
                    g.DrawLine(Me._linePen, Me._currentX, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace, Me._currentX, Me._currentY + Me._normalFontHeight * 2 + Me._normalFontTopSpace * 2)
                End If
            Next

			' The header is two bands high. The resulting bottom line becomes the top from which
			' SetEquipmentListDetails draws the first row.
			Me._currentY += Me._normalFontHeight * 2 + Me._normalFontTopSpace * 2
            Me._currentTableUnderLine = Me._currentY
            g.DrawRectangle(Me._linePen, _drawArea.Left _
                        , Me._currentTableTopLine _
                        , _drawArea.Width _
                        , Me._currentTableUnderLine - Me._currentTableTopLine _
                        )

            g = Nothing
        End Sub

        ''' <summary>
        ''' 機器一覧表のテーブルを印刷する
        ''' </summary>
        ''' <param name="e"></param>
        ''' <param name="ts"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function SetEquipmentListDetails(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal ts As TubingSystem) As Boolean

			Dim g As Graphics
			g = e.Graphics

            Dim text As String = ""

			' TopY is the top of this system's block. The outdoor and indoor lists both start from
			' it, and the row frame is drawn from it.
			Dim TopY As Single
			TopY = Me._currentY

            Dim CopyCurrentX As Single = 0

			Dim Columns As SortedList(Of TableColumns, ColumnInfo)

            Dim ColumnInfo As ColumnInfo

			Dim IndoorCount As Integer = 0
			Dim OutdoorCount As Integer = 0

			Dim rect As RectangleF

			Dim returnvalue As Boolean = True

			' NoWrap with EllipsisCharacter keeps every cell on one line. Text wider than its
			' rectangle is cut off with an ellipsis.
			Dim sf As StringFormat
			sf = New StringFormat()
			sf.FormatFlags = StringFormatFlags.NoWrap
			sf.Trimming = StringTrimming.EllipsisCharacter

            Dim FontWidth As Single
            ' FontWidth is the side length of the square address-switch image. It equals a text
            ' line height minus one padding.
            FontWidth = _normalFontHeight - _normalFontTopSpace

            ' The first row begins one padding below the header's bottom line, or below the
            ' previous system's frame.
            Me._currentY += Me._normalFontTopSpace

            Columns = New SortedList(Of TableColumns, ColumnInfo)
            ' Two 7-point fonts are scaled by GetFontRate and disposed at the end of the method.
            ' F01Font is used for drawing numbers, and F02Font for the system name, room name,
            ' type and model.
            Dim F01Font As New System.Drawing.Font("MS Gothic", 7 * GetFontRate())
            Dim F02Font As New System.Drawing.Font("MS PGothic", 7 * GetFontRate())


            ' This column list must match the one in SetEquipmentListTitle, or the rows will not
            ' line up under the header.
            ColumnInfo = New ColumnInfo(Me._drawArea.Left, Me._drawArea.Width * 7.75 / 71)
            Columns.Add(TableColumns.系統名, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 4.2 / 71)
            Columns.Add(TableColumns.室外機_図番, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 7 / 71)
            Columns.Add(TableColumns.室外機_品番, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 3.1 / 71)
            Columns.Add(TableColumns.S1, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2.3 / 71)
            Columns.Add(TableColumns.S3, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 3.1 / 71)
            Columns.Add(TableColumns.S2, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2.3 / 71)
            Columns.Add(TableColumns.S5, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2 / 71)
            Columns.Add(TableColumns.S4, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 2.3 / 71)
            Columns.Add(TableColumns.S6, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 6 / 71)
            Columns.Add(TableColumns.S10, ColumnInfo)

            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1.5 / 71)
            Columns.Add(TableColumns.室内機_番号, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 4.2 / 71)
            Columns.Add(TableColumns.室内機_図番, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 7.75 / 71)
            Columns.Add(TableColumns.室内機_室名, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 9.25 / 71)
            Columns.Add(TableColumns.室内機_タイプ, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 5.25 / 71)
            Columns.Add(TableColumns.室内機_品番, ColumnInfo)

            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1 / 71)
            Columns.Add(TableColumns.コントローラ_SC, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1 / 71)
            Columns.Add(TableColumns.コントローラ_MC, ColumnInfo)
            ColumnInfo = New ColumnInfo(ColumnInfo.Right, Me._drawArea.Width * 1 / 71)
            Columns.Add(TableColumns.コントローラ_IC, ColumnInfo)

            ' The system name is drawn on every page the system appears on, continuation pages
            ' included. The fixed Y offset here is the one also used for the other F02Font cells.
            rect = New System.Drawing.RectangleF(Columns.Item(TableColumns.系統名).Left + _normalFontWidth / 4 _
                                                                   , Me._currentY + 1.1428571428571428 _
                                                                   , Columns.Item(TableColumns.系統名).Width - _normalFontWidth / 4 _
                                                                   , Me._normalFontHeight _
                                                                   )

            g.DrawString(ts.Text, F02Font, Brushes.Black, rect, sf)

            ' A system with no outdoor and no indoor units still gets a one-row frame, because
            ' OutdoorCount is forced to 1 for the height calculation below.
            If ts.OutdoorUnits.Count = 0 And ts.IndoorUnits.Count = 0 Then
                OutdoorCount = 1
            Else

                ' These are the width and height of one DIP switch cell: half a character width,
                ' and a text line minus two paddings plus 1.
                Dim hankei As Single
                hankei = _normalFontWidth / 2

                Dim diameter As Single
                diameter = Me._normalFontHeight - Me._normalFontTopSpace * 2 + 1

                ' The field is used as the loop variable so that a page break resumes at the unit
                ' that did not fit. After the loop finishes, the field equals Count, so on a
                ' continuation page for the indoor side no outdoor rows are drawn again.
                For Me._OutdoorIndex = _OutdoorIndex To ts.OutdoorUnits.Count - 1

                    Dim outdoor As OutdoorUnit

                    ' A row is drawn only if one and a half lines still fit above the page bottom.
                    ' Otherwise the method reports False so that the caller requests another page,
                    ' but it still goes on to the indoor list and the frame.
                    If Me._currentY + Me._normalFontHeight * 1.5 > Me._drawArea.Bottom Then
                        returnvalue = False
                        Exit For
                    End If

                    outdoor = ts.OutdoorUnits.ItemAt(_OutdoorIndex)
                    OutdoorCount = OutdoorCount + 1

                    ' The address switches S3, S4, S5, S6 and the PAC form of S2 are drawn only
                    ' when this flag is True. The flag is True when the unit has no master or when
                    ' the master's Division.MainUnitKey is 0.
                    Dim isFirstColumn As Boolean = True
                    If outdoor.Master IsNot Nothing Then
                        isFirstColumn = (outdoor.Master.Division.MainUnitKey = 0)
                    End If

                    ' Only the outdoor columns are processed here, from drawing number to S10. The
                    ' switch columns get fixed names that are used for measuring, and only the
                    ' drawing-number and model texts are printed.
                    For j As TableColumns = TableColumns.室外機_図番 To TableColumns.S10

                        Select Case j

                            Case TableColumns.室外機_図番
                                text = outdoor.DrawingNumber

                            Case TableColumns.室外機_品番
                                ' A unit without a master prints an empty model cell.
                                text = If(outdoor.Master IsNot Nothing, outdoor.Master.ModelName, "")

                            Case TableColumns.S1
                                text = "S1"
                            Case TableColumns.S3
                                text = "S3"
                            Case TableColumns.S2
                                text = "S2"
                            Case TableColumns.S5
                                text = "S5"
                            Case TableColumns.S4
                                text = "S4"
                            Case TableColumns.S6
                                text = "S6"
                            Case TableColumns.S10
                                text = "S10"


                        End Select

                        Me._textSize = g.MeasureString(text, Me._normalFont)

                        Select Case j
                            Case TableColumns.室外機_図番
                                Dim BASE_rect As New System.Drawing.RectangleF
                                BASE_rect = New System.Drawing.RectangleF( _
                                        Columns.Item(j).Left + _normalFontWidth / 2 _
                                        , Me._currentY _
                                        , Columns.Item(j).Width - _normalFontWidth _
                                        , Me._normalFontHeight _
                                        )

                                Dim F01_rect As New System.Drawing.RectangleF

                                ' The drawing number is drawn in F01Font in a rectangle indented
                                ' by a quarter character and nudged down by a small fixed amount.
                                ' That offset differs from the one used for F02Font cells.
                                F01_rect = New System.Drawing.RectangleF(Columns.Item(j).Left + _normalFontWidth / 4 _
                                    , Me._currentY + 1.3333333333333333 _
                                    , Columns.Item(j).Width - _normalFontWidth / 4 _
                                    , Me._normalFontHeight _
                                    )
                                g.DrawString(text, F01Font, Brushes.Black, F01_rect, sf)

                            Case TableColumns.室外機_品番
                                Dim BASE_rect As New System.Drawing.RectangleF
                                BASE_rect = New System.Drawing.RectangleF( _
                                        Columns.Item(j).Left + _normalFontWidth / 2 _
                                        , Me._currentY _
                                        , Columns.Item(j).Width - _normalFontWidth _
                                        , Me._normalFontHeight _
                                        )

                                Dim F02_rect As New System.Drawing.RectangleF

                                F02_rect = New System.Drawing.RectangleF(Columns.Item(j).Left + _normalFontWidth / 4 _
                                    , Me._currentY + 1.1428571428571428 _
                                    , Columns.Item(j).Width - _normalFontWidth / 4 _
                                    , Me._normalFontHeight _
                                    )
                                g.DrawString(text, F02Font, Brushes.Black, F02_rect, sf)

                            Case TableColumns.S1
                                ' For GHP systems, S1 shows the number of indoor units in 5 binary
                                ' switches. For example, 6 units gives 00110, so switches 1 and 2
                                ' are up. Only the low 5 bits can appear.
                                If ts.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                                    Me.DrawDipSwitch(e, Columns(j).Left, Me._currentY, ts.IndoorUnits.Count, 5, hankei, diameter)
                                End If
                            Case TableColumns.S3
                                If isFirstColumn Then
                                    If ts.OutdoorUnitDivision.Type = EnergyTypes.PAC Then
                                        ' For PAC systems, S3 shows the tens digit of
                                        ' SystemAddress in 2 switches, and the ones digit appears
                                        ' in S2. For example, address 23 gives 2 here (switch 1
                                        ' up) and "3" in S2.
                                        Me.DrawDipSwitch(e, Columns(j).Left, Me._currentY, outdoor.SystemAddress \ 10, 2, hankei, diameter)
                                    End If
                                End If

                            Case TableColumns.S2
                                If ts.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                                    ' For GHP systems, S2 shows the whole SystemAddress in 5
                                    ' binary switches. In any other system where the flag is True,
                                    ' it shows the address-switch image followed by SystemAddress
                                    ' Mod 10.
                                    Me.DrawDipSwitch(e, Columns(j).Left, Me._currentY, outdoor.SystemAddress, 5, hankei, diameter)
                                ElseIf isFirstColumn Then
                                    g.DrawImage(Me._root.ImageManager.GetImage("address_switch"), Columns(j).Left + _normalFontWidth / 2, Me._currentY, FontWidth, FontWidth)
                                    text = (outdoor.SystemAddress Mod 10).ToString
                                    Me._textSize = g.MeasureString(text, Me._normalFont)
                                    g.DrawString(text, Me._normalFont, Brushes.Black, Columns.Item(j).Left + _normalFontWidth + FontWidth, Me._currentY)
                                End If

                            Case TableColumns.S5
                                If isFirstColumn Then
                                    If ts.OutdoorUnitDivision.Type = EnergyTypes.PAC AndAlso ts.OutdoorUnitDivision.IsMulti Then
                                        ' For multi PAC systems, S5 shows the tens digit of indoor
                                        ' plus ice-storage units in 2 switches. S4 then shows the
                                        ' ones digit.
                                        Me.DrawDipSwitch(e, Columns(j).Left, Me._currentY, (ts.IndoorUnits.Count + ts.IceThermalStorageUnits.Count) \ 10, 2, hankei, diameter)
                                    End If
                                End If

                            Case TableColumns.S4
                                If isFirstColumn Then
                                    If ts.OutdoorUnitDivision.Type = EnergyTypes.PAC Then
                                        g.DrawImage(Me._root.ImageManager.GetImage("address_switch"), Columns(j).Left + _normalFontWidth / 2, Me._currentY, FontWidth, FontWidth)
                                        ' S4 prints the ones digit for a multi PAC system and the
                                        ' hexadecimal count otherwise. For example, 12 units
                                        ' prints "2" in the first case and "C" in the second.
                                        If ts.OutdoorUnitDivision.IsMulti Then
                                            text = ((ts.IndoorUnits.Count + ts.IceThermalStorageUnits.Count) Mod 10).ToString
                                        Else
                                            text = Hex(ts.IndoorUnits.Count + ts.IceThermalStorageUnits.Count)
                                        End If
                                        Me._textSize = g.MeasureString(text, Me._normalFont)
                                        g.DrawString(text, Me._normalFont, Brushes.Black, Columns.Item(j).Left + _normalFontWidth + FontWidth, Me._currentY)
                                    End If
                                End If

                            Case TableColumns.S6
                                If isFirstColumn Then
                                    If ts.OutdoorUnitDivision.Type = EnergyTypes.PAC AndAlso ts.OutdoorUnitDivision.IsMulti Then
                                        ' S6 shows the outdoor unit count minus one in 2 switches.
                                        ' For example, 3 outdoor units gives 2, which puts switch
                                        ' 1 up.
                                        Me.DrawDipSwitch(e, Columns(j).Left, Me._currentY, (ts.OutdoorUnits.Count - 1), 2, hankei, diameter)
                                    End If
                                End If

                            Case TableColumns.S10
                                ' For GHP systems, S10 shows the address-switch image and the
                                ' document's gas type name, but only when that name is not empty.
                                If ts.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                                    If ts.Document.Properties.GasTypeName.Length > 0 Then
                                        g.DrawImage(Me._root.ImageManager.GetImage("address_switch"), Columns(j).Left + _normalFontWidth / 2, Me._currentY, FontWidth, FontWidth)
                                        g.DrawString(ts.Document.Properties.GasTypeName, Me._normalFont, Brushes.Black, Columns.Item(j).Left + _normalFontWidth / 2 + FontWidth, Me._currentY)
                                    End If
                                End If

                        End Select


                    Next
                    ' Each outdoor unit takes exactly one normal line, whatever fonts its cells
                    ' use.
                    Me._currentY += Me._normalFontHeight
                Next

                CopyCurrentX = Me._currentX
                ' The indoor list starts again at the block top, so indoor rows print beside the
                ' outdoor rows instead of below them.
                Me._currentY = TopY + Me._normalFontTopSpace

                ' The indoor index resumes the same way as the outdoor index. It is reset to 0 by
                ' PrintPageEventHandler only after the whole system has fit.
                For Me._IndoorIndex = _IndoorIndex To ts.IndoorUnits.Count - 1
                    Dim indoor As IndoorUnit

                    If Me._currentY + Me._normalFontHeight * 1.5 > Me._drawArea.Bottom Then
                        returnvalue = False
                        Exit For
                    End If

                    indoor = ts.IndoorUnits.ItemAt(_IndoorIndex)
                    IndoorCount = IndoorCount + 1
                    Me._currentX = CopyCurrentX
                    For j As TableColumns = TableColumns.室内機_番号 To TableColumns.max
                        Select Case j
                            Case TableColumns.室内機_番号
                                ' The number column shows the unit's IndexOf plus one in
                                ' parentheses, so IndexOf 0 prints "(1)".
                                text = "(" & (indoor.IndexOf + 1).ToString & ")"

                            Case TableColumns.室内機_図番
                                text = indoor.DrawingNumber

                            Case TableColumns.室内機_室名
                                text = indoor.RoomName

                            Case TableColumns.室内機_タイプ
                                text = indoor.MasterDivision.ShortDivisionName

                            Case TableColumns.室内機_品番
                                text = If(indoor.Master IsNot Nothing, indoor.Master.ModelName, "")

                            Case TableColumns.コントローラ_SC
                                text = "SC"
                            Case TableColumns.コントローラ_MC
                                text = "MC"
                            Case TableColumns.コントローラ_IC
                                text = "IC"

                        End Select
                        Me._textSize = g.MeasureString(text, Me._normalFont)


                        Select Case j
                            Case TableColumns.室内機_図番
                                Dim F01_rect As New System.Drawing.RectangleF
                                F01_rect = New System.Drawing.RectangleF(Columns.Item(j).Left + _normalFontWidth / 4 _
                                         , Me._currentY + 1.3333333333333333 _
                                         , Columns.Item(j).Width - _normalFontWidth / 4 _
                                         , Me._normalFontHeight _
                                         )
                                g.DrawString(text, F01Font, Brushes.Black, F01_rect, sf)

                            ' Room name, type and model use F02Font with the same rectangle and
                            ' offset as the outdoor model cell.
                            Case TableColumns.室内機_室名, TableColumns.室内機_タイプ, TableColumns.室内機_品番
                                Dim F02_rect As New System.Drawing.RectangleF
                                F02_rect = New System.Drawing.RectangleF(Columns.Item(j).Left + _normalFontWidth / 4 _
                                        , Me._currentY + 1.1428571428571428 _
                                        , Columns.Item(j).Width - _normalFontWidth / 4 _
                                        , Me._normalFontHeight _
                                        )
                                g.DrawString(text, F02Font, Brushes.Black, F02_rect, sf)

                            Case TableColumns.室内機_番号
                                g.DrawString(text, Me._normalFont, Brushes.Black, Columns.Item(j).Center - _textSize.Width / 2, Me._currentY)
                            ' A controller column is marked with a circle when the indoor unit is
                            ' the same object as the IndoorUnit of any address of any controller
                            ' of that kind. The inner Exit For leaves only the address loop, so
                            ' the 連結 flag is tested again to leave the controller loop.
                            Case TableColumns.コントローラ_SC, TableColumns.コントローラ_MC, TableColumns.コントローラ_IC

                                Dim 連結 As Boolean
                                連結 = False

                                Select Case j
                                    Case TableColumns.コントローラ_SC
                                        For Each controller As SystemController In ts.Document.SystemControllers
                                            For Each controladdress As ControllerAddress In controller.Addresses
                                                If controladdress.IndoorUnit Is indoor Then
                                                    連結 = True
                                                    Exit For
                                                End If
                                            Next
                                            If 連結 Then
                                                Exit For
                                            End If
                                        Next
                                    Case TableColumns.コントローラ_MC

                                        For Each controller As MultiController In ts.Document.MultiControllers
                                            For Each controladdress As ControllerAddress In controller.Addresses
                                                If controladdress.IndoorUnit Is indoor Then
                                                    連結 = True
                                                    Exit For
                                                End If
                                            Next
                                            If 連結 Then
                                                Exit For
                                            End If
                                        Next
                                    Case TableColumns.コントローラ_IC

                                        For Each controller As IntelligentController In ts.Document.IntelligentControllers
                                            For Each controladdress As ControllerAddress In controller.Addresses
                                                If controladdress.IndoorUnit Is indoor Then
                                                    連結 = True
                                                    Exit For
                                                End If
                                            Next
                                            If 連結 Then
                                                Exit For
                                            End If
                                        Next
                                End Select

                                If 連結 Then

                                    Dim circleSize As Single
                                    ' The circle diameter is a text line minus two paddings minus
                                    ' 1. It is drawn half a padding below the row top and centred
                                    ' in its narrow column.
                                    circleSize = Me._normalFontHeight - Me._normalFontTopSpace * 2 - 1

                                    ' A pen width of 0 makes GDI+ draw the thinnest line the
                                    ' device supports, whatever the scale.
                                    Using ellipsePen As New Pen(Color.Black, 0)
                                        g.DrawEllipse(ellipsePen, Columns(j).Center - circleSize / 2 _
                                                , Me._currentY + Me._normalFontTopSpace / 2 _
                                                , circleSize _
                                                , circleSize _
                                                )
                                    End Using

                                End If

                            ' No cases reach this branch in practice, since every indoor column
                            ' from the number to IC has its own case above.
                            Case Else
                                Dim BASE_rect As New System.Drawing.RectangleF
                                BASE_rect = New System.Drawing.RectangleF( _
                                        Columns.Item(j).Left + _normalFontWidth / 2 _
                                        , Me._currentY _
                                        , Columns.Item(j).Width - _normalFontWidth _
                                        , Me._normalFontHeight _
                                        )

                                g.DrawString(text, Me._normalFont, Brushes.Black, BASE_rect, sf)


                        End Select
                    Next

                    Me._currentY += Me._normalFontHeight
                Next
            End If

            Dim maxIndoorOutdoorCount As Integer
            ' The frame height uses the number of rows drawn on this page, not the unit indexes.
            ' For example, 3 outdoor and 5 indoor units give a 5-line block. A continuation page
            ' that prints 2 remaining indoor rows gives a 2-line block.
            maxIndoorOutdoorCount = Math.Max(OutdoorCount, IndoorCount)


            Me._currentX = _drawArea.Left

            ' The computed bottom is kept in _currentY, so the next system's block begins directly
            ' under this frame.
            Me._currentY = maxIndoorOutdoorCount * Me._normalFontHeight + Me._normalFontTopSpace + TopY

            ' Vertical dividers are drawn at the right edge of every column up to MC. The right
            ' edge of the IC column is the side of the rectangle drawn next.
            For i As TableColumns = 0 To TableColumns.コントローラ_MC

                Me._currentX = Columns.Item(i).Right

                g.DrawLine(Me._linePen, Me._currentX, TopY, Me._currentX, Me._currentY)

            Next

            g.DrawRectangle(Me._linePen, _drawArea.Left _
                        , TopY _
                        , _drawArea.Width _
                        , Me._currentY - TopY _
                        )

            g = Nothing

            ' These fonts and the string format are created on each call, so they are disposed
            ' here before returning.
            F01Font.Dispose()
            F02Font.Dispose()
            sf.Dispose()

            Return returnvalue

        End Function

        ''' <summary>
        ''' Dipスイッチのイメージ
        ''' </summary>
        ''' <param name="e">イベントオブジェクト</param>
        ''' <param name="x">スイッチ図の左上のx座標</param>
        ''' <param name="y">スイッチ図の左上のy座標</param>
        ''' <param name="bitData">スイッチ図の設定値</param>
        ''' <param name="SwitchCount">スイッチの表示数</param>
        ''' <param name="SwitchWidth">スイッチの幅</param>
        ''' <param name="SwitchHeight">スイッチの高さ</param>
        ''' <param name="IsChangeSwitch">ローターリースイッチかどうか</param>
        ''' <remarks></remarks>
        Protected Sub DrawDipSwitch( _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
            ByVal x As Single, _
            ByVal y As Single, _
            ByVal bitData As Integer, _
            ByVal SwitchCount As Integer, _
            ByVal SwitchWidth As Single, _
            ByVal SwitchHeight As Single, _
            Optional ByVal IsChangeSwitch As Boolean = False)

            Dim g As Graphics

            g = e.Graphics
            Dim width As Single
            Dim height As Single
            Dim buttonHeight As Single

            Dim boolTemp As Boolean
            Dim str As String
            Dim onSize As SizeF

            ' Each switch cell is SwitchWidth wide and SwitchHeight plus 1 tall. The knob is a
            ' third of that height, so a height of 12 gives a knob 4 high.
            width = SwitchWidth
            height = SwitchHeight + 1
            buttonHeight = height / 3

            'ON記号表示部
            str = "↑ON"
            onSize = g.MeasureString(str, Me._normalFont)
            ' The "↑ON" label is drawn at the given point. The switch cells begin right after its
            ' measured width.
            g.DrawString(str, Me._normalFont, Brushes.Black, x, y)

            'スイッチ位置部
            x += onSize.Width
            ' The y value is moved up by 1 and the frame is drawn at y plus 1, so the frame top
            ' stays at the original y. A raised knob sits 1 below the frame top, and a lowered
            ' knob ends at the frame bottom.
            y -= 1
            If IsChangeSwitch Then
                ' In the IsChangeSwitch form, switches are checked from the highest down. Switch i
                ' is up when the remaining value exceeds i, and i+1 is then subtracted. For
                ' example, with 3 switches and a value of 4, switches 2 and 0 are up and 0
                ' remains.
                For i As Integer = SwitchCount - 1 To 0 Step -1
                    If bitData > i Then
                        boolTemp = True
                    Else
                        boolTemp = False
                    End If

                    Using framePen As New Pen(Color.Black, 0)
                        g.DrawRectangle(framePen, x + SwitchWidth * i, y + 1, width - 1, height - 1)
                    End Using
                    Using fillBrush As New SolidBrush(Color.Black)
                        Dim buttonTop As Single = 0
                        If boolTemp Then
                            buttonTop = y + 2
                        Else
                            buttonTop = y + 1 + (height - 1) - buttonHeight
                        End If
                        g.FillRectangle(fillBrush, x + SwitchWidth * i, buttonTop, width - 1, buttonHeight - 1)
                    End Using
                    If boolTemp Then
                        bitData -= i + 1
                    End If
                Next
            Else
                ' In the normal form, the value is read as binary with the least significant bit
                ' in the leftmost cell. For example, 5 with 5 switches puts switches 0 and 2 up.
                ' Bits above SwitchCount are ignored.
                For i As Integer = 0 To SwitchCount - 1
                    If bitData Mod 2 = 1 Then
                        boolTemp = True
                    Else
                        boolTemp = False
                    End If

                    Using framePen As New Pen(Color.Black, 0)
                        g.DrawRectangle(framePen, x + SwitchWidth * i, y + 1, width - 1, height - 1)
                    End Using
                    Using fillBrush As New SolidBrush(Color.Black)
                        Dim buttonTop As Single = 0
                        If boolTemp Then
                            buttonTop = y + 2
                        Else
                            buttonTop = y + 1 + (height - 1) - buttonHeight
                        End If
                        g.FillRectangle(fillBrush, x + SwitchWidth * i, buttonTop, width - 1, buttonHeight - 1)
                    End Using

                    ' Integer division shifts the next bit into the lowest position for the next
                    ' cell.
                    bitData = bitData \ 2
                Next
            End If
            g = Nothing
        End Sub

    End Class

End Namespace
