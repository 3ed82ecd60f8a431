' Prints the system diagram of a print item: each landscape page gets a square area on the left
' for the diagram and an area on the right for a stack of tables. The constructor loads the fonts,
' creates the print item's shapes on an off-screen SDO page, and collects the distinct diagram
' kinds and the tubing systems that the item's details refer to; these stay fixed for all pages.
' PrintPageEventHandler draws the diagram (or a pointer to page 1), then SetTitle, then each
' enabled block in PrintBlockKeys order, resuming after _lastPrintedBlockKey on each new page. The
' block methods pass the layout along through _currentY, _currentTableTopLine and
' _currentTableUnderLine, so SetTitle must run first on every page.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.CalcObjects
Imports Belsara.DocumentObjects

Namespace PrintObjects
    Partial Friend Class PrintSystemDiagram
        Inherits PrintDocumentBase
        Private Const _maxPowerSupplyWiringWidthCount As Integer = 6
        Private Const _brankString As String = "－"
        ''' <summary>
        ''' Divisor for _rowCount in the constructor: each group of four used systems adds a row,
        ''' and a 1600UX system counts twice.
        ''' </summary>
        Private Const _rowSystemCount As Integer = 4
        Private Const _noCountString As String = "-"
        ''' <summary>
        ''' Prefix of the page number, used both in the page number printed by SetTitle and in the
        ''' page-1 reference shown in place of the diagram on later pages.
        ''' </summary>
        Private Const _pageHeader As String = "S - "
        ''' <summary>
        ''' Both areas are recomputed on every page from the printable area, so they follow any
        ''' change of page settings between pages.
        ''' </summary>
        Private _graphArea As New RectangleF
        Private _infoArea As New RectangleF
        Private _textSize As SizeF
        ''' <summary>
        ''' Running Y cursor shared by SetTitle, SetLimitDensity and the block methods; each one
        ''' starts from where the previous one left it.
        ''' </summary>
        Private _currentY As Single
        Private _currentX As Single

        ''' <summary>
        ''' Font metrics measured from "M" at the start of every page, because they depend on the
        ''' page's Graphics.
        ''' </summary>
        Private _normalFontWidth As Single
        Private _normalFontHeight As Single
        Private _normalFontMarginTop As Single
        ''' <summary>
        ''' Bottom of the last table drawn; the next block starts half a row below it, as
        ''' SetLimitDensity shows.
        ''' </summary>
        Private _currentTableUnderLine As Single
        Private _currentTableTopLine As Single

        Private _printItem As SystemDiaglamPrintItem = Nothing
        Private _sdoWrapper As PrintingSdoWrapper = Nothing
        Private _dummyContainer As Panel = Nothing
        ''' <summary>
        ''' Keys are the insertion count 0, 1, 2 and so on, so Values(i) keeps the order of the
        ''' document's TubingSystems collection.
        ''' </summary>
        Private _usedTubingSystems As SortedList(Of Integer, TubingSystem) = Nothing
        ''' <summary>
        ''' Distinct diagram kinds among the print item's details; IsPrintBlock decides from this
        ''' list which blocks exist.
        ''' </summary>
        Private _usedDiagrams As List(Of InputModeTypes) = Nothing
        Private _rowCount As Integer = 1
        ''' <summary>
        ''' Reset by both the constructor and Reset so that a new run starts from the first system.
        ''' </summary>
        Private _systemIndex As Integer = 0
        ''' <summary>
        ''' Highest block key already finished; the next page skips every key up to and including
        ''' it.
        ''' </summary>
        Private _lastPrintedBlockKey As PrintBlockKeys = PrintBlockKeys.None
        ''' <summary>
        ''' Key of the block that caused the last page break; on the next page that block is drawn
        ''' even if it still does not fit.
        ''' </summary>
        Private _lastPageBreak As PrintBlockKeys = PrintBlockKeys.None

        ''' <summary>
        ''' Everything built here (fonts, diagram page, used diagram kinds, used systems, row count)
        ''' is kept for every page and for each later run after Reset.
        ''' </summary>
        Public Sub New(ByVal root As Root, ByVal printItem As SystemDiaglamPrintItem)
            MyBase.New(root, printItem.Text)
            Me._printItem = printItem
            Me._pageNumber = 0
            Me._systemIndex = 0

            ' フォントサイズ取得
            Dim titleFontSize As String = Me._document.Root.TextManager.GetText(TextResourceKeys.DefaultPrintTitleFontSize)
            ' Both sizes come from the text resources written with "." as the decimal point.
            Dim normalFontSize As String = Me._document.Root.TextManager.GetText(TextResourceKeys.DefaultPrintKeitouzuFontSize)

            'CurrentCultureが日本語でない場合、NumberDecimalSeparatorの文字に変換する必要がある。
            Dim nfi As System.Globalization.NumberFormatInfo = _
                System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat
            ' CSng parses with the current culture, so under a culture with "," as separator
            ' "10.5" becomes "10,5" and is read as 10.5 instead of failing or giving a wrong
            ' value.
            If nfi.NumberDecimalSeparator <> "." Then
                'NumberDecimalSeparatorは現在のCurrentCultureに設定されている小数点を示す
                '.になっているのを、NumberDecimalSeparatorに変換する
                titleFontSize = titleFontSize.Replace(".", nfi.NumberDecimalSeparator)
                normalFontSize = normalFontSize.Replace(".", nfi.NumberDecimalSeparator)
            End If
            ' Both sizes are scaled by the rate from the base class before the fonts are created.
            Dim tFontSize As Single = CSng(titleFontSize) * Me.GetFontRate()
            Dim nFontSize As Single = CSng(normalFontSize) * Me.GetFontRate()

            ' フォントの保存
            Me._titleFont.Dispose()
            Me._titleFont = New Font(Me._root.TextManager.GetText(TextResourceKeys.DefaultPrintFont), tFontSize)
            Me._normalFont.Dispose()
            Me._normalFont = New Font(Me._root.TextManager.GetText(TextResourceKeys.DefaultPrintFont), nFontSize)
            ' The layout below (diagram at 60% of the width at most, tables beside it) is planned
            ' for landscape pages.
            Me._pd.DefaultPageSettings.Landscape = True
            ' The panel serves as the owner container of the SDO page below and gives it a fixed
            ' 640 by 480 size; it is not added to any form here.
            Me._dummyContainer = New Panel
            Me._dummyContainer.Size = New Size(640, 480)

            'SDOラッパー作成
            Me._sdoWrapper = New PrintingSdoWrapper(root, Me._printItem)
            ' DrawSystemDiagram reads the page back with ItemAt(0), so this must stay the first
            ' page of the wrapper.
            Dim sdoPage As SdoPage = Me._sdoWrapper.Pages.Add("")
            sdoPage.OwnerContainer = Me._dummyContainer
            Me._sdoWrapper.InitializeSdoPage(sdoPage)
            sdoPage.Activate()
            'サイズ用のファンクションポイントを隠す
            sdoPage.Layers(ReservedLayerKeys.Grid).Visible = False

            ' Function points of every layer are hidden so that none of them reach the printout.
            For Each layer As SdoLayer In sdoPage.Layers
                layer.FunctionPointsVisible = False
            Next
            ' 印刷する系統図の図形を作成
            Me._printItem.InitShapes(sdoPage.Shapes, sdoPage)
            Me._usedDiagrams = New List(Of InputModeTypes)
            ' Duplicates are skipped, so each diagram kind appears once however many details share
            ' it.
            For Each detail As PrintItemDetail In Me._printItem.Details
                If Not Me._usedDiagrams.Contains(detail.Type) Then
                    Me._usedDiagrams.Add(detail.Type)
                End If
            Next

            '長さおよびUX室内機台数の算出処理
            Dim uxMaxCount As Integer = 0
            Me._usedTubingSystems = New SortedList(Of Integer, TubingSystem)
            For Each tubingSystem As TubingSystem In Me._document.TubingSystems
                ' A system that appears twice in the document collection is handled once.
                If Not Me._usedTubingSystems.ContainsValue(tubingSystem) Then
                    ' A renewal system whose tubes all lack a GazSizeText gets AfterOpenProcedure
                    ' before printing; this runs for every such system in the document, before
                    ' checking whether the print item uses it.
                    If tubingSystem.OperationMode = OperationModeKeys.リニューアル Then
                        Dim tmpTubeCount As Integer = 0
                        For Each tube As Tube In tubingSystem.Tubes
                            If tube.GazSizeText IsNot Nothing Then
                                tmpTubeCount += 1
                            End If
                        Next
                        If tmpTubeCount = 0 Then
                            'リニューアル判定を行う
                            tubingSystem.AfterOpenProcedure()
                        End If
                    End If
                    ' Exit For stops at the first detail that refers to the system, so a system
                    ' named by several details is added once.
                    For Each detail As PrintItemDetail In Me._printItem.Details
                        If detail.TubingSystem Is tubingSystem Then
                            ' Using the current count as key gives the keys 0, 1, 2 and so on, in
                            ' document order.
                            Me._usedTubingSystems.Add(Me._usedTubingSystems.Count, tubingSystem)
                            If tubingSystem.IsUXEquipment1600 Then
                                '1600UXの場合
                                uxMaxCount += 1
                                Exit For
                            Else
                                '1600UX以外の場合
                                Exit For '1600UX以外は１つカウントされればよい
                            End If
                        End If
                    Next
                End If
            Next

            ' Example: five systems, one of them 1600UX, give 1 + (5 - 1 + 1) \ 4 = 2 rows; four
            ' plain systems give 1 + 3 \ 4 = 1; with no systems, -1 \ 4 truncates to 0, so the
            ' count stays 1.
            Me._rowCount = 1 + (Me._usedTubingSystems.Count - 1 + uxMaxCount) \ _rowSystemCount
            Me._lastPrintedBlockKey = PrintBlockKeys.None
        End Sub

        ''' <summary>
        ''' Restarts page numbering and block progress for a new run; because it Shadows rather than
        ''' overrides, a call through a PrintDocumentBase reference runs the base Reset instead.
        ''' </summary>
        Public Shadows Sub Reset()
            Me._pageNumber = 0
            Me._systemIndex = 0
            Me._lastPrintedBlockKey = PrintBlockKeys.None
            Me._lastPageBreak = PrintBlockKeys.None
        End Sub

        ''' <summary>
        ''' 系統図の印刷イベントハンドラー
        ''' </summary>
        ''' <remarks>
        ''' The page is split into the diagram on the left (square, like the print item's sheet) and
        ''' the tables on the right. Each table block is measured first; a block that would run past
        ''' the bottom moves to the next page, except the first block of a page, which is drawn
        ''' anyway so a block taller than a page cannot stop the printing.
        ''' </remarks>
        Protected Overrides Sub PrintPageEventHandler(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim drawArea As RectangleF = Me.GetDrawArea(e)
            ' The constructor and Reset set the number to 0, so the first page is 1.
            Me._pageNumber += 1

            Me._textSize = e.Graphics.MeasureString("M", Me._normalFont)
            Me._normalFontWidth = Me._textSize.Width
            ' A row is the text height plus 15%, and the text sits in the middle of the row.
            Me._normalFontHeight = Me._textSize.Height * 1.15F
            ' Example: a text height of 20 gives rows of 23 and a top margin of 1.5, leaving 1.5
            ' below the text as well.
            Me._normalFontMarginTop = Me._textSize.Height * 0.075F

            ' 系統図領域と情報領域
            Dim graphSize As Single = Math.Min(drawArea.Height, drawArea.Width * 0.6F)
            Me._graphArea = New RectangleF(drawArea.Left, drawArea.Top, graphSize, graphSize)
            ' The info area starts one character width right of the diagram and one text height
            ' below the top, leaving the strip above it where SetTitle draws the page number.
            Me._infoArea = New RectangleF(Me._graphArea.Right + Me._normalFontWidth, _
                                          drawArea.Top + Me._textSize.Height, _
                                          drawArea.Right - Me._graphArea.Right - Me._normalFontWidth, _
                                          drawArea.Bottom - drawArea.Top - Me._textSize.Height)

            ' 2ページ目以降はオプションの設定により系統図かコメントを印刷する
            If Me._pageNumber = 1 OrElse Me._root.AppConfig.SystemDiagramPrintMode = SystemDiagramPrintModeKeys.系統図 Then
                Me.DrawSystemDiagram(e)
            Else
                ' The message points to page 1 using the same prefix as the page numbers.
                Dim comment As String = "系統図は「" & _pageHeader & "1」を参照してください。"
                Dim format As New StringFormat
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                e.Graphics.DrawString(comment, Me._titleFont, Brushes.Black, Me._graphArea, format)
                format.Dispose()
                e.Graphics.DrawRectangle(Me._linePen, Me._graphArea.Left, Me._graphArea.Top, Me._graphArea.Width, Me._graphArea.Height)
            End If

            ' SetTitle is drawn on every page and sets _currentTableUnderLine, which the first
            ' block on the page starts from.
            Me.SetTitle(e)
            ' Stays False unless a block breaks the page below, so a page on which all remaining
            ' blocks fit ends the print.
            e.HasMorePages = False
            ' The enum order is the print order; keys are compared numerically with
            ' _lastPrintedBlockKey to resume on a new page.
            For Each key As PrintBlockKeys In [Enum].GetValues(GetType(PrintBlockKeys))
                If key <= Me._lastPrintedBlockKey OrElse key = PrintBlockKeys.タイトル Then Continue For
                ' Keys that IsPrintBlock rejects still reach the assignment below and are marked
                ' as done.
                If Me.IsPrintBlock(key) Then
                    ' 限界濃度と備考は測らずに印刷する
                    If key = PrintBlockKeys.限界濃度 Then
                        Me.SetLimitDensity(e)
                    ElseIf key = PrintBlockKeys.備考 Then
                        Me.SetNote(e)
                    Else
                        ' Example: block B measured past the bottom on page 2 sets _lastPageBreak
                        ' = B and ends the page without marking B done; page 3 resumes at B, and
                        ' if it is still too tall the equality check lets it print, so printing
                        ' cannot loop forever.
                        If Me.SetBlock(key, e, True) > Me._infoArea.Bottom AndAlso Me._lastPageBreak <> key Then
                            '改ページ
                            Me._lastPageBreak = key
                            e.HasMorePages = True
                            ' Leaving here skips the assignment below, so this key is the first
                            ' one tried on the next page.
                            Exit For
                        End If
                        ' Second pass draws the block; the measuring pass above must not draw
                        ' anything or the block would appear twice.
                        Me.SetBlock(key, e, False)
                    End If
                End If
                Me._lastPrintedBlockKey = key
            Next

            ' Last page: the block progress is cleared so a print started after a preview begins
            ' with the first block.
            If Not e.HasMorePages Then
                ' 最終ページ
                If Me._outputMode = OutputModes.Preview Then
                    ' In preview the total page count is known only now, so the page count is
                    ' refreshed here.
                    Me.PerformPageCountRefresh()
                End If
                ' 次の印刷(プレビュー後の印刷など)は最初のブロックから
                Me._lastPrintedBlockKey = PrintBlockKeys.None
                Me._lastPageBreak = PrintBlockKeys.None
            End If
        End Sub

        ''' <summary>
        ''' 系統図を系統図領域に描画する
        ''' </summary>
        Private Sub DrawSystemDiagram(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' The page created in the constructor, with the print item's shapes already on it.
            Dim page As SdoPage = Me._sdoWrapper.Pages.ItemAt(0)
            Dim worldSize As SdoSize = page.PaperWorldSize
            ' The translation and clip below are undone by Restore, so the tables drawn later use
            ' plain page coordinates and are not clipped.
            Dim state As GraphicsState = e.Graphics.Save()
            ' The world is drawn from device (0, 0), so the origin moves to the diagram area.
            e.Graphics.TranslateTransform(Me._graphArea.Left, Me._graphArea.Top)
            ' The clip uses translated coordinates, so shapes reaching past the sheet cannot draw
            ' over the tables on the right.
            e.Graphics.SetClip(New RectangleF(0, 0, Me._graphArea.Width, Me._graphArea.Height))
            Using sdoGraphics As New SdoGraphics()
                ' The SDO graphics draws into the page's Graphics with the size of the diagram
                ' area, and the whole sheet (width and height below) is fitted into it.
                sdoGraphics.Allocate(Me._graphArea.Size, e.Graphics)
                ' World Y grows upward, so the top of the sheet is its height.
                sdoGraphics.ViewWorldLeft = 0
                sdoGraphics.ViewWorldTop = worldSize.Height
                sdoGraphics.ViewWorldWidth = worldSize.Width
                sdoGraphics.ViewWorldHeight = worldSize.Height
                Using drawArgs As New SdoShapeDrawArgs(sdoGraphics)
                    ' Print settings: no paper outline, grid, function points or starting points
                    ' are drawn.
                    drawArgs.PrintMode = True
                    drawArgs.PaperDraw = False
                    drawArgs.GridDraw = False
                    drawArgs.FunctionPointsDraw = False
                    drawArgs.StartingPointDraw = False
                    ' Monochrome output unless the color print option is on.
                    drawArgs.Monochrome = Not Me._root.AppConfig.Print_ColorMode
                    page.Draw(drawArgs)
                End Using
            End Using
            e.Graphics.Restore(state)
            ' The border is drawn after Restore, so it is in page coordinates and outside the
            ' clip.
            e.Graphics.DrawRectangle(Me._linePen, Me._graphArea.Left, Me._graphArea.Top, Me._graphArea.Width, Me._graphArea.Height)
        End Sub

        ''' <summary>
        ''' ブロックを印刷するかどうか(系統図の種類とオプションの系統図出力項目による)
        ''' </summary>
        Private Function IsPrintBlock(ByVal key As PrintBlockKeys) As Boolean
            ' Notes are always printed; the other blocks need their diagram kind among the print
            ' item's details, and some of them also need the section option checked in
            ' IsPrintSection.
            Select Case key
                Case PrintBlockKeys.備考
                    Return True
                Case PrintBlockKeys.限界濃度, PrintBlockKeys.Renewal_配管サイズ判定結果, PrintBlockKeys.Renewal_冷凍機油追加チャージ量
                    Return Me._usedDiagrams.Contains(InputModeTypes.冷媒配管)
                Case PrintBlockKeys.配管サイズ, PrintBlockKeys.Renewal_配管サイズ
                    Return Me.IsPrintSection(InputModeTypes.冷媒配管, SystemDiagramSectionKeys.冷媒配管_配管サイズ)
                Case PrintBlockKeys.配管長チェック
                    Return Me.IsPrintSection(InputModeTypes.冷媒配管, SystemDiagramSectionKeys.冷媒配管_配管長チェック)
                Case PrintBlockKeys.継手リスト
                    Return Me.IsPrintSection(InputModeTypes.冷媒配管, SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧)
                Case PrintBlockKeys.機器リスト
                    Return Me.IsPrintSection(InputModeTypes.冷媒配管, SystemDiagramSectionKeys.冷媒配管_機器一覧)
                Case PrintBlockKeys.操作配線線種
                    Return Me.IsPrintSection(InputModeTypes.操作配線, SystemDiagramSectionKeys.操作配線_線種)
                Case PrintBlockKeys.コントローラ一覧
                    Return Me.IsPrintSection(InputModeTypes.操作配線, SystemDiagramSectionKeys.操作配線_コントローラ一覧)
                Case PrintBlockKeys.配線部材等の名称, PrintBlockKeys.電源配線線種, PrintBlockKeys.電源線こう長
                    Return Me._usedDiagrams.Contains(InputModeTypes.電源配線)
            End Select
            ' Keys not listed above, such as the title key, print nothing from the block loop.
            Return False
        End Function

        ''' <summary>
        ''' True only when the diagram kind is used by the print item and the option for that
        ''' section is on.
        ''' </summary>
        Private Function IsPrintSection(ByVal diagram As InputModeTypes, ByVal section As SystemDiagramSectionKeys) As Boolean
            Return Me._usedDiagrams.Contains(diagram) AndAlso Me._root.AppConfig.PrintSystemDiagramSection(section)
        End Function

        ''' <summary>
        ''' ブロックを印刷する。getBlockSizeがTrueなら印刷せずに下端のY座標だけを返す
        ''' </summary>
        Private Function SetBlock(ByVal key As PrintBlockKeys, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal getBlockSize As Boolean) As Single
            ' Each case passes the flag through, so the same method both measures and draws its
            ' block and the two results stay in step.
            Select Case key
                Case PrintBlockKeys.配管サイズ : Return Me.SetTubingSize(e, getBlockSize)
                Case PrintBlockKeys.Renewal_配管サイズ : Return Me.SetRenewalTubingSize(e, getBlockSize)
                Case PrintBlockKeys.Renewal_配管サイズ判定結果 : Return Me.SetRenewalSizeJudgeResult(e, getBlockSize)
                Case PrintBlockKeys.Renewal_冷凍機油追加チャージ量 : Return Me.SetRenewalOilAddVolumes(e, getBlockSize)
                Case PrintBlockKeys.配管長チェック : Return Me.SetRefrigerantTubingLength(e, getBlockSize)
                Case PrintBlockKeys.継手リスト : Return Me.SetJointType(e, getBlockSize)
                Case PrintBlockKeys.機器リスト : Return Me.SetUnitList(e, getBlockSize)
                Case PrintBlockKeys.操作配線線種 : Return Me.SetControlWireType(e, getBlockSize)
                Case PrintBlockKeys.コントローラ一覧 : Return Me.SetController(e, getBlockSize)
                Case PrintBlockKeys.配線部材等の名称 : Return Me.SetPowerSupplyWiringMark(e, getBlockSize)
                Case PrintBlockKeys.電源配線線種 : Return Me.SetPowerSupplyWireType(e, getBlockSize)
                Case PrintBlockKeys.電源線こう長 : Return Me.SetPowerSupplyWireWidth(e, getBlockSize)
            End Select
            ' A key with no case returns 0, which is above any page bottom, so it cannot cause a
            ' page break.
            Return 0
        End Function

        ''' <summary>
        ''' Draws the page number, the title, the name and frequency row and one row per used
        ''' system, then leaves _currentTableTopLine and _currentTableUnderLine for the next block.
        ''' </summary>
        Private Sub SetTitle(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim g As Graphics = e.Graphics
            Dim text As String = ""
            Me._currentTableTopLine = Me._infoArea.Top
            ' The page number is right-aligned and drawn one text height above the info area, in
            ' the strip left free by PrintPageEventHandler.
            text = Me._root.TextManager.GetFormattedText(50301, _
                                                         _pageHeader & Me._pageNumber.ToString())
            Me._textSize = g.MeasureString(text, Me._normalFont)
            g.DrawString(text, _
                         Me._normalFont, _
                         Brushes.Black, _
                         Me._infoArea.Right - Me._textSize.Width, _
                         Me._infoArea.Top - Me._textSize.Height)

            'タイトルの設定
            text = Me._printItem.Text
            '単一モード・混合モードの判定
            Dim systemCount As Integer = 0
            ' Counts the used systems in renewal mode to pick the title suffix.
            For Each item As KeyValuePair(Of Integer, TubingSystem) In Me._usedTubingSystems
                If item.Value.OperationMode = OperationModeKeys.リニューアル Then
                    systemCount += 1
                End If
            Next
            ' All systems in renewal mode gives one suffix, some of them the other, none no
            ' suffix; with no used systems the count is 0 = 0, so the first suffix is added.
            If systemCount = Me._usedTubingSystems.Count Then
                text &= "(リニューアル判定)"
            ElseIf systemCount > 0 AndAlso systemCount < Me._usedTubingSystems.Count Then
                text &= "(リニューアル判定含む)"
            End If
            ' The title is centered in the info area and drawn 15% of its height below the top.
            Me._textSize = g.MeasureString(text, Me._titleFont)
            g.DrawString(text, _
                         Me._titleFont, _
                         Brushes.Black, _
                         Me._infoArea.Left + (Me._infoArea.Width / 2) - (Me._textSize.Width / 2), _
                         Me._infoArea.Top + (Me._textSize.Height * 0.15F))
            ' The line under the title sits 1.2 title heights below the top of the info area.
            Me._currentY = Me._infoArea.Top + Me._textSize.Height * 1.2F
            g.DrawLine(Me._linePen, _
                       Me._infoArea.Left, _
                       Me._currentY, _
                       Me._infoArea.Right, _
                       Me._currentY)

            '名称・周波数タイトル
            Dim columns As New SortedList(Of NameColumns, PrintDocumentBase.ColumnInfo)
            Dim columnInfo As PrintDocumentBase.ColumnInfo = _
                New PrintDocumentBase.ColumnInfo(Me._infoArea.Left, _
                                                 Me._infoArea.Width * 0.15F)
            columns.Add(NameColumns.物件名称_タイトル, columnInfo)
            columnInfo = New PrintDocumentBase.ColumnInfo(columnInfo.Left + columnInfo.Width, _
                                                          Me._infoArea.Width * 0.4F)
            columns.Add(NameColumns.物件名称, columnInfo)
            columnInfo = New PrintDocumentBase.ColumnInfo(columnInfo.Left + columnInfo.Width, _
                                                          Me._infoArea.Width * 0.15F)
            columns.Add(NameColumns.周波数_タイトル, columnInfo)
            columnInfo = New PrintDocumentBase.ColumnInfo(columnInfo.Left + columnInfo.Width, _
                                                          Me._infoArea.Width * 0.3F)
            columns.Add(NameColumns.周波数, columnInfo)

            Me._currentX = Me._infoArea.Left
            ' Every NameColumns member must have an entry in the list above, or the columns lookup
            ' below throws.
            For Each key As System.Enum In [Enum].GetValues(GetType(NameColumns))
                Dim columnEnumKey As NameColumns = DirectCast(key, NameColumns)
                Select Case columnEnumKey
                    Case NameColumns.物件名称_タイトル
                        text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, _
                                                            TestResourceOffsetKeys.Base, _
                                                            2)
                    Case NameColumns.物件名称
                        text = Me._root.ActiveDocument.Properties.SubjectName

                    Case NameColumns.周波数_タイトル
                        text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, _
                                                            TestResourceOffsetKeys.Base, _
                                                            35)
                    Case NameColumns.周波数
                        If Me._root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50 Then
                            text = "50Hz"
                        Else
                            text = "60Hz"
                        End If

                End Select
                Me._textSize = g.MeasureString(text, Me._normalFont)
                ' Label columns are centered; value columns are left-aligned one character width
                ' in from the column edge.
                If columnEnumKey = NameColumns.物件名称_タイトル _
                   Or columnEnumKey = NameColumns.周波数_タイトル Then
                    g.DrawString(text, _
                                 Me._normalFont, _
                                 Brushes.Black, _
                                 columns(columnEnumKey).Center - (Me._textSize.Width / 2), _
                                 Me._currentY + Me._normalFontMarginTop)
                Else
                    g.DrawString(text, _
                                 Me._normalFont, _
                                 Brushes.Black, _
                                 columns(columnEnumKey).Left + Me._normalFontWidth, _
                                 Me._currentY + Me._normalFontMarginTop)

                End If
                ' Relies on 周波数 being the last member in numeric order: every column before it
                ' gets a separator on its right edge.
                If columnEnumKey < NameColumns.周波数 Then
                    g.DrawLine(Me._linePen, _
                               columns(columnEnumKey).Left + columns(columnEnumKey).Width, _
                               Me._currentY, _
                               columns(columnEnumKey).Left + columns(columnEnumKey).Width, _
                               Me._currentY + Me._normalFontHeight)
                End If
            Next
            Me._currentY += Me._normalFontHeight
            g.DrawLine(Me._linePen, _
                       Me._infoArea.Left, _
                       Me._currentY, _
                       Me._infoArea.Right, _
                       Me._currentY)
            ' Top of the rows below, from which the two long vertical separators are drawn after
            ' the loop.
            Dim topY As Single = Me._currentY

            'フォント種別
            text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, _
                                                4)
            Me._textSize = g.MeasureString(text, Me._normalFont)
            g.DrawString(text, _normalFont, Brushes.Black, columns(NameColumns.周波数_タイトル).Left + _
                                                       Me._normalFontWidth / 2, _
                                                       Me._currentY + Me._normalFontMarginTop)
            Me._currentY += Me._normalFontHeight

            'システム名・冷房馬力/リニューアル部分台数
            For i As Integer = 0 To Me._usedTubingSystems.Count - 1
                Dim tubingSystem As TubingSystem = Me._usedTubingSystems.Values(i)
                For Each key As System.Enum In [Enum].GetValues(GetType(NameColumns))
                    Dim columnEnumKey As NameColumns = DirectCast(key, NameColumns)
                    text = ""
                    Select Case columnEnumKey
                        Case NameColumns.物件名称_タイトル
                            ' The label appears on the first system row only; the rows below leave
                            ' that cell empty.
                            If i = 0 Then
                                text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, _
                                                                    TestResourceOffsetKeys.Base, 3)
                            End If
                        Case NameColumns.物件名称
                            ' The number is the system's 1-based position in its owner collection
                            ' with two digits: index 4 gives "[05] ".
                            text = "[" & (tubingSystem.OwnerCollection.IndexOf(tubingSystem) + 1).ToString("00") & "] " _
                                   & tubingSystem.Text
                        Case NameColumns.周波数_タイトル
                            ' Only systems with an outdoor unit division show a value; for the
                            ' 能力計算DLL pattern both the cooling and heating values are formatted
                            ' into a text resource, otherwise the cooling value alone is shown
                            ' with "%", such as "12.50%".
                            If tubingSystem.OutdoorUnitDivision Is Nothing = False Then
                                If tubingSystem.OutdoorUnitDivision.CalcPatternKey = CalcPatternKeys.能力計算DLL Then
                                    text = Me._root.TextManager.GetFormattedText(50339, _
                                                                                 tubingSystem.Hp(CoolHeatKeys.冷房).ToString("0.00"), _
                                                                                 tubingSystem.Hp(CoolHeatKeys.暖房).ToString("0.00"))
                                Else
                                    text = tubingSystem.Hp(CoolHeatKeys.冷房).ToString("0.00") & "%"
                                End If
                            End If
                    End Select
                    ' Empty cells are skipped so no measuring or drawing is done for them.
                    If text.Length > 0 Then
                        Me._textSize = g.MeasureString(text, Me._normalFont)
                        If columnEnumKey = NameColumns.物件名称_タイトル Then
                            g.DrawString(text, _
                                         Me._normalFont, _
                                         Brushes.Black, _
                                         columns(columnEnumKey).Center - (Me._textSize.Width / 2), _
                                         Me._currentY + Me._normalFontMarginTop)
                        Else
                            g.DrawString(text, _
                                         Me._normalFont, _
                                         Brushes.Black, _
                                         columns(columnEnumKey).Left + (Me._normalFontWidth / 2), _
                                         Me._currentY + Me._normalFontMarginTop)
                        End If
                    End If
                Next
                Me._currentY += Me._normalFontHeight
            Next
            ' Bottom of the whole title table; the next block starts from here.
            Me._currentTableUnderLine = Me._currentY

            'お名前・周波数 区切り線
            g.DrawLine(Me._linePen, _
                       columns(NameColumns.物件名称).Left, _
                       topY, _
                       columns(NameColumns.物件名称).Left, _
                       Me._currentTableUnderLine)
            g.DrawLine(Me._linePen, _
                       columns(NameColumns.周波数_タイトル).Left, _
                       topY, _
                       columns(NameColumns.周波数_タイトル).Left, _
                       Me._currentTableUnderLine)
            ' The frame runs from the top of the info area, so it also encloses the title.
            g.DrawRectangle(Me._linePen, _
                            Me._infoArea.Left, _
                            Me._infoArea.Top, _
                            Me._infoArea.Width, _
                            Me._currentTableUnderLine - Me._currentTableTopLine)
            g = Nothing
        End Sub

        ''' <summary>
        ''' Draws a table with one entry per used system, each showing the ratios of refrigerant
        ''' amount to room capacity as a pass message, a message with the values, or a fixed text;
        ''' it is drawn without measuring, so it cannot move to the next page.
        ''' </summary>
        Private Sub SetLimitDensity(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim g As Graphics = e.Graphics
            Dim text As String = ""
            ' The table starts half a row below the previous table.
            Me._currentTableTopLine = Me._currentTableUnderLine + Me._normalFontHeight / 2
            Me._currentY = Me._currentTableTopLine
            text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, _
                                                5)
            Me._textSize = g.MeasureString(text, Me._normalFont)
            g.DrawString(text, _
                         Me._normalFont, _
                         Brushes.Black, _
                         Me._infoArea.Left + (Me._infoArea.Width / 2) - (Me._textSize.Width / 2), _
                         Me._currentY + Me._normalFontMarginTop)
            Me._currentY += Me._normalFontHeight
            g.DrawLine(Me._linePen, _
                       Me._infoArea.Left, _
                       Me._currentY, _
                       Me._infoArea.Right, _
                       Me._currentY)

            ' Two columns of 47% and 53%; the text is placed from the left edge of the first, and
            ' the separators run to the right edge of the second.
            Dim columns As New SortedList(Of LimitDensityColumns, PrintDocumentBase.ColumnInfo)
            Dim columnInfo As PrintDocumentBase.ColumnInfo = _
                New PrintDocumentBase.ColumnInfo(Me._infoArea.Left, _
                                                 Me._infoArea.Width * 0.47F)
            columns.Add(LimitDensityColumns.記号, columnInfo)
            columnInfo = New PrintDocumentBase.ColumnInfo(columnInfo.Left + columnInfo.Width, _
                                                          Me._infoArea.Width * 0.53F)
            columns.Add(LimitDensityColumns.冷媒量_室容量, columnInfo)
            For i As Integer = 0 To Me._usedTubingSystems.Count - 1
                Dim tubingSystem As TubingSystem = Me._usedTubingSystems.Values(i)
                ' Both ratios use the same amount; a zero capacity leaves its ratio at 0. Example:
                ' 8.5 kg over 25 m3 gives Math.Round(0.34, 3) = 0.34.
                Dim amount As Double = tubingSystem.GetRefrigerantAmount(False, 0)
                Dim roomCapacity As Double = tubingSystem.RoomCapacity
                Dim limitDencity As Double = 0.0
                If roomCapacity <> 0.0# Then
                    limitDencity = Math.Round(amount / roomCapacity, 3)
                End If

                Dim limitDencity2 As Double = 0.0
                Dim bottomRoomCapacity As Double = tubingSystem.BottomRoomCapacity
                If bottomRoomCapacity <> 0.0# Then
                    limitDencity2 = Math.Round(amount / tubingSystem.BottomRoomCapacity, 3)
                End If

                ' A separator goes between systems but not before the first, since the heading
                ' line already sits there.
                If i > 0 Then
                    g.DrawLine(Me._linePen, _
                               columns(LimitDensityColumns.記号).Left, _
                               Me._currentY, _
                               columns(LimitDensityColumns.冷媒量_室容量).Right, _
                               Me._currentY)
                End If
                text = "[" & (tubingSystem.OwnerCollection.IndexOf(tubingSystem) + 1).ToString("00") & "] "
                Me._textSize = g.MeasureString(text, Me._normalFont)
                g.DrawString(text, _
                             Me._normalFont, _
                             Brushes.Black, _
                             columns(LimitDensityColumns.記号).Left + (Me._normalFontWidth / 2), _
                             Me._currentY + Me._normalFontMarginTop)

                ' When the outdoor unit division sets this flag, the fixed text replaces every
                ' ratio check for that system.
                If tubingSystem.OutdoorUnitDivision IsNot Nothing AndAlso _
                   tubingSystem.OutdoorUnitDivision.LimitDensityDisableFlag Then
                    text = "各室内機の設置高さ、部屋の面積、総冷媒量により設置可否の判定が必要です。" & vbLf & _
                           "詳しくは据付工事説明書を確認してください。"
                    Dim bodyMeasureArea As Single = Me._infoArea.Width - Me._normalFontWidth * 2.5F
                    ' The measuring box allows up to ten rows; the measured height sets how far
                    ' the cursor moves, so the wrapped text takes as many rows as it needs.
                    Dim stringArea As New SizeF(bodyMeasureArea, Me._normalFontHeight * 10)
                    Dim format As New StringFormat
                    format.Trimming = StringTrimming.Word
                    Me._textSize = g.MeasureString(text, Me._normalFont, stringArea, format)
                    Dim printArea As New RectangleF(columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 2.5F, _
                                                    Me._currentY + Me._normalFontMarginTop, _
                                                    bodyMeasureArea, _
                                                    Me._textSize.Height)
                    g.DrawString(text, _
                                 Me._normalFont, _
                                 Brushes.Black, _
                                 printArea, _
                                 format)
                    Me._currentY += printArea.Height + Me._normalFontMarginTop
                    format.Dispose()
                ElseIf roomCapacity = 0.0# And bottomRoomCapacity = 0.0# Then
                    text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, _
                                                        8)
                    Me._textSize = g.MeasureString(text, Me._normalFont)
                    g.DrawString(text, _
                                 Me._normalFont, _
                                 Brushes.Black, _
                                 columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 2.5F, _
                                 Me._currentY + Me._normalFontMarginTop)
                    Me._currentY += Me._normalFontHeight
                ElseIf limitDencity <= 0.42 And limitDencity2 <= 0.39 Then
                    text = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, _
                                                        6)
                    Me._textSize = g.MeasureString(text, Me._normalFont)
                    g.DrawString(text, _
                                 Me._normalFont, _
                                 Brushes.Black, _
                                 columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 2.5F, _
                                 Me._currentY + Me._normalFontMarginTop)
                    Me._currentY += Me._normalFontHeight
                Else
                    ' Records whether the first ratio's lines were drawn; only the branch for a
                    ' second ratio between 0.39 and 0.42 uses it, to add a blank row.
                    Dim firstFlag As Boolean = True
                    ' Each exceeded ratio draws three parts: a heading, the amount and capacity,
                    ' and a wrapped note one character further in.
                    If limitDencity > 0.42 Then
                        firstFlag = False
                        text = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 49) & "で基準値を超えています。"
                        Me._textSize = g.MeasureString(text, Me._normalFont)
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 2.5F, _
                                     Me._currentY + Me._normalFontMarginTop)
                        Me._currentY += Me._normalFontHeight
                        ' The amount is shown with three decimals and the capacity with one.
                        text = "冷媒量(" & amount.ToString("0.000") & "kg)" _
                            & " 最小居室容量(" & roomCapacity.ToString("0.0") & "m3)"
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 3.5F, _
                                     Me._currentY + Me._normalFontMarginTop)
                        Me._currentY += Me._normalFontHeight
                        text = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 51)
                        Dim bodyMeasureArea As Single = Me._infoArea.Width - Me._normalFontWidth * 3.5F
                        Dim stringArea As New SizeF(bodyMeasureArea, Me._normalFontHeight * 10)
                        Dim format As New StringFormat
                        format.Trimming = StringTrimming.Word
                        Me._textSize = g.MeasureString(text, Me._normalFont, stringArea, format)
                        Dim printArea As New RectangleF(columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 3.5F, _
                                                        Me._currentY + Me._normalFontMarginTop, _
                                                        bodyMeasureArea, _
                                                        Me._textSize.Height)
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     printArea, _
                                     format)
                        Me._currentY += printArea.Height + Me._normalFontMarginTop
                        format.Dispose()
                    End If

                    ' A second ratio above 0.42 gets note 53; one above 0.39 up to 0.42 falls to
                    ' the next branch and gets note 52. Example: 0.40 takes the next branch.
                    If limitDencity2 > 0.42 Then
                        text = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 50) & "で基準値を超えています。"
                        Me._textSize = g.MeasureString(text, Me._normalFont)
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 2.5F, _
                                     Me._currentY + Me._normalFontMarginTop)
                        Me._currentY += Me._normalFontHeight
                        text = "冷媒量(" & amount.ToString("0.000") & "kg)" _
                            & " 最小居室容量(" & bottomRoomCapacity.ToString("0.0") & "m3)"
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 3.5F, _
                                     Me._currentY + Me._normalFontMarginTop)
                        Me._currentY += Me._normalFontHeight
                        text = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 53)
                        Dim bodyMeasureArea As Single = Me._infoArea.Width - Me._normalFontWidth * 3.5F
                        Dim stringArea As New SizeF(bodyMeasureArea, Me._normalFontHeight * 10)
                        Dim format As New StringFormat
                        format.Trimming = StringTrimming.Word
                        Me._textSize = g.MeasureString(text, Me._normalFont, stringArea, format)
                        Dim printArea As New RectangleF(columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 3.5F, _
                                                        Me._currentY + Me._normalFontMarginTop, _
                                                        bodyMeasureArea, _
                                                        Me._textSize.Height)
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     printArea, _
                                     format)
                        Me._currentY += printArea.Height + Me._normalFontMarginTop
                        format.Dispose()
                    ElseIf limitDencity2 > 0.39 Then
                        ' A blank row separates these lines from the first ratio's lines when both
                        ' were drawn.
                        If Not firstFlag Then
                            Me._currentY += Me._normalFontHeight
                        End If
                        text = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 50) & "で基準値を超えています。"
                        Me._textSize = g.MeasureString(text, Me._normalFont)
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 2.5F, _
                                     Me._currentY + Me._normalFontMarginTop)
                        Me._currentY += Me._normalFontHeight
                        text = "冷媒量(" & amount.ToString("0.000") & "kg)" _
                            & " 最小居室容量(" & bottomRoomCapacity.ToString("0.0") & "m3)"
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 3.5F, _
                                     Me._currentY + Me._normalFontMarginTop)
                        Me._currentY += Me._normalFontHeight
                        text = Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 52)
                        Dim bodyMeasureArea As Single = Me._infoArea.Width - Me._normalFontWidth * 3.5F
                        Dim stringArea As New SizeF(bodyMeasureArea, Me._normalFontHeight * 10)
                        Dim format As New StringFormat
                        format.Trimming = StringTrimming.Word
                        Me._textSize = g.MeasureString(text, Me._normalFont, stringArea, format)
                        Dim printArea As New RectangleF(columns(LimitDensityColumns.記号).Left + Me._normalFontWidth * 3.5F, _
                                                        Me._currentY + Me._normalFontMarginTop, _
                                                        bodyMeasureArea, _
                                                        Me._textSize.Height)
                        g.DrawString(text, _
                                     Me._normalFont, _
                                     Brushes.Black, _
                                     printArea, _
                                     format)
                        Me._currentY += printArea.Height + Me._normalFontMarginTop
                        format.Dispose()
                    End If

                End If
            Next
            ' The table bottom is where the last entry ended, and the frame below spans from the
            ' heading to it.
            Me._currentTableUnderLine = Me._currentY
            Me._currentY = Me._currentTableUnderLine
            g.DrawRectangle(Me._linePen, _
                            Me._infoArea.Left, _
                            Me._currentTableTopLine, _
                            Me._infoArea.Width, _
                            Me._currentTableUnderLine - Me._currentTableTopLine)
            g = Nothing
        End Sub

    End Class
End Namespace
