' Draws two tables of renewal-mode tubing systems onto a print page: out-of-range pipe counts per
' system, and the extra refrigerating-machine oil charge in cc per system. Both functions share
' the class's cursor fields (_currentY, _currentTableTopLine, _currentTableUnderLine) with the
' rest of the partial class, and both return the table's bottom Y. Called with getBlockSize =
' True, a function only advances the cursor to measure the height, then restores the cursor, so a
' caller can test whether the block fits before drawing it. Each table row shows up to four system
' columns, and a UX-1600 system takes two adjacent columns (①/②).
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects

Namespace PrintObjects
    Partial Class PrintSystemDiagram
        Inherits Belsara.PrintObjects.PrintDocumentBase

#Region " リニューアル用配管サイズシート出力 "

        ''' <summary>
        ''' リニューアル用配管サイズシート（配管サイズ）出力
        ''' </summary>
        Private Function SetRenewalSizeJudgeResult(ByVal e As Printing.PrintPageEventArgs,
                                            Optional ByVal getBlockSize As Boolean = False) As Single
            ' Returns the Y of the table's bottom edge, or 0 with nothing drawn when no system is
            ' in renewal mode. It walks _usedTubingSystems by position twice per row: once for the
            ' header labels and once for the values. Both walks advance the index the same way, so
            ' each label sits above its own value.
            Dim ret As Single = 0
            '配管計算対象系統数
            Dim totalSystemNo As Integer = 0
            ' Only renewal-mode systems are counted here, but the column walks below still give
            ' non-renewal systems a column slot and leave it blank.
            For Each item In _usedTubingSystems
                If item.Value.OperationMode = OperationModeKeys.リニューアル Then
                    totalSystemNo = totalSystemNo + 1
                End If
            Next
            If totalSystemNo = 0 Then
                Return 0
            End If
            ' With any UX-1600 system present, a row can use fewer than four systems, so the next
            ' row's start index is taken from the header walk (loopUp) instead of adding 4.
            Dim existedUXEquipment As Boolean = False
            'UX-1600機種が存在するか確認
            For Each s In _usedTubingSystems
                If s.Value.IsUXEquipment1600 Then
                    existedUXEquipment = True
                    Exit For
                End If
            Next

            ' These values are put back at the end when only the block size is wanted, so
            ' measuring leaves the page cursor unchanged.
            Dim currentYSave As Single = _currentY
            Dim currentTableUnderLineSave As Single = _currentTableUnderLine
            Dim currentTableTopLineSave As Single = _currentTableTopLine
            ret = 0

            With e.Graphics
                '項目文字列
                Dim txt As String = ""

                '列の情報を管理するリスト
                Dim columns As New SortedList(Of RenewalTubeColumnsHeader, ColumnInfo)
                Dim column As ColumnInfo

                '列位置計算
                column = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.36)
                ' The widths are 0.36 + 4 × 0.16 = 1.00 of _infoArea, so the columns fill it
                ' exactly; for a width of 500, the label column is 180 and each system column is
                ' 80.
                columns.Add(RenewalTubeColumnsHeader.液管サイズ, column)

                ' Each column starts at the previous column's right edge. Later code adds an
                ' Integer to RenewalTubeColumnsHeader._1 to reach _2.._4, which relies on those
                ' four keys having consecutive values.
                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._1, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._2, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._3, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._4, column)

                'リニューアル系統管理用インデックス変数
                Dim sIdx As Integer = 0

                'UX-1600対応機種処理中背可変フラグ
                Dim UX1600Flg As Boolean = False

                '縦区切り線が途切れてしまうため一旦下に下げる
                _currentTableUnderLine = _currentTableUnderLine + _normalFontHeight / 2
                ' Each row is 2 × _normalFontHeight tall: the system labels are on the first line
                ' and the values on the second. Trace with the under-line at 100, font height 10
                ' and _rowCount 2: the start becomes 105, row 1 runs 105–125, row 2 runs 125–145,
                ' and 145 is returned.
                For row As Integer = 1 To _rowCount
                    Dim sIdx_InitVal As Integer = sIdx
                    sIdx = sIdx_InitVal
                    'テーブルヘッダー部描画
                    _currentTableTopLine = _currentTableUnderLine
                    ' The flag is saved because the header walk changes it, and the value walk
                    ' must replay the same sequence from the same state.
                    Dim UX1600Flg_InitVal As Boolean = UX1600Flg
                    Dim loopUp As Integer = 0
                    If Not getBlockSize Then
                        txt = "配管サイズ"
                        _textSize = .MeasureString(txt, _normalFont)
                        .DrawString(txt, _normalFont, Brushes.Black, columns(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
                        txt = "許容範囲外配管数"
                        _textSize = .MeasureString(txt, _normalFont)
                        .DrawString(txt, _normalFont, Brushes.Black, columns(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight)
                        ' Header walk: each of the four columns takes the system at sIdx, and it
                        ' stops early once the list is used up.
                        For row2 As Integer = 0 To 3
                            If sIdx > _usedTubingSystems.Count - 1 Then
                                Exit For
                            End If
                            Dim tubingSys As TubingSystem = _usedTubingSystems.Values(sIdx)
                            'OperationMode：リニューアル
                            If tubingSys.OperationMode = OperationModeKeys.リニューアル Then
                                ' The label is the system's 1-based position in its owning
                                ' collection, padded to two digits; position index 4 prints
                                ' "[05]".
                                txt = "[" & (tubingSys.OwnerCollection.IndexOf(tubingSys) + 1).ToString("00") & "]"
                                ' A UX-1600 system is shown twice: the first visit sets the flag
                                ' and is marked ①, the second clears it and is marked ②.
                                If tubingSys.IsUXEquipment1600 Then
                                    If Not UX1600Flg Then
                                        txt = txt & "①"
                                        UX1600Flg = True
                                    Else
                                        txt = txt & "②"
                                        UX1600Flg = False
                                    End If
                                End If
                                _textSize = .MeasureString(txt, _normalFont)
                                .DrawString(txt, _normalFont, Brushes.Black, columns(RenewalTubeColumnsHeader._1 + row2).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
                            Else
                                ' A non-renewal UX-1600 system prints nothing, but it still
                                ' toggles the flag so that it uses two columns, as a renewal one
                                ' would.
                                If tubingSys.IsUXEquipment1600 Then
                                    If Not UX1600Flg Then
                                        UX1600Flg = True
                                    ElseIf UX1600Flg Then
                                        UX1600Flg = False
                                    End If
                                End If
                            End If
                            ' The index moves on only when the flag is clear, that is, after a
                            ' normal system or after the second half of a UX-1600 pair. If a pair
                            ' starts in column 4, the set flag carries its ② half into column 1 of
                            ' the next row.
                            If Not UX1600Flg Then
                                sIdx = sIdx + 1
                            End If
                        Next
                        ' loopUp holds the first system index for the next row. It is only filled
                        ' when drawing, because in measuring mode no walk runs.
                        If existedUXEquipment Then
                            loopUp = sIdx
                        End If
                        '項目名称セル内罫線
                        sIdx = sIdx_InitVal
                        ' Rewinding the index and flag lets the value walk below revisit exactly
                        ' the systems whose labels were just drawn.
                        UX1600Flg = UX1600Flg_InitVal

                        ' This line starts at the first system column, so it splits label from
                        ' value in the system columns only; the two-line label column stays
                        ' undivided.
                        .DrawLine(_linePen, columns(RenewalTubeColumnsHeader._1).Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
                        .DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight * 2, _infoArea.Right, _currentTableTopLine + _normalFontHeight * 2)
                    End If
                    ' The row's bottom is set from its top in both modes, so measuring mode
                    ' advances by the same height as drawing mode.
                    _currentY = _currentTableTopLine
                    _currentTableUnderLine = _currentY + _normalFontHeight * 2

                    If Not getBlockSize Then
                        '縦罫線
                        Dim line As Single
                        line = columns(RenewalTubeColumnsHeader.液管サイズ).Left + _
                               (columns(RenewalTubeColumnsHeader.液管サイズ).Width * 0.57)
                        '項目名称セル内縦罫線
                        .DrawLine(_linePen, columns(RenewalTubeColumnsHeader.液管サイズ).Left, _currentTableTopLine,
                                  columns(RenewalTubeColumnsHeader.液管サイズ).Left, _currentY)

                        '他縦罫線
                        For i As Integer = 0 To 3
                            ' These vertical lines run from the row's top to its bottom at the
                            ' left edge of each system column.
                            .DrawLine(_linePen, columns(RenewalTubeColumnsHeader._1 + i).Left,
                                      _currentTableTopLine, columns(RenewalTubeColumnsHeader._1 + i).Left, _currentTableUnderLine)
                        Next

                        '他横罫線
                        .DrawLine(_linePen, _infoArea.Left, _currentY, _infoArea.Right, _currentY)
                        '併記以下横線
                        .DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 2,
                                  _infoArea.Right, _currentY + _normalFontHeight * 2)
                        Dim tubingSystem As TubingSystem
                        Dim xPosition As Single
                        ' Value walk: it replays the header walk's index and flag steps, so each
                        ' count lands under its own label.
                        For i As Integer = 0 To 3
                            If sIdx > _usedTubingSystems.Count - 1 Then
                                Exit For
                            End If

                            tubingSystem = _usedTubingSystems.Values(sIdx)
                            xPosition = columns(RenewalTubeColumnsHeader._1 + i).Right - columns(RenewalTubeColumnsHeader._1).Width / 3 + _normalFontWidth / 2

                            ' Systems with no OutdoorUnitDivision get no value drawn.
                            If tubingSystem.OutdoorUnitDivision IsNot Nothing Then
                                If tubingSystem.OperationMode = OperationModeKeys.リニューアル Then
                                    Dim drawY As Single = _currentY
                                    Dim drawX As Single = xPosition
                                    ' For a normal system, the shown count comes from
                                    ' TubingSizePossibleRange. For a UX-1600 system, that count is
                                    ' replaced after TubeJudgement is run: the first column shows
                                    ' Eq1600TubingSizeErrorCount1 and the second shows
                                    ' Eq1600TubingSizeErrorCount2.
                                    Dim errorCounts As Integer = FixedDatas.TubingSizePossibleRange.GetPipeErrorCounts(tubingSystem)
                                    If tubingSystem.IsUXEquipment1600 Then
                                        tubingSystem.TubeJudgement()
                                        If Not UX1600Flg Then
                                            errorCounts = tubingSystem.Eq1600TubingSizeErrorCount1
                                            UX1600Flg = True
                                        Else
                                            errorCounts = tubingSystem.Eq1600TubingSizeErrorCount2
                                            UX1600Flg = False
                                        End If
                                    End If
                                    txt = errorCounts.ToString()
                                    _textSize = .MeasureString(txt, _normalFont)
                                    ' The value is centred in its column, one font height below
                                    ' the row top, under the label line.
                                    drawY = _currentY + _normalFontHeight + _normalFontMarginTop
                                    drawX = columns(RenewalTubeColumnsHeader._1 + i).Center - _textSize.Width / 2
                                    .DrawString(txt, _normalFont, Brushes.Black, drawX, drawY)
                                Else
                                    If tubingSystem.IsUXEquipment1600 Then
                                        If Not UX1600Flg Then
                                            UX1600Flg = True
                                        ElseIf UX1600Flg Then
                                            UX1600Flg = False
                                        End If
                                    End If
                                End If
                            End If
                            If Not UX1600Flg Then
                                sIdx = sIdx + 1
                            End If
                        Next

                        '兼用時値セット
                        sIdx = sIdx_InitVal
                        .DrawRectangle(_linePen, _
                                        _infoArea.Left, _
                                        _currentTableTopLine, _
                                        _infoArea.Width, _
                                        _currentTableUnderLine - _currentTableTopLine)
                    End If
                    _currentY = _currentTableUnderLine
                    sIdx = sIdx + 4
                    ' With UX-1600 systems present, the next row starts at the index that the
                    ' header walk reached. The flag is left as the walk ended, so a split pair
                    ' resumes with ②.
                    If existedUXEquipment Then
                        sIdx = loopUp
                    End If
                Next

            End With
            ' This is the bottom of the last row, or the start plus half a font height if
            ' _rowCount is below 1.
            ret = _currentTableUnderLine
            ' In measuring mode the cursor fields are restored, so only the returned bottom Y
            ' reports the size.
            If getBlockSize Then
                _currentY = currentYSave
                _currentTableTopLine = currentTableTopLineSave
                _currentTableUnderLine = currentTableUnderLineSave
            End If
            Return ret
        End Function

        ''' <summary>
        ''' リニューアル用配管サイズシート（冷凍機油追加チャージ量）出力
        ''' </summary>
        Private Function SetRenewalOilAddVolumes(ByVal e As Printing.PrintPageEventArgs,
                                                 Optional ByVal getBlockSize As Boolean = False) As Single
            ' Same layout and index walk as SetRenewalSizeJudgeResult. Each value here is the
            ' extra oil charge in cc from TubingSizePossibleRange.GetAddOilQuty, and it returns 0
            ' when no system is in renewal mode.
            Dim ret As Single = 0
            '配管計算対象系統数
            Dim totalSystemNo As Integer = 0
            For Each item In _usedTubingSystems
                If item.Value.OperationMode = OperationModeKeys.リニューアル Then
                    totalSystemNo = totalSystemNo + 1
                End If
            Next
            If totalSystemNo = 0 Then
                Return 0
            End If
            Dim existedUXEquipment As Boolean = False
            'UX-1600機種が存在するか確認
            For Each s In _usedTubingSystems
                If s.Value.IsUXEquipment1600 Then
                    existedUXEquipment = True
                    Exit For
                End If
            Next
            ' Saved so that a measuring call can put the cursor back at the end.
            Dim currentYSave As Single = _currentY
            Dim currentTableUnderLineSave As Single = _currentTableUnderLine    'ブロック区切りが変わったら以下の3行必須
            Dim currentTableTopLineSave As Single = _currentTableTopLine
            ret = 0

            With e.Graphics
                '項目文字列
                Dim txt As String = ""

                '列の情報を管理するリスト
                Dim columns As New SortedList(Of RenewalTubeColumnsHeader, ColumnInfo)
                Dim column As ColumnInfo

                '列位置計算
                column = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.36)
                columns.Add(RenewalTubeColumnsHeader.液管サイズ, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._1, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._2, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._3, column)

                column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
                columns.Add(RenewalTubeColumnsHeader._4, column)

                'リニューアル系統管理用インデックス変数
                Dim sIdx As Integer = 0

                'UX-1600対応機種処理中背可変フラグ
                Dim UX1600Flg As Boolean = False

                '縦区切り線が途切れてしまうため一旦下に下げる
                _currentTableUnderLine = _currentTableUnderLine + _normalFontHeight / 2
                ' Every row again takes 2 × _normalFontHeight, after a first offset of half a font
                ' height, whether drawing or measuring.
                For row As Integer = 1 To _rowCount
                    Dim sIdx_InitVal As Integer = sIdx
                    sIdx = sIdx_InitVal
                    'テーブルヘッダー部描画
                    _currentTableTopLine = _currentTableUnderLine
                    ' Kept so that the value walk can restart from the same UX-1600 pairing state
                    ' as the header walk.
                    Dim UX1600Flg_InitVal As Boolean = UX1600Flg
                    Dim loopUp As Integer = 0
                    If Not getBlockSize Then
                        txt = "冷凍機油"
                        _textSize = .MeasureString(txt, _normalFont)
                        .DrawString(txt, _normalFont, Brushes.Black, columns(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
                        txt = "追加チャージ量 (cc)"
                        _textSize = .MeasureString(txt, _normalFont)
                        .DrawString(txt, _normalFont, Brushes.Black, columns(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight)
                        ' Header walk: system labels for up to four columns, with a UX-1600 system
                        ' taking two columns marked ① and ②.
                        For row2 As Integer = 0 To 3
                            If sIdx > _usedTubingSystems.Count - 1 Then
                                Exit For
                            End If
                            Dim tubingSys As TubingSystem = _usedTubingSystems.Values(sIdx)
                            'OperationMode：リニューアル
                            If tubingSys.OperationMode = OperationModeKeys.リニューアル Then
                                ' The label is the 1-based position in the owning collection with
                                ' two digits; position index 0 prints "[01]".
                                txt = "[" & (tubingSys.OwnerCollection.IndexOf(tubingSys) + 1).ToString("00") & "]"
                                If tubingSys.IsUXEquipment1600 Then
                                    If Not UX1600Flg Then
                                        txt = txt & "①"
                                        UX1600Flg = True
                                    Else
                                        txt = txt & "②"
                                        UX1600Flg = False
                                    End If
                                End If
                                _textSize = .MeasureString(txt, _normalFont)
                                .DrawString(txt, _normalFont, Brushes.Black, columns(RenewalTubeColumnsHeader._1 + row2).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
                            Else
                                ' Non-renewal UX-1600 systems still toggle the flag, so they use
                                ' two blank columns and the pairing stays aligned.
                                If tubingSys.IsUXEquipment1600 Then
                                    If Not UX1600Flg Then
                                        UX1600Flg = True
                                    ElseIf UX1600Flg Then
                                        UX1600Flg = False
                                    End If
                                End If
                            End If
                            ' The index advances only after a normal system or after the ② half of
                            ' a UX-1600 pair.
                            If Not UX1600Flg Then
                                sIdx = sIdx + 1
                            End If
                        Next
                        If existedUXEquipment Then
                            loopUp = sIdx
                        End If
                        '項目名称セル内罫線
                        sIdx = sIdx_InitVal
                        UX1600Flg = UX1600Flg_InitVal

                        .DrawLine(_linePen, columns(RenewalTubeColumnsHeader._1).Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
                        .DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight * 2, _infoArea.Right, _currentTableTopLine + _normalFontHeight * 2)
                    End If
                    ' The row's bottom is fixed here in both modes, so measuring matches the drawn
                    ' height.
                    _currentY = _currentTableTopLine
                    _currentTableUnderLine = _currentY + _normalFontHeight * 2

                    If Not getBlockSize Then
                        '縦罫線
                        Dim line As Single
                        line = columns(RenewalTubeColumnsHeader.液管サイズ).Left + _
                               (columns(RenewalTubeColumnsHeader.液管サイズ).Width * 0.57)
                        '項目名称セル内縦罫線
                        .DrawLine(_linePen, columns(RenewalTubeColumnsHeader.液管サイズ).Left, _currentTableTopLine,
                                  columns(RenewalTubeColumnsHeader.液管サイズ).Left, _currentY)

                        '他縦罫線
                        For i As Integer = 0 To 3
                            .DrawLine(_linePen, columns(RenewalTubeColumnsHeader._1 + i).Left,
                                      _currentTableTopLine, columns(RenewalTubeColumnsHeader._1 + i).Left, _currentTableUnderLine)
                        Next

                        '他横罫線
                        .DrawLine(_linePen, _infoArea.Left, _currentY, _infoArea.Right, _currentY)
                        Dim tubingSystem As TubingSystem
                        Dim xPosition As Single
                        ' Value walk: it repeats the header walk's steps so that each oil amount
                        ' sits under its own label.
                        For i As Integer = 0 To 3
                            If sIdx > _usedTubingSystems.Count - 1 Then
                                Exit For
                            End If

                            tubingSystem = _usedTubingSystems.Values(sIdx)
                            xPosition = columns(RenewalTubeColumnsHeader._1 + i).Right - columns(RenewalTubeColumnsHeader._1).Width / 3 + _normalFontWidth / 2

                            If tubingSystem.OutdoorUnitDivision IsNot Nothing Then
                                If tubingSystem.OperationMode = OperationModeKeys.リニューアル Then
                                    Dim drawY As Single = _currentY
                                    Dim drawX As Single = xPosition
                                    ' The second argument picks the half of a UX-1600 pair: 1 for
                                    ' the first column and 2 for the second. A normal system
                                    ' always uses 1.
                                    Dim addOilQty As Double = FixedDatas.TubingSizePossibleRange.GetAddOilQuty(tubingSystem, 1)
                                    If tubingSystem.IsUXEquipment1600 Then
                                        If Not UX1600Flg Then
                                            addOilQty = FixedDatas.TubingSizePossibleRange.GetAddOilQuty(tubingSystem, 1)
                                            UX1600Flg = True
                                        Else
                                            addOilQty = FixedDatas.TubingSizePossibleRange.GetAddOilQuty(tubingSystem, 2)
                                            UX1600Flg = False
                                        End If
                                    End If
                                    ' A zero charge prints "-"; any other amount prints with no
                                    ' decimals, so 12.6 shows as "13".
                                    txt = If(addOilQty = 0, "-", addOilQty.ToString("#0"))
                                    _textSize = .MeasureString(txt, _normalFont)
                                    drawY = _currentY + _normalFontHeight + _normalFontMarginTop
                                    drawX = columns(RenewalTubeColumnsHeader._1 + i).Center - _textSize.Width / 2
                                    .DrawString(txt, _normalFont, Brushes.Black, drawX, drawY)
                                Else
                                    If tubingSystem.IsUXEquipment1600 Then
                                        If Not UX1600Flg Then
                                            UX1600Flg = True
                                        ElseIf UX1600Flg Then
                                            UX1600Flg = False
                                        End If
                                    End If
                                End If
                            End If
                            ' As in the header walk, the flag decides whether the next column
                            ' moves to the next system.
                            If Not UX1600Flg Then
                                sIdx = sIdx + 1
                            End If
                        Next

                        ' Here loopUp is taken again after the value walk, which advanced the
                        ' index by the same steps as the header walk.
                        If existedUXEquipment Then
                            loopUp = sIdx
                        End If
                        '兼用時値セット
                        sIdx = sIdx_InitVal
                        .DrawRectangle(_linePen, _
                                        _infoArea.Left, _
                                        _currentTableTopLine, _
                                        _infoArea.Width, _
                                        _currentTableUnderLine - _currentTableTopLine)
                    End If
                    _currentY = _currentTableUnderLine
                    ' Next row start: four systems on from this row's start, or loopUp when any
                    ' UX-1600 system exists.
                    sIdx = sIdx + 4
                    If existedUXEquipment Then
                        sIdx = loopUp
                    End If
                Next

            End With
            ' This is the bottom Y of the last row.
            ret = _currentTableUnderLine
            ' In measuring mode the cursor fields are put back, so the caller gets the height from
            ' the return value only.
            If getBlockSize Then
                _currentY = currentYSave
                _currentTableTopLine = currentTableTopLineSave
                _currentTableUnderLine = currentTableUnderLineSave
            End If
            Return ret
        End Function
#End Region

    End Class
End Namespace
