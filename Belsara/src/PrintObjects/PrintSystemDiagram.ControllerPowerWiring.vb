' Lays out three legend tables of the printed system diagram, one below another: a controller
' table filled from the master database's print table, a fixed table of power-supply wiring
' symbols, and a fixed table of power-wire line types. Each function starts its table half a text
' line below _currentTableUnderLine. It draws a header and then the rows, advancing _currentY by
' one text line per row, frames the table, and leaves _currentTableUnderLine at the table's bottom
' so the next table stacks beneath it. With getBlockSize set, the same layout runs without drawing
' and the three position fields are restored at the end, so the returned bottom coordinate
' measures the block without moving the page cursor.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Belsara.PrintObjects.PrintDocumentBase
Imports Belsara.DrawingObjects.Definitions
Imports System.Drawing

Namespace PrintObjects
Partial Friend Class PrintSystemDiagram
    Inherits PrintDocumentBase


    ''' <summary>
    ''' Draws the controller table, or only measures it when getBlockSize is True, and returns the Y
    ''' of its bottom edge.
    ''' </summary>
    Private Function SetController(ByVal e As PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single
        Dim oldY As Single = _currentY
        Dim oldUnderLine As Single = _currentTableUnderLine
        Dim oldTopLine As Single = _currentTableTopLine

        Dim result As Single = 0
        Dim str As String = ""
        Dim sysconnection As OleDbConnection
        Dim colInfo As ColumnInfo
        Dim infoColumns As SortedList(Of ControllerColumns, ColumnInfo)
        Dim asyncAdapter As OleDbDataAdapter
        Dim asyncDataset As DataSet
        Dim syncTbl As DataTable
        Dim syncRow As DataRow
        Dim imgCnt As Integer
        Dim s1 As String, s2 As String
        Dim width As Single
        Dim addY As Single, imgW As Single
        Dim rt As RectangleF
        Dim g As Graphics = e.Graphics
        Dim length As Integer
        Dim lastLength As Integer
        Dim cutStr As String = ""
        Dim lastCutSize As Integer = 0
        Dim i As Integer
        '操作配線系統図を印刷する
        _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2

        '項目幅
        infoColumns = New SortedList(Of ControllerColumns, ColumnInfo)
        ' Columns are laid end to end: each starts at the previous Left + Width, and the shares
        ' 0.1 + 0.3 + 0.6 fill the whole info area width.
        colInfo = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.1)
        infoColumns.Add(ControllerColumns.記号, colInfo)

        colInfo = New ColumnInfo(colInfo.Left + colInfo.Width, _infoArea.Width * 0.3)
        infoColumns.Add(ControllerColumns.コントローラ等の名称, colInfo)

        colInfo = New ColumnInfo(colInfo.Left + colInfo.Width, _infoArea.Width * 0.6)

        infoColumns.Add(ControllerColumns.品番, colInfo)
        '表題作成
        If Not getBlockSize Then

            ' Header texts are resource entries 20, 21 and 22 of the diagram text group, each
            ' centred over its column; the rule under the header sits one text line below the top
            ' line.
            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 20)
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(ControllerColumns.記号).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 21)
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(ControllerColumns.コントローラ等の名称).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 22)
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(ControllerColumns.品番).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
            g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)

        End If

        ' Rows start right below the header line, and this runs in measuring mode too, so the
        ' height includes the header.
        _currentY = _currentTableTopLine + _normalFontHeight

        ' The connection stays open until after the row loop, but Fill has already read every row
        ' into the DataSet before the loop starts.
        sysconnection = FixedDatas.GetMasterDatabaseConnection
        sysconnection.Open()
        ' Rows print in the table's [Order] column. The query also runs in size-only mode, because
        ' the rows and their wrapped lines set the height.
        asyncAdapter = New OleDbDataAdapter("SELECT * FROM [For Printing Diagram] ORDER BY [Order]", sysconnection)
        asyncDataset = New DataSet
        asyncAdapter.Fill(asyncDataset)
        syncTbl = asyncDataset.Tables(0)

        ' Each database row takes at least one text line, and a long model name adds one more line
        ' per wrap.
        For Each syncRow In syncTbl.Rows

            If Not getBlockSize Then

                s1 = syncRow("ImageName1").ToString
                s2 = syncRow("ImageName2").ToString

                ' imgCnt counts the non-empty image names so that the icons can be centred as a
                ' group.
                imgCnt = 0
                If s1.Length > 0 Then imgCnt += 1
                If s2.Length > 0 Then imgCnt += 1

                If imgCnt > 0 Then
                    'イメージを形成する座標を指定する
                    colInfo = infoColumns(ControllerColumns.記号)

                    ' addY here is a horizontal position: the symbol column centre minus half the
                    ' icons' total width. Example: column Left 100 and Width 50, font height 20
                    ' and top margin 4 give imgW 16; with two icons addY = 125 - 16 = 109, so the
                    ' icons cover 109 to 141, centred on 125.
                    addY = colInfo.Left + infoColumns(ControllerColumns.記号).Width / 2
                    imgW = _normalFontHeight - _normalFontMarginTop
                    addY = addY - (imgW * imgCnt / 2)

                    '外枠を作成する
                    rt = New RectangleF(addY, _currentY + _normalFontMarginTop / 2, imgW, imgW)

                    g.DrawImage(_root.ImageManager.GetImage(s1), rt)

                    If s2.Length > 0 Then
                        ' The second icon sits directly to the right of the first, with the same
                        ' size and row.
                        rt.Offset(imgW, 0)
                        g.DrawImage(_root.ImageManager.GetImage(s2), rt)
                    End If

                End If

                str = syncRow("DivisionName").ToString
                _textSize = g.MeasureString(str, _normalFont)
                ' The division name is left-aligned with half a character width of padding and is
                ' not wrapped.
                g.DrawString(str, _normalFont, Brushes.Black, infoColumns(ControllerColumns.コントローラ等の名称).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
            End If

                '品番が列幅を超える場合は、次の行に続けて印字する。
                str = syncRow("ModelName").ToString
                _textSize = g.MeasureString(str, _normalFont)
                ' Wrapping state: lastCutSize is the index where the current output line starts,
                ' cutStr is the text up to the latest comma on that line, and lastLength is the
                ' index just after that comma.
                cutStr = ""
                width = infoColumns(ControllerColumns.品番).Right - infoColumns(ControllerColumns.品番).Left

                lastCutSize = 0
                lastLength = 0

                ' i grows one character at a time, and length is the size of the pending segment.
                ' Example: for "AA,BB,CC" in a column narrower than five characters, i=3 stores
                ' cutStr "AA,". At i=5 the segment overflows, so "AA," is printed and the line
                ' restarts at 3. i=6 stores "BB,", and at i=8 "BB," is printed and the line
                ' restarts at 6. "CC" is left for after the loop, giving three lines.
                For i = 1 To str.Length
                    length = i - lastCutSize
                    If str.Substring(0, i).EndsWith(",") Then
                        cutStr = str.Substring(lastCutSize, length)
                        lastLength = i
                    End If
                    If g.MeasureString(str.Substring(lastCutSize, length), _normalFont).Width >= width Then
                        ' With no comma on the current line, the segment is cut just before the
                        ' character that made it overflow, and that character begins the next
                        ' line.
                        If cutStr = "" Then
                            If Not getBlockSize Then g.DrawString(str.Substring(lastCutSize, length - 1), _normalFont, Brushes.Black, infoColumns(ControllerColumns.品番).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                            lastCutSize = i - 1
                            _currentY += _normalFontHeight
                        Else
                            ' Otherwise the line breaks after the last comma, and the characters
                            ' scanned past it carry over into the next line.
                            If Not getBlockSize Then g.DrawString(cutStr, _normalFont, Brushes.Black, infoColumns(ControllerColumns.品番).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                            lastCutSize = lastLength
                            cutStr = ""
                            _currentY += _normalFontHeight
                        End If
                    End If
                Next

                ' The remaining tail is always printed on the last line; an empty model name gives
                ' an empty string, and the row stays one line high.
                If Not getBlockSize Then g.DrawString(str.Substring(lastCutSize), _normalFont, Brushes.Black, infoColumns(ControllerColumns.品番).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)

            ' Moves past the last line of this row, whether or not the model name wrapped.
            _currentY += _normalFontHeight
        Next

        sysconnection.Close()

        _currentTableUnderLine = _currentY

        If Not getBlockSize Then

            ' Column separators and the outer frame come last because the table height is only
            ' known after all rows are laid out.
            g.DrawLine(_linePen, infoColumns(ControllerColumns.コントローラ等の名称).Left, _currentTableTopLine, infoColumns(ControllerColumns.コントローラ等の名称).Left, _currentTableUnderLine)
            g.DrawLine(_linePen, infoColumns(ControllerColumns.品番).Left, _currentTableTopLine, infoColumns(ControllerColumns.品番).Left, _currentTableUnderLine)

            g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)

        End If

        ' Only clears the local reference; the Graphics comes from the event args and is not
        ' disposed here.
        g = Nothing
        Result = _currentTableUnderLine
        ' Measuring mode must leave the page cursor untouched, so the fields saved on entry are
        ' restored; in drawing mode they stay advanced for the next table.
        If getBlockSize = True Then
            _currentY = oldY
            _currentTableTopLine = oldTopLine
            _currentTableUnderLine = oldUnderLine
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Draws the fixed three-row legend of power-supply wiring symbols, or measures it, and returns
    ''' the table's bottom Y.
    ''' </summary>
    Private Function SetPowerSupplyWiringMark(ByVal e As PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single
        Dim oldY As Single = _currentY
        Dim oldUnderLine As Single = _currentTableUnderLine
        Dim oldTopLine As Single = _currentTableTopLine

        Dim result As Single = 0
        Dim str As String = ""
        Dim colInfo As ColumnInfo
        Dim infoColumns As SortedList(Of PowerMarkColumns, ColumnInfo)
        Dim cnt As Integer
        Dim imgW As Single, imgH As Single
        Dim keyName As String
        Dim point As SdoPoint
        Dim g As Graphics = e.Graphics

        _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2

        '項目幅
        infoColumns = New SortedList(Of PowerMarkColumns, ColumnInfo)
        ' The symbol column takes 15% of the width, and the name column takes the remaining 85%.
        colInfo = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.15)
        infoColumns.Add(PowerMarkColumns.記号, colInfo)

        colInfo = New ColumnInfo(colInfo.Left + colInfo.Width, _infoArea.Width * 0.85)
        infoColumns.Add(PowerMarkColumns.名称, colInfo)
        '表題作成
        If Not getBlockSize Then

            str = "記号"
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(PowerMarkColumns.記号).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

            str = "配線部材等の名称"
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(PowerMarkColumns.名称).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
            g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)

        End If

        _currentY = _currentTableTopLine + _normalFontHeight

        ' The row count is fixed at three, so in measuring mode the height is the header line plus
        ' three text lines.
        For cnt = 0 To 2
            If Not getBlockSize Then
                ' Icon sizes per row are a square of one text height, twice as wide for the
                ' breaker, and half size both ways for the pull box; with a text height of 20
                ' these are 20x20, 40x20 and 10x10.
                imgW = _normalFontHeight
                If cnt = 1 Then
                    imgW *= 2
                ElseIf cnt = 2 Then
                    imgW *= 0.5
                End If
                imgH = _normalFontHeight
                If cnt = 2 Then imgH *= 0.5
                ' The icon is centred horizontally in the symbol column and vertically in the row,
                ' so the 10x10 pull box in a 20-high row starts 5 below the row top.
                point = New SdoPoint(infoColumns(PowerMarkColumns.記号).Center - imgW / 2, _currentY + _normalFontHeight / 2 - imgH / 2)

                keyName = ""
                Select Case cnt
                    Case 0 : keyName = "power_switch"              '電源開閉器
                    Case 1 : keyName = "elb"                       '漏電遮断機(高調波対応品)
                    Case 2 : keyName = "pullbox"                   'プルボックス
                End Select

                ' A missing image key skips only the icon, and the name text is still printed.
                If _root.ImageManager.Contains(keyName) Then
                    g.DrawImage(_root.ImageManager.GetImage(keyName), CSng(point.X), CSng(point.Y), imgW, imgH)
                End If

                Select Case cnt
                    Case 0 : str = "電源開閉器"
                    Case 1 : str = "漏電遮断機(高調波対応品)"
                    Case 2 : str = "プルボックス"
                End Select
                _textSize = g.MeasureString(str, _normalFont)
                g.DrawString(str, _normalFont, Brushes.Black, infoColumns(PowerMarkColumns.名称).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)

            End If
            ' The row advance runs in both modes, so measuring gives the same height as drawing.
            _currentY += _normalFontHeight
        Next

        _currentTableUnderLine = _currentY

        If Not getBlockSize Then
            g.DrawLine(_linePen, infoColumns(PowerMarkColumns.名称).Left, _currentTableTopLine, infoColumns(PowerMarkColumns.名称).Left, _currentTableUnderLine)
            g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)
        End If

        g = Nothing
        Result = _currentTableUnderLine
        If getBlockSize = True Then
            _currentY = oldY
            _currentTableTopLine = oldTopLine
            _currentTableUnderLine = oldUnderLine
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Draws the four-row legend of power-wire line types, or measures it, and returns the bottom
    ''' Y. Each row shows a coloured line with slash marks for the wire count.
    ''' </summary>
    Private Function SetPowerSupplyWireType(ByVal e As PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single
        Dim oldY As Single = _currentY
        Dim oldUnderLine As Single = _currentTableUnderLine
        Dim oldTopLine As Single = _currentTableTopLine

        Dim result As Single = 0
        Dim str As String = ""
        Dim colInfo As ColumnInfo
        Dim infoColumns As SortedList(Of PowerWireColumns, ColumnInfo)
        Dim i As Integer, wireNum As Integer
        Dim pn As Pen, pn2 As Pen
        Dim x As Single, w As Single, ww As Single
        Dim j As Integer
        Dim g As Graphics = e.Graphics

        _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2

        '項目幅
        infoColumns = New SortedList(Of PowerWireColumns, ColumnInfo)
        ' The line sample column gets 20% of the width, and the names get the other 80%.
        colInfo = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.2)
        infoColumns.Add(PowerWireColumns.線種, colInfo)

        colInfo = New ColumnInfo(colInfo.Left + colInfo.Width, _infoArea.Width * 0.8)
        infoColumns.Add(PowerWireColumns.名称, colInfo)
        '表題作成
        If Not getBlockSize Then

            str = "図面線種"
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(PowerWireColumns.線種).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

            str = "配線部材等の名称"
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, infoColumns(PowerWireColumns.名称).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
            g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
        End If

        _currentY = _currentTableTopLine + _normalFontHeight


        For i = 0 To 3
            If Not getBlockSize Then
                ' wireNum is the number of slash ticks drawn across the sample line; every case
                ' sets it along with the row label.
                wireNum = 2
                Select Case i
                    Case 0 : wireNum = 3 : str = "三相200V 電源配線、室内外3線式"
                    Case 1 : wireNum = 4 : str = "三相三線400V 電源配線"
                    Case 2 : wireNum = 5 : str = "三相三線440V電源配線"
                    Case 3 : wireNum = 2 : str = "単相200V 電源配線"
                End Select

                ' Only the single-phase row uses the single-wire colour, and the other rows share
                ' the multiple-wire colour. Each row makes a new pen, which Finally disposes even
                ' if drawing throws.
                pn = New Pen(If(i = 3, SpgDrawingConfig.PowerSupplyWire_Single, SpgDrawingConfig.PowerSupplyWire_Multiple), 1)
                Try
                    ' The sample line runs across the column at mid-row, inset by one character
                    ' width at each end.
                    g.DrawLine(pn, infoColumns(PowerWireColumns.線種).Left + _normalFontWidth, _currentY + _normalFontHeight / 2, infoColumns(PowerWireColumns.線種).Left + infoColumns(PowerWireColumns.線種).Width - _normalFontWidth, _currentY + _normalFontHeight / 2)
                Finally
                    If pn IsNot Nothing Then pn.Dispose()
                End Try
                pn2 = New Pen(If(i = 3, SpgDrawingConfig.PowerSupplyWire_Single, SpgDrawingConfig.PowerSupplyWire_Multiple), 0)
                Try
                    ' Ticks are spaced a third of a character width apart. Example: fontWidth 12,
                    ' wireNum 3 and column centre 60 give w 4, ww 12 and x starting at 54, so the
                    ' ticks are centred at 54, 58 and 62.
                    w = _normalFontWidth / 3
                    ww = wireNum * w
                    x = infoColumns(PowerWireColumns.線種).Left + infoColumns(PowerWireColumns.線種).Width / 2 - ww / 2
                    For j = 0 To wireNum - 1
                        ' Each tick rises to the right, from a quarter text height below the
                        ' sample line to a quarter above it, and is one tick spacing wide.
                        g.DrawLine(pn2, x - w / 2, _currentY + _normalFontHeight / 2 + _normalFontHeight / 4, x + w / 2, _currentY + _normalFontHeight / 2 - _normalFontHeight / 4)
                        x += w
                    Next

                Finally
                    If pn2 IsNot Nothing Then pn2.Dispose()
                End Try
                _textSize = g.MeasureString(str, _normalFont)
                g.DrawString(str, _normalFont, Brushes.Black, infoColumns(PowerWireColumns.名称).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
            End If
            _currentY += _normalFontHeight
        Next

        _currentTableUnderLine = _currentY

        If Not getBlockSize Then
            g.DrawLine(_linePen, infoColumns(PowerWireColumns.名称).Left, _currentTableTopLine, infoColumns(PowerWireColumns.名称).Left, _currentTableUnderLine)
            g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)
        End If

        g = Nothing
        Result = _currentTableUnderLine
        ' This is the same restore as in the other two tables, so measuring any of them leaves the
        ' page cursor where it was.
        If getBlockSize = True Then
            _currentY = oldY
            _currentTableTopLine = oldTopLine
            _currentTableUnderLine = oldUnderLine
        End If
        Return Result
    End Function

End Class
End Namespace
