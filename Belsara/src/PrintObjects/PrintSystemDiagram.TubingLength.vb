' Draws the refrigerant tubing length check tables of the system diagram printout. When asked only
' for their size, it measures how far down they would reach instead. SetRefrigerantTubingLength
' lays out one bordered table for each row up to _rowCount. Each table has a label column and four
' system columns fed from _usedTubingSystems, and it lists every check item that any of the row's
' systems carries, with its value, a text, its maximum and an error mark. A UX 1600 system fills
' two adjacent columns, so the walk over systems keeps both an index and a pending-second flag.
' The method starts from, and moves, the shared fields _currentY, _currentTableTopLine and
' _currentTableUnderLine.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Drawing.Printing
Imports Talvato
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects

Namespace PrintObjects
    Partial Friend Class PrintSystemDiagram
        Inherits PrintDocumentBase

#Region "プライベート変数"

        '標準文字の幅（黒点間と同じ）
        '標準文字の高さ
        'テーブル下線のＹ座標
        'テーブル上線のＹ座標

#End Region

        ''' <summary>
        ''' Returns the Y of the last table's bottom line. With getBlockSize True nothing is drawn,
        ''' but heights are added the same way as when drawing, and the three position fields are
        ''' put back at the end, so the caller learns the block's bottom without the layout moving.
        ''' </summary>
        Private Function SetRefrigerantTubingLength(ByVal e As PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single
            Dim result As Single
            Dim hasUXEquipment1600 As Boolean
            Dim saveTableTopLine, saveTableUnderLine As Single
            ' Saved so that a measure-only call can leave _currentY and both table lines as they
            ' were.
            Dim saveY As Single = _currentY
            saveTableUnderLine = _currentTableUnderLine
            saveTableTopLine = _currentTableTopLine
            result = 0
            Dim str As String = ""
            hasUXEquipment1600 = False
            ' If any UX 1600 system is present, rows advance by the tracked position, because a
            ' system may span two columns or be split across rows; otherwise they advance by four.
            For Each pair As KeyValuePair(Of Integer, TubingSystem) In _usedTubingSystems
                If pair.Value.IsUXEquipment1600 Then
                    hasUXEquipment1600 = True
                    Exit For
                End If
            Next

            Dim column As ColumnInfo
            Dim columns As SortedList(Of TubingLengthColumns, ColumnInfo)
            Dim pendingSecond As Boolean
            Dim systemIndex As Integer
            With e.Graphics
                systemIndex = 0
                ' Leaves half a line of gap above the first table; later tables start right on the
                ' previous table's bottom line.
                _currentTableUnderLine += _normalFontHeight / 2

                columns = New SortedList(Of TubingLengthColumns, ColumnInfo)
                ' The label column takes 32% of the area and each of the four system columns 17%,
                ' which adds up to the full width; for example, a 1000-wide area gives lefts at 0,
                ' 320, 490, 660 and 830 from the area's left.
                column = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.32F)
                columns.Add(TubingLengthColumns.許容範囲, column)
                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.17F)
                columns.Add(TubingLengthColumns._1, column)
                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.17F)
                columns.Add(TubingLengthColumns._2, column)
                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.17F)
                columns.Add(TubingLengthColumns._3, column)
                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.17F)
                columns.Add(TubingLengthColumns._4, column)

                ' True means the system at systemIndex has had its first column shown and its
                ' second column is still to come.
                pendingSecond = False
                For row As Integer = 1 To _rowCount
                    ' Each row walks the same systems several times (header labels, key
                    ' collection, each item line), and these saved values let every pass rewind to
                    ' the row's first system.
                    Dim rowStartIndex As Integer = systemIndex
                    Dim rowStartPendingSecond As Boolean = pendingSecond
                    Dim nextIndex As Integer = 0
                    Dim nextPendingSecond As Boolean = False

                    ' Each table starts where the previous one ended.
                    _currentTableTopLine = _currentTableUnderLine

                    ' The header is only drawn when printing; its two lines of height are still
                    ' counted further down.
                    If Not getBlockSize Then
                        str = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 27)
                        _textSize = .MeasureString(str, _normalFont)
                        .DrawString(str, _normalFont, Brushes.Black, columns(TubingLengthColumns.許容範囲).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

                        str = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 28)
                        _textSize = .MeasureString(str, _normalFont)
                        .DrawString(str, _normalFont, Brushes.Black, columns(TubingLengthColumns.許容範囲).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)

                        str = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 29)
                        _textSize = .MeasureString(str, _normalFont)
                        ' Centred over the combined width of the four system columns, on the line
                        ' above the system labels.
                        .DrawString(str, _normalFont, Brushes.Black, columns(TubingLengthColumns._1).Left + (columns(TubingLengthColumns._1).Width * 4 - _textSize.Width) / 2, _currentTableTopLine + _normalFontMarginTop)

                        For col As Integer = 0 To 3
                            If systemIndex > _usedTubingSystems.Count - 1 Then Exit For
                            Dim ts As TubingSystem = _usedTubingSystems.Values(systemIndex)
                            ' The label is the system's position in its own collection plus one,
                            ' in two digits, so position 4 gives "[05]"; it is not the position in
                            ' _usedTubingSystems.
                            str = "[" & (ts.OwnerCollection.IndexOf(ts) + 1).ToString("00") & "]"
                            ' A UX 1600 system gets two columns, marked ① then ②; the flag flips
                            ' each time so the next column knows which half it shows.
                            If ts.IsUXEquipment1600 Then
                                If Not pendingSecond Then
                                    str &= "①"
                                    pendingSecond = True
                                Else
                                    str &= "②"
                                    pendingSecond = False
                                End If
                            End If
                            _textSize = .MeasureString(str, _normalFont)
                            .DrawString(str, _normalFont, Brushes.Black, columns(CType(1 + col, TubingLengthColumns)).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)
                            ' The index only moves on once both halves of a UX 1600 system are
                            ' placed. For example, systems A, B (UX) and C fill the four columns
                            ' as A, B①, B②, C and leave systemIndex three past the row start.
                            If Not pendingSecond Then systemIndex += 1
                        Next
                        ' Records where the next row begins. If a UX 1600 system's first half took
                        ' the fourth column, the next row starts with its ② half.
                        If hasUXEquipment1600 Then
                            nextIndex = systemIndex
                            nextPendingSecond = pendingSecond
                        End If
                        systemIndex = rowStartIndex
                        pendingSecond = rowStartPendingSecond

                        ' The upper rule spans only the system columns, under the centred heading;
                        ' the lower rule closes the two-line header across the whole width.
                        .DrawLine(_linePen, columns(TubingLengthColumns._1).Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
                        .DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight * 2, _infoArea.Right, _currentTableTopLine + _normalFontHeight * 2)
                    End If

                    ' Item lines begin below the two header lines, both when drawing and when
                    ' measuring.
                    _currentY = _currentTableTopLine + _normalFontHeight * 2

                    '表示する項目を集める
                    Dim itemKeys As New Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItemKeys)
                    ' Gathers each item type carried by any system column in the row; the
                    ' Dictionary serves as a set, so an item type repeated across systems is
                    ' listed once.
                    For col As Integer = 0 To 3
                        If systemIndex > _usedTubingSystems.Count - 1 Then Exit For
                        Dim ts As TubingSystem = _usedTubingSystems.Values(systemIndex)
                        Dim checkItems As Dictionary(Of TubingLengthCheckItemKeys, SpgGlobalModule.TubingLengthCheckItem) = ts.LengthCheckItems
                        ' Mirrors the header pass: the first half of a UX 1600 system uses
                        ' LengthCheckItems, and the second half uses EqLengthCheckItems2.
                        If ts.IsUXEquipment1600 Then
                            If pendingSecond Then
                                checkItems = ts.EqLengthCheckItems2
                                pendingSecond = False
                            Else
                                pendingSecond = True
                            End If
                        End If
                        For Each item As SpgGlobalModule.TubingLengthCheckItem In checkItems.Values
                            If Not itemKeys.ContainsKey(item.ItemType) Then
                                itemKeys.Add(item.ItemType, item.ItemType)
                            End If
                        Next
                        If Not pendingSecond Then systemIndex += 1
                    Next
                    ' Set here as well because in measure-only mode the header pass, which also
                    ' sets these, is skipped.
                    If hasUXEquipment1600 Then
                        nextIndex = systemIndex
                        nextPendingSecond = pendingSecond
                    End If
                    systemIndex = rowStartIndex
                    pendingSecond = rowStartPendingSecond

                    ' Draws one table line for each collected key; a system without that key
                    ' leaves its cell empty.
                    For Each key As TubingLengthCheckItemKeys In itemKeys.Keys
                        If Not getBlockSize Then
                            Dim keyItem As New SpgGlobalModule.TubingLengthCheckItem(key)
                            ' These two keys get an extra heading line above the usual label line,
                            ' so each takes two lines of height.
                            Select Case key
                                Case TubingLengthCheckItemKeys.限界濃度
                                    str = "限界濃度"
                                    .DrawString(str, _normalFont, Brushes.Black, columns(TubingLengthColumns.許容範囲).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                                    _currentY += _normalFontHeight
                                Case TubingLengthCheckItemKeys.各室外機から第一分岐最大
                                    str = "各室外機から室外第一分岐まで"
                                    .DrawString(str, _normalFont, Brushes.Black, columns(TubingLengthColumns.許容範囲).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                                    _currentY += _normalFontHeight
                            End Select

                            Select Case key
                                Case TubingLengthCheckItemKeys.各室外機から第一分岐最大
                                    str = "の最大長(m)"
                                Case Else
                                    ' The label is the text for the item's TextKey, followed by
                                    ' the text two keys further on in parentheses.
                                    str = _root.TextManager.GetText(keyItem.TextKey) & "(" & _root.TextManager.GetText(CInt(keyItem.TextKey) + 2) & ")"
                            End Select
                            _textSize = .MeasureString(str, _normalFont)
                            Dim drawFont As Font = _normalFont
                            .DrawString(str, drawFont, Brushes.Black, columns(TubingLengthColumns.許容範囲).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)

                            ' Uses the same walk as the key collection, so each value lands under
                            ' the header label of its system and half.
                            For col As Integer = 0 To 3
                                If systemIndex > _usedTubingSystems.Count - 1 Then Exit For
                                Dim ts As TubingSystem = _usedTubingSystems.Values(systemIndex)
                                Dim itemCount As Integer = 0
                                Dim checkItems As Dictionary(Of TubingLengthCheckItemKeys, SpgGlobalModule.TubingLengthCheckItem) = ts.LengthCheckItems
                                If ts.IsUXEquipment1600 Then
                                    If pendingSecond Then
                                        checkItems = ts.EqLengthCheckItems2
                                        pendingSecond = False
                                    Else
                                        pendingSecond = True
                                    End If
                                End If
                                For Each checkItem As SpgGlobalModule.TubingLengthCheckItem In checkItems.Values
                                    If checkItem.ItemType = key Then
                                        Dim valueFormat As String = ""
                                        Dim maxFormat As String = ""
                                        ' The limit concentration items and the maximum
                                        ' refrigerant amount show two decimals and the rest show
                                        ' one, so 12.345 prints as "12.35" or "12.3".
                                        Select Case key
                                            Case TubingLengthCheckItemKeys.限界濃度, TubingLengthCheckItemKeys.限界濃度_最下階, TubingLengthCheckItemKeys.最大冷媒量
                                                valueFormat = "0.00"
                                                maxFormat = "0.00"
                                            Case Else
                                                valueFormat = "0.0"
                                                maxFormat = valueFormat
                                        End Select

                                        '値
                                        str = checkItem.Value.ToString(valueFormat)
                                        _textSize = .MeasureString(str, _normalFont)
                                        ' Right-aligned to a point about a third into the column
                                        ' plus 1.15 character widths, so values of different
                                        ' lengths line up on their last digit.
                                        .DrawString(str, _normalFont, Brushes.Black, columns(CType(1 + col, TubingLengthColumns)).Left + columns(TubingLengthColumns._1).Width / 3 - _textSize.Width + _normalFontWidth * 0.75F + CSng(_normalFontWidth * 0.4), _currentY + _normalFontMarginTop)

                                        ' The text one key past TextKey is drawn centred in the
                                        ' cell, between the value and the maximum.
                                        str = _root.TextManager.GetText(CInt(checkItem.TextKey) + 1)
                                        _textSize = .MeasureString(str, _normalFont)
                                        .DrawString(str, _normalFont, Brushes.Black, columns(CType(1 + col, TubingLengthColumns)).Center - _textSize.Width / 2 + CSng(_normalFontWidth * 0.4), _currentY + _normalFontMarginTop)

                                        '最大値
                                        str = checkItem.MaxValue.ToString(maxFormat)
                                        _textSize = .MeasureString(str, _normalFont)
                                        ' Right-aligned just inside the column's right edge.
                                        .DrawString(str, _normalFont, Brushes.Black, columns(CType(1 + col, TubingLengthColumns)).Right - _textSize.Width - _normalFontWidth / 3 + _normalFontWidth * 1 / 4, _currentY + _normalFontMarginTop)

                                        ' An asterisk near the column's left edge marks an item
                                        ' whose IsError is set.
                                        If checkItem.IsError Then
                                            str = "*"
                                            _textSize = .MeasureString(str, _normalFont)
                                            .DrawString(str, _normalFont, Brushes.Black, columns(CType(1 + col, TubingLengthColumns)).Left + _normalFontWidth / 5, _currentY + _normalFontMarginTop)
                                        End If
                                        ' Only the first matching item of a system is shown.
                                        Exit For
                                    End If
                                Next
                                ' Advances by the same rule as the header pass, so every column
                                ' stays with the same system and half.
                                If Not pendingSecond Then systemIndex += 1
                            Next
                            ' Rewinds so the next key's line walks the row's systems from the
                            ' start again.
                            systemIndex = rowStartIndex
                            pendingSecond = rowStartPendingSecond
                        End If
                        ' In measure-only mode the extra heading line of these two keys is never
                        ' added inside the drawing branch, so it is added here to keep both
                        ' heights equal; change the two places together.
                        If getBlockSize AndAlso (key = TubingLengthCheckItemKeys.限界濃度 OrElse key = TubingLengthCheckItemKeys.各室外機から第一分岐最大) Then _currentY += _normalFontHeight
                        _currentY += _normalFontHeight
                    Next

                    ' The table bottom is where the last item line ended; with no keys, the table
                    ' is just the two header lines.
                    _currentTableUnderLine = _currentY

                    If Not getBlockSize Then
                        ' The divider left of the first system column runs the full height,
                        ' through the heading; the other three start under the heading's rule so
                        ' the heading spans all four columns.
                        .DrawLine(_linePen, columns(TubingLengthColumns._1).Left, _currentTableTopLine, columns(TubingLengthColumns._1).Left, _currentTableUnderLine)
                        For col As Integer = 0 To 2
                            .DrawLine(_linePen, columns(CType(2 + col, TubingLengthColumns)).Left, _currentTableTopLine + _normalFontHeight, columns(CType(2 + col, TubingLengthColumns)).Left, _currentTableUnderLine)
                        Next
                        .DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)
                    End If

                    _currentY = _currentTableUnderLine

                    ' Without UX 1600 systems each row used exactly four systems; with them, the
                    ' position found while walking the row replaces this.
                    systemIndex += 4
                    If hasUXEquipment1600 Then
                        systemIndex = nextIndex
                        pendingSecond = nextPendingSecond
                    End If
                Next
            End With

            ' The bottom of the last table, or the start position plus half a line if _rowCount is
            ' zero or less.
            result = _currentTableUnderLine

            ' Measure-only calls restore the layout fields so nothing appears to have moved.
            If getBlockSize Then
                _currentY = saveY
                _currentTableTopLine = saveTableTopLine
                _currentTableUnderLine = saveTableUnderLine
            End If

            Return result
        End Function

    End Class
End Namespace
