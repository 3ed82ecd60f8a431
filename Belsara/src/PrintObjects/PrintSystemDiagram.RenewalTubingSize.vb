' Draws, or only measures, the renewal refrigerant piping table of the system diagram printout.
' Each block has up to four tubing-system columns. It lists seven fixed liquid pipe sizes with
' their added refrigerant per metre, each column's summed pipe length and subtotal per size, and a
' six-row totals area below. With getBlockSize set, the same layout arithmetic runs without
' drawing and then _currentY, _currentTableTopLine and _currentTableUnderLine are restored, so a
' caller can learn the table's bottom position before printing. A position counter and the
' is1600subTube flag are walked over the same four columns in several passes and reset between
' them, so a system with IsUXEquipment1600 fills two adjacent columns in every pass.
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports System.Drawing.Printing
Imports Talvato.SpgGlobalModule

Namespace PrintObjects

    ''' <summary>
    ''' システム概念図印刷クラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class PrintSystemDiagram
        Inherits PrintDocumentBase


#Region "非公開メソッド"


#Region "リニューアル冷媒配管"
        ''' <summary>
        ''' リニューアル冷媒配管表のサイズを設定
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function SetRenewalTubingSize(ByVal e As System.Drawing.Printing.PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single

            ' Renewal systems are counted only to decide whether a table exists at all; the count
            ' is not used afterwards.
            Dim renewalSystemCnt As Integer = 0
            For Each dispTubingSystem As KeyValuePair(Of Integer, TubingSystem) In _usedTubingSystems

                '冷媒配管系統がリニューアルの場合
                If dispTubingSystem.Value.OperationMode = OperationModeKeys.リニューアル Then
                    renewalSystemCnt += 1
                End If

            Next

            'リニューアル冷媒配管系統が1つもない場合
            If renewalSystemCnt = 0 Then
                ' With no renewal system nothing is drawn or measured and the shared position
                ' fields are left as they were, so the caller gets 0 rather than a Y position.
                Return 0
            End If

            'CS1600400系統が含まれているか確認
            Dim is1600tubesystem As Boolean = False
            ' Whether any used system, renewal or not, is a 1600 system decides at the end of each
            ' block how the next block's starting column is found.
            For Each dispTubingSystem As KeyValuePair(Of Integer, TubingSystem) In _usedTubingSystems
                If dispTubingSystem.Value.IsUXEquipment1600 Then
                    is1600tubesystem = True
                    Exit For
                End If
            Next

            'CS1600を含むかどうかで印刷事態が最大2回になることも
            Dim basePosition As Single = _currentY
            Dim baseUnderLine As Single = _currentTableUnderLine
            Dim baseTopLine As Single = _currentTableTopLine

            ' Receives _currentTableUnderLine after the last block, so the returned value is an
            ' absolute Y on the page, not a difference from basePosition.
            Dim renewalTublingTableHeight As Single = 0

            '(IN)　リニューアル冷媒管　液管サイズ,追加冷媒量(kg/m) 
            Dim dLiquidSize As Decimal() = New Decimal() {6.35D, 9.52D, 12.7D, _
                                                               15.88D, 19.05D, 22.22D, 25.4D}
            ' Parallel to dLiquidSize: index i pairs a liquid pipe diameter with its added
            ' refrigerant per metre, e.g. index 1 pairs 9.52 with 0.056. Both arrays must keep the
            ' same length, because every size loop below indexes both with one counter.
            Dim dAddGaz As Decimal() = New Decimal() {0.026D, 0.056D, 0.128D, _
                                                           0.185D, 0.259D, 0.366D, 0.456D}

            'グラフィックの局所変数準備
            Dim g As Graphics = e.Graphics

            '表示中の文字列
            Dim dispString As String = ""

            ' Six columns laid left to right, each starting at the previous one's right edge: 18%
            ' + 18% + 4 x 16% = 100% of _infoArea.Width. With Left 0 and Width 1000 they span
            ' 0-180, 180-360, 360-520, 520-680, 680-840 and 840-1000. Later code picks the system
            ' columns with CType(2 + j, RenewalTubeColumnsHeader), so _1 to _4 are used as if
            ' their enum values were 2 to 5.
            Dim SplitColumnsHeaders As New SortedList(Of RenewalTubeColumnsHeader, Belsara.PrintObjects.PrintDocumentBase.ColumnInfo)
            '表のカラムサイズ
            '液管サイズ
            Dim SplitColumnsInfo As New Belsara.PrintObjects.PrintDocumentBase.ColumnInfo( _
            _infoArea.Left, _infoArea.Width * 0.18F)
            SplitColumnsHeaders.Add(RenewalTubeColumnsHeader.液管サイズ, SplitColumnsInfo)

            '追加冷媒量
            SplitColumnsInfo = New Belsara.PrintObjects.PrintDocumentBase.ColumnInfo( _
            SplitColumnsInfo.Left + SplitColumnsInfo.Width, _infoArea.Width * 0.18F)
            SplitColumnsHeaders.Add(RenewalTubeColumnsHeader.追加冷媒量, SplitColumnsInfo)

            '1
            SplitColumnsInfo = New Belsara.PrintObjects.PrintDocumentBase.ColumnInfo( _
            SplitColumnsInfo.Left + SplitColumnsInfo.Width, _infoArea.Width * 0.16F)
            ' The four system columns share one width; later placement uses the width of _1 for
            ' all of them, and the spanning header is centred over four times that width.
            SplitColumnsHeaders.Add(RenewalTubeColumnsHeader._1, SplitColumnsInfo)

            '2
            SplitColumnsInfo = New Belsara.PrintObjects.PrintDocumentBase.ColumnInfo( _
            SplitColumnsInfo.Left + SplitColumnsInfo.Width, _infoArea.Width * 0.16F)
            SplitColumnsHeaders.Add(RenewalTubeColumnsHeader._2, SplitColumnsInfo)

            '3
            SplitColumnsInfo = New Belsara.PrintObjects.PrintDocumentBase.ColumnInfo( _
            SplitColumnsInfo.Left + SplitColumnsInfo.Width, _infoArea.Width * 0.16F)
            SplitColumnsHeaders.Add(RenewalTubeColumnsHeader._3, SplitColumnsInfo)

            '4
            SplitColumnsInfo = New Belsara.PrintObjects.PrintDocumentBase.ColumnInfo( _
            SplitColumnsInfo.Left + SplitColumnsInfo.Width, _infoArea.Width * 0.16F)
            SplitColumnsHeaders.Add(RenewalTubeColumnsHeader._4, SplitColumnsInfo)

            ' Positional index into _usedTubingSystems.Values for the next column's system.
            ' Together with is1600subTube it identifies a column, because one 1600 system fills
            ' two columns and the index stays put between them.
            Dim dispTubingSystemCurrentCount As Integer = 0 '表示中冷媒管系統
            '初期冷媒充填量タイトル印刷
            Dim is1600subTube As Boolean = False '1600系統の1系統目を印刷するか2系統目を印刷するか
            ' A half-row gap is added once above the first block; later blocks start directly on
            ' the previous block's bottom line.
            _currentTableUnderLine += _normalFontHeight / 2

            ' Each iteration lays out one block, 15 rows tall: 2 header rows, 7 size rows and 6
            ' totals rows. With _normalFontHeight 10 a block spans 150 units below its top line.
            For i As Integer = 1 To _rowCount
                ' The block's starting position is saved so that the data, header, value and
                ' totals passes can each walk the same four columns and be reset to it.
                Dim currentDispCount As Integer = dispTubingSystemCurrentCount
                Dim current1600subTube As Boolean = is1600subTube

                Dim start1600DispCul = 0
                Dim start1600DispRow = False

                ' Keys are column positions 0 to 3. Only columns holding a renewal system get an
                ' entry, so a non-renewal system still uses up its column but leaves it blank.
                Dim renewalSystems = New Dictionary(Of Integer, List(Of _RenTube))
                For renSysCol = 0 To 3

                    Dim renewalSystem = New List(Of _RenTube)

                    '4系統まで表示完了している場合処理を終わる
                    If dispTubingSystemCurrentCount > _usedTubingSystems.Count - 1 Then
                        Exit For
                    End If

                    '冷媒管系統
                    Dim tubSys As TubingSystem = _usedTubingSystems.Values(dispTubingSystemCurrentCount)

                    'リニューアル系統でなければ無視
                    If tubSys.OperationMode = OperationModeKeys.リニューアル Then

                        ' A 1600 system contributes two columns: the first visit takes
                        ' Eq1600Tubes1 and sets is1600subTube, the second takes Eq1600Tubes2 and
                        ' clears it. Example with renewal systems A, B (1600) and C: columns 0 to
                        ' 3 show A, B's first tubes, B's second tubes and C, and the counter ends
                        ' at 3.
                        Dim targetTubes As Tubes = tubSys.Tubes
                        If (tubSys.IsUXEquipment1600) Then
                            If Not is1600subTube Then

                                targetTubes = tubSys.Eq1600Tubes1
                                is1600subTube = True

                            ElseIf is1600subTube Then

                                targetTubes = tubSys.Eq1600Tubes2
                                is1600subTube = False

                            End If
                        End If

                        'リニューアル冷媒管情報作成
                        For liq As Integer = 0 To dLiquidSize.Length - 1
                            ' One entry per table size is built even when no tube matches, so
                            ' every list holds seven entries and renewalSystems(j)(size) below
                            ' stays in range.
                            Dim renTube As New _RenTube(dLiquidSize(liq), dAddGaz(liq))

                            For Each aTube As Tube In targetTubes
                                ' Only tubes with both renewal pipe strings filled in and a
                                ' positive length are counted; the others add nothing.
                                If aTube.RenewalGazPipe.Length > 0 AndAlso aTube.RenewalLiquidPipe.Length > 0 AndAlso aTube.Length > 0 Then
                                    ' The liquid pipe string is converted to Double and must equal
                                    ' the table size exactly, e.g. "9.52" matches 9.52D; a string
                                    ' that cannot convert throws here.
                                    If renTube.LiquidSize = CType(aTube.RenewalLiquidPipe, Double) Then
                                        ' Each tube's length is rounded to one decimal before
                                        ' summing, e.g. 3.46 and 2.04 add as 3.5 + 2.0 = 5.5.
                                        renTube.Length += Math.Round(aTube.Length, 1)
                                    End If
                                End If
                            Next
                            ' Subtotal per size, e.g. 5.5 m of 9.52 pipe at 0.056 gives 0.308. A
                            ' size with no matching tubes keeps 0 and later prints as "-".
                            renTube.TotalAddGaz = renTube.AddGaz * renTube.Length

                            renewalSystem.Add(renTube)

                        Next

                    ElseIf tubSys.IsUXEquipment1600 Then

                        ' A non-renewal 1600 system still toggles the flag so that it takes two
                        ' blank columns, keeping this walk identical to the header and totals
                        ' passes.
                        If Not is1600subTube Then
                            is1600subTube = True
                        ElseIf is1600subTube Then
                            is1600subTube = False
                        End If

                    End If

                    '同じ冷媒管を組んだ後は、カウントアップしない。
                    If is1600subTube Then
                    Else
                        ' The counter advances after the second half of a 1600 system or after any
                        ' other system; after the first half it stays, so the next column revisits
                        ' the same system.
                        dispTubingSystemCurrentCount += 1
                    End If

                    ' A non-renewal column produces an empty list and gets no key, which the value
                    ' pass uses to skip it.
                    If renewalSystem.Count > 0 Then
                        renewalSystems.Add(renSysCol, renewalSystem)
                    End If

                Next

                ' Rewinds to the block's first column for the header pass.
                dispTubingSystemCurrentCount = currentDispCount
                is1600subTube = current1600subTube

                ' The block's top is the previous block's bottom, or the starting position plus
                ' the half-row gap for the first block.
                _currentTableTopLine = _currentTableUnderLine

                ' Drawing in this branch is skipped when only measuring; positions are still
                ' advanced identically below.
                If getBlockSize = False Then
                    'タイトル印刷
                    dispString = "液管サイズ"
                    _textSize = g.MeasureString(dispString, _normalFont)
                    ' The size and per-metre columns get two-line headers, name on the first row
                    ' and unit on the second, each centred in its column.
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

                    dispString = "(mmφ)"
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)


                    dispString = "追加冷媒量"
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)

                    dispString = "(kg/ｍ)"
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)

                    dispString = "数量(ｍ) ／ 小計(kg)"
                    _textSize = g.MeasureString(dispString, _normalFont)
                    ' The quantity/subtotal header is centred over the four system columns
                    ' together, on the first header row.
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Width * 4 - _textSize.Width) / 2, _currentTableTopLine + _normalFontMarginTop)

                    For j As Integer = 0 To 3
                        If dispTubingSystemCurrentCount > _usedTubingSystems.Count - 1 Then
                            Exit For
                        End If

                        Dim tubSys As TubingSystem = _usedTubingSystems.Values(dispTubingSystemCurrentCount)
                        '冷媒管系統がリニューアルの場合
                        If tubSys.OperationMode = OperationModeKeys.リニューアル Then

                            ' The label comes from the system's position in its owner collection,
                            ' 1-based and two digits: index 2 gives "[03]". A 1600 system then
                            ' gets ① for its first column and ② for its second.
                            dispString = "[" & (tubSys.OwnerCollection.IndexOf(tubSys) + 1).ToString("00") & "]"

                            'CS1600400の場合は該当する冷媒管2系統分を印刷する
                            If tubSys.IsUXEquipment1600 Then
                                If Not is1600subTube Then
                                    dispString += "①"
                                    is1600subTube = True
                                Else
                                    dispString += "②"
                                    is1600subTube = False
                                End If
                            End If

                            'タイトル印刷
                            _textSize = g.MeasureString(dispString, _normalFont)
                            ' Drawn on the second header row, centred in column 2 + j.
                            g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)

                        Else
                            'CS1600400のパターン判定 
                            If tubSys.IsUXEquipment1600 Then
                                If Not is1600subTube Then
                                    is1600subTube = True
                                ElseIf is1600subTube Then
                                    is1600subTube = False
                                End If
                            End If
                        End If

                        '同じ冷媒管を組んだ後は、カウントアップしない。
                        If is1600subTube Then
                        Else
                            dispTubingSystemCurrentCount += 1
                        End If

                    Next

                    ' A 1600 system takes two columns, so four columns may cover fewer than four
                    ' systems and adding 4 to the counter would overshoot. The header pass's end
                    ' position and flag are kept as the next block's start. These two variables
                    ' are assigned only in this drawing branch.
                    If is1600tubesystem Then
                        start1600DispCul = dispTubingSystemCurrentCount
                        start1600DispRow = is1600subTube
                    End If

                    'パラメータリセット
                    dispTubingSystemCurrentCount = currentDispCount
                    is1600subTube = current1600subTube

                    ' The first line spans only the system columns, separating the spanning header
                    ' from the per-system labels; the second closes both header rows across the
                    ' full width.
                    g.DrawLine(_linePen, SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
                    g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight * 2, _infoArea.Right, _currentTableTopLine + _normalFontHeight * 2)
                End If
                ' Size rows start two header rows below the block top.
                _currentY = _currentTableTopLine + _normalFontHeight * 2
                '値を印刷
                If getBlockSize = False Then
                    ' A separate Y is used for the fixed size labels so that _currentY is advanced
                    ' once per row, by the loop below.
                    Dim printY = _currentY

                    For membersize As Integer = 0 To dLiquidSize.Length - 1

                        'サイズ
                        dispString = dLiquidSize(membersize).ToString("0.00")
                        _textSize = g.MeasureString(dispString, _normalFont)
                        ' Sizes print with two decimals and per-metre amounts with three, e.g.
                        ' 6.35 and 0.026; these two columns repeat in every block.
                        g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Center - _textSize.Width / 2, printY + _normalFontMarginTop)

                        '追加冷媒量
                        dispString = dAddGaz(membersize).ToString("0.000")
                        _textSize = g.MeasureString(dispString, _normalFont)
                        g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Center - _textSize.Width / 2, printY + _normalFontMarginTop)

                        printY += _normalFontHeight
                    Next
                End If

                'サイズ順にループ
                For size = 0 To dLiquidSize.Length - 1

                    If getBlockSize = False Then
                        '1から4列目まで印刷していく
                        For j As Integer = 0 To 3
                            ' Columns without an entry, whether non-renewal or past the last
                            ' system, stay empty.
                            If renewalSystems.ContainsKey(j) Then

                                ' Each column list holds seven entries in dLiquidSize order, so
                                ' size indexes it directly.
                                Dim rentube As _RenTube = renewalSystems(j)(size)

                                If dispTubingSystemCurrentCount > _usedTubingSystems.Count - 1 Then
                                    Exit For
                                End If

                                '長さ
                                If rentube.Length > 0 Then
                                    dispString = rentube.Length.ToString("0.0")
                                    _textSize = g.MeasureString(dispString, _normalFont)
                                    ' The length is right-aligned in the left half of the column,
                                    ' ending a third of a character before the column centre.
                                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width - (_normalFontWidth / 3), _currentY + _normalFontMarginTop)
                                Else
                                    dispString = "-"
                                    _textSize = g.MeasureString(dispString, _normalFont)
                                    ' The dash sits near the middle of the left half: column
                                    ' centre minus a quarter of the column width, minus half a
                                    ' character.
                                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Width / 4 - (_normalFontWidth / 2), _currentY + _normalFontMarginTop)
                                End If

                                '小計
                                If rentube.TotalAddGaz > 0 Then
                                    dispString = rentube.TotalAddGaz.ToString("0.000")
                                    _textSize = g.MeasureString(dispString, _normalFont)
                                    ' The subtotal is right-aligned in the right half, ending a
                                    ' third of a character before the column's right edge; its
                                    ' dash is instead centred in that half.
                                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Right - _textSize.Width - (_normalFontWidth / 3), _currentY + _normalFontMarginTop)
                                Else
                                    dispString = "-"
                                    _textSize = g.MeasureString(dispString, _normalFont)
                                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center + SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Width / 4 - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                                End If

                            End If
                        Next

                        '表示系統を行の先頭に戻す
                        dispTubingSystemCurrentCount = currentDispCount
                        is1600subTube = current1600subTube
                    End If

                    ' This also advances in measuring mode, so after seven sizes _currentY is nine
                    ' rows below the block top in both modes.
                    _currentY += _normalFontHeight
                Next


                '合計
                '印刷終了ポジションを算出(+6行)
                _currentTableUnderLine = _currentY + (_normalFontHeight * 6)

                ' Set below if any renewal system among all used systems has a
                ' SystemAddChargeList; when set, each column's totals also print that system's add
                ' charge.
                Dim is1600rerigerantcharge As Boolean = False

                'システム追加充填量での配管の高さを算出
                For Each tubSys As TubingSystem In _usedTubingSystems.Values
                    '冷媒配管系統がリニューアル系統で配管表にシステム追加充填量が印刷される場合
                    If tubSys.OperationMode = OperationModeKeys.リニューアル AndAlso _
                        Not tubSys.OutdoorUnitDivision.SystemAddChargeList Is Nothing Then

                        ' The check covers all used systems, not just those in this block. If any
                        ' renewal system has a SystemAddChargeList, the system add charge is drawn
                        ' in every block's totals area, which stays 6 rows tall.
                        is1600rerigerantcharge = True
                        _currentTableUnderLine = _currentY + (_normalFontHeight * 6)
                        Exit For

                    End If
                Next


                If getBlockSize = False Then
                    Dim tubeUnderLine As Single = SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width) * 0.57F

                    ' The two left verticals stop at the last size row, because the totals labels
                    ' are centred across both left columns.
                    g.DrawLine(_linePen, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left, _currentTableTopLine, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left, _currentY)
                    g.DrawLine(_linePen, SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Left, _currentTableTopLine, SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Left, _currentY)
                    For col = 0 To 3
                        ' The first system column's left line starts at the block top; the others
                        ' start one row down, under the spanning header. All four run to the block
                        ' bottom.
                        g.DrawLine(_linePen, SplitColumnsHeaders(CType(2 + col, RenewalTubeColumnsHeader)).Left, _currentTableTopLine + (_normalFontHeight * If(col = 0, 0, 1)), SplitColumnsHeaders(CType(2 + col, RenewalTubeColumnsHeader)).Left, _currentTableUnderLine)
                        ' Splits each system column into length and subtotal halves over the size
                        ' rows only.
                        g.DrawLine(_linePen, SplitColumnsHeaders(CType(2 + col, RenewalTubeColumnsHeader)).Left + SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Width / 2, _currentTableTopLine + (_normalFontHeight * 2), SplitColumnsHeaders(CType(2 + col, RenewalTubeColumnsHeader)).Left + SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Width / 2, _currentY)
                    Next
                    ' Horizontal lines at 0 to 4 rows below the size rows; the last cell, rows 4
                    ' to 6, is closed by the rectangle drawn later and holds the total.
                    g.DrawLine(_linePen, _infoArea.Left, _currentY, _infoArea.Right, _currentY)
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight, _infoArea.Right, _currentY + _normalFontHeight)
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 2, _infoArea.Right, _currentY + _normalFontHeight * 2)
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 3, _infoArea.Right, _currentY + _normalFontHeight * 3)
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 4, _infoArea.Right, _currentY + _normalFontHeight * 4)


                    ' Row labels for the totals come from text resources and are centred across
                    ' the combined width of the two left columns; the sixth row holds a fixed
                    ' note.
                    dispString = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 41)
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width - _textSize.Width) / 2, _currentY + _normalFontMarginTop)

                    dispString = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 50)
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width - _textSize.Width) / 2, _currentY + _normalFontHeight + _normalFontMarginTop)

                    dispString = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 51)
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width - _textSize.Width) / 2, _currentY + _normalFontHeight * 2 + _normalFontMarginTop)

                    dispString = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 52)
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width - _textSize.Width) / 2, _currentY + _normalFontHeight * 3 + _normalFontMarginTop)

                    dispString = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 44)
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width - _textSize.Width) / 2, _currentY + _normalFontHeight * 4 + _normalFontMarginTop)

                    dispString = "（工場出荷時封入量は含まず）"
                    _textSize = g.MeasureString(dispString, _normalFont)
                    g.DrawString(dispString, _normalFont, Brushes.Black, SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Left + (SplitColumnsHeaders(RenewalTubeColumnsHeader.液管サイズ).Width + SplitColumnsHeaders(RenewalTubeColumnsHeader.追加冷媒量).Width - _textSize.Width) / 2, _currentY + _normalFontHeight * 5 + _normalFontMarginTop)

                    ' The totals pass walks the same columns as the header pass, starting again
                    ' from the block's first column.
                    For j As Integer = 0 To 3
                        If dispTubingSystemCurrentCount > _usedTubingSystems.Count - 1 Then
                            Exit For
                        End If

                        Dim tubSys As TubingSystem = _usedTubingSystems.Values(dispTubingSystemCurrentCount)

                        ' Right edge for totals values: column right minus a third of the column
                        ' width plus half a character. With Right 520, width 160 and character
                        ' width 8 this is about 470.7. Numbers end there; dashes are centred in
                        ' the column instead.
                        Dim KeisuX As Single = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Right - SplitColumnsHeaders(RenewalTubeColumnsHeader._1).Width / 3 + _normalFontWidth / 2
                        '室外機グループがあり冷媒管系統がリニューアルの場合
                        If Not tubSys.OutdoorUnitDivision Is Nothing AndAlso tubSys.OperationMode = OperationModeKeys.リニューアル Then


                            Dim retsuuryoubaseY As Single = _currentY
                            Dim retsuuryoubaseX As Single = KeisuX
                            ' Row 0 value. For a 1600 system, the first column, where
                            ' is1600subTube is still False, uses Eq1600AdditionalChargeAmount(1)
                            ' and the second uses (2), matching ① and ② in the header; zero prints
                            ' as "-".
                            Dim jikilouach As Double = tubSys.AdditionalChargeAmount
                            If (tubSys.IsUXEquipment1600) Then
                                If is1600subTube Then
                                    jikilouach = tubSys.Eq1600AdditionalChargeAmount(2)
                                Else
                                    jikilouach = tubSys.Eq1600AdditionalChargeAmount(1)
                                End If
                            End If


                            '冷凍機追加冷媒量
                            If jikilouach = 0 Then
                                dispString = "-"
                            Else

                                dispString = jikilouach.ToString("#0.000")

                            End If

                            '追加冷媒量
                            Dim rouachtyuukei As Double = 0
                            Dim hutuurouach As Double = 0
                            ' hutuurouach, KaijoFujuryou and the subtraction below are computed
                            ' only when row 0 is nonzero; otherwise rows 1 and 2 stay 0.
                            If jikilouach <> 0 Then


                                ' When the master outdoor unit allows a chargeless amount and
                                ' there is more than one indoor unit, the twin or triple-and-above
                                ' chargeless amount is taken.
                                If tubSys.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant AndAlso tubSys.IndoorUnits.Count > 1 Then

                                    hutuurouach = 0
                                    Select Case tubSys.IndoorUnits.Count
                                        Case 1
                                            hutuurouach = tubSys.OutdoorUnits.Typical.Master.ChargelessRefrigerantSingle
                                        Case 2
                                            hutuurouach = tubSys.OutdoorUnits.Typical.Master.ChargelessRefrigerantTwin
                                        Case Else
                                            hutuurouach = tubSys.OutdoorUnits.Typical.Master.ChargelessRefrigerantOverTriple
                                    End Select

                                    ' Divided by 1000 and negated, so 1200 becomes -1.2 and lowers
                                    ' the subtotal.
                                    hutuurouach = hutuurouach / 1000 * -1

                                Else
                                    ' Otherwise the outdoor unit's additional refrigerant amount
                                    ' is used when positive, falling back to InitialChargeAmount.
                                    Dim HikikaeTuika As Double = tubSys.AdditionalRefrigerantAmountOfOutdoorUnit
                                    ' 追加冷媒充填量の値があればそれを採用
                                    If HikikaeTuika > 0 Then
                                        hutuurouach = HikikaeTuika
                                    Else
                                        ' なければ、冷媒封入量として計算して表示
                                        hutuurouach = tubSys.InitialChargeAmount
                                    End If

                                End If

                            End If

                            '使用冷媒換算量 00201032
                            Dim KaijoFujuryou As Double = 0
                            If jikilouach <> 0 Then

                                ' Only the listed outdoor unit groups get a converted amount; any
                                ' other group leaves KaijoFujuryou at 0, which prints as "-".
                                Select Case tubSys.OutdoorUnitDivision.GroupKey
                                    Case Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_2WAY, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_設備用, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX5_2WAY, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル

                                        ' 冷房能力（Q）　[W] ＝　室内機の定格冷房能力の合計
                                        Dim COOLINDOORCAPACITY As Decimal = 0
                                        For Each indoor As IndoorUnit In tubSys.IndoorUnits
                                            COOLINDOORCAPACITY += indoor.GetCapacity(CoolHeatKeys.冷房)
                                        Next
                                        ' A 1600 system's capacity-based amount is split evenly
                                        ' over its two columns.
                                        Dim keisourainanba As Integer = 1
                                        If tubSys.IsUXEquipment1600 Then
                                            keisourainanba = 2
                                        End If
                                        ' Example: a capacity total of 28 gives (0.1 x 28 + 0.3) /
                                        ' 1 = 3.1, while for a 1600 system (2.8 + 0.3) / 2 = 1.55;
                                        ' the result is rounded to two decimals.
                                        KaijoFujuryou = Math.Round(((0.1 * COOLINDOORCAPACITY + 0.3) / keisourainanba), 2)

                                End Select

                            End If

                            Dim GHPmyouchariy As Double = 0
                            Dim sukuyochariy As Double = 0
                            ' The ice thermal storage amount is used only when positive; zero or
                            ' negative leaves 0.
                            Dim revGhpmyouchariy As Double = tubSys.AdditionalRefrigerantAmountOfIceThermalStorageUnit
                            '氷蓄熱冷媒量
                            If revGhpmyouchariy > 0 Then
                                GHPmyouchariy = revGhpmyouchariy
                            End If
                            '冷媒封入量
                            ' 000800052
                            If jikilouach <> 0 AndAlso Not (tubSys.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant And tubSys.IndoorUnits.Count > 1) Then
                                ' Refrigerant amount for the whole system, or, for a 1600 system,
                                ' for the half matching the column being printed.
                                sukuyochariy = tubSys.GetRefrigerantAmount(True, 0)

                                If tubSys.IsUXEquipment1600 Then
                                    If Not is1600subTube Then
                                        sukuyochariy = tubSys.GetRefrigerantAmount(True, 1)
                                    Else
                                        sukuyochariy = tubSys.GetRefrigerantAmount(True, 2)
                                    End If
                                End If

                                '剣使計算処理
                                hutuurouach = sukuyochariy - KaijoFujuryou - GHPmyouchariy - jikilouach


                            End If

                            ' Subtotal of rows 1 to 3. Example for the subtraction case:
                            ' sukuyochariy 12.5, KaijoFujuryou 3.1, no ice storage and row 0 at
                            ' 2.0 give hutuurouach = 12.5 - 3.1 - 0 - 2.0 = 7.4 and rouachtyuukei
                            ' = 10.5, so the total below is 12.5 plus any system add charge.
                            rouachtyuukei = hutuurouach + KaijoFujuryou + GHPmyouchariy

                            _textSize = g.MeasureString(dispString, _normalFont)
                            retsuuryoubaseY = _currentY + _normalFontMarginTop
                            ' Numeric values end at KeisuX and a dash is centred in the column;
                            ' rows 1 to 3 below use the same placement.
                            If dispString = "-" Then
                                retsuuryoubaseX = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                retsuuryoubaseX = KeisuX - _textSize.Width
                            End If
                            g.DrawString(dispString, _normalFont, Brushes.Black, retsuuryoubaseX, retsuuryoubaseY)


                            '追加冷媒量
                            Dim hyouji As String = "-"
                            ' Row 1: zero prints as "-", and a negative chargeless amount prints
                            ' with its sign.
                            If hutuurouach <> 0 Then
                                hyouji = hutuurouach.ToString("#0.000")
                            End If
                            _textSize = g.MeasureString(hyouji, _normalFont)
                            retsuuryoubaseY = _currentY + _normalFontHeight + _normalFontMarginTop
                            If hyouji = "-" Then
                                retsuuryoubaseX = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                retsuuryoubaseX = KeisuX - _textSize.Width
                            End If
                            g.DrawString(hyouji, _normalFont, Brushes.Black, retsuuryoubaseX, retsuuryoubaseY)


                            '使用冷媒量
                            hyouji = "-"
                            ' Row 2 shows the capacity-based amount.
                            If KaijoFujuryou <> 0 Then
                                hyouji = KaijoFujuryou.ToString("#0.000")
                            End If
                            _textSize = g.MeasureString(hyouji, _normalFont)
                            retsuuryoubaseY = _currentY + _normalFontHeight * 2 + _normalFontMarginTop
                            If hyouji = "-" Then
                                retsuuryoubaseX = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                retsuuryoubaseX = KeisuX - _textSize.Width
                            End If
                            g.DrawString(hyouji, _normalFont, Brushes.Black, retsuuryoubaseX, retsuuryoubaseY)

                            '工調氷蓄熱
                            hyouji = "-"
                            ' Row 3 shows the ice thermal storage amount.
                            If GHPmyouchariy <> 0 Then
                                hyouji = GHPmyouchariy.ToString("#0.000")
                            End If
                            _textSize = g.MeasureString(hyouji, _normalFont)
                            retsuuryoubaseY = _currentY + _normalFontHeight * 3 + _normalFontMarginTop
                            If hyouji = "-" Then
                                retsuuryoubaseX = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                retsuuryoubaseX = KeisuX - _textSize.Width
                            End If
                            g.DrawString(hyouji, _normalFont, Brushes.Black, retsuuryoubaseX, retsuuryoubaseY)


                            'システム追加充填量
                            ' 取得
                            Dim kyouseiColumn As Decimal = Decimal.Zero
                            'パターン判定 
                            If is1600rerigerantcharge Then
                                ' Drawn two rows below _currentY, at the same row offset as
                                ' KaijoFujuryou; only positive values print, otherwise a dash.
                                kyouseiColumn = tubSys.GetSystemRefrigerantAddCharge()
                                hyouji = "-"
                                If kyouseiColumn > Decimal.Zero Then
                                    hyouji = kyouseiColumn.ToString("#0.000")
                                End If
                                _textSize = g.MeasureString(hyouji, _normalFont)
                                retsuuryoubaseY = _currentY + _normalFontHeight * 2 + _normalFontMarginTop
                                If hyouji = "-" Then
                                    retsuuryoubaseX = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2
                                Else
                                    retsuuryoubaseX = KeisuX - _textSize.Width
                                End If
                                g.DrawString(hyouji, _normalFont, Brushes.Black, retsuuryoubaseX, retsuuryoubaseY)
                            End If

                            '合計
                            Dim goukei As String = "-"

                            '   Decimal だと文字列に return したときに小数点第２位で四捨五入されてしまう
                            If jikilouach + rouachtyuukei + Convert.ToDouble(kyouseiColumn) <> 0 Then
                                ' Sum of row 0, the rows 1 to 3 subtotal and the system add
                                ' charge, converted to Double.
                                Dim nogouke As Double = jikilouach + rouachtyuukei + Convert.ToDouble(kyouseiColumn)
                                goukei = nogouke.ToString("#0.000")
                            ElseIf jikilouach = 0 Then
                                Dim zeroValue As Integer = 0
                                goukei = zeroValue.ToString("#0.000")
                            End If

                            _textSize = g.MeasureString(goukei, _normalFont)
                            ' Placed 4.5 rows down so the text sits in the two-row cell between
                            ' the last inner horizontal line and the block bottom.
                            retsuuryoubaseY = CSng(_currentY + _normalFontHeight * 4.5 + _normalFontMarginTop)
                            If goukei = "-" Then
                                retsuuryoubaseX = SplitColumnsHeaders(CType(2 + j, RenewalTubeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                retsuuryoubaseX = KeisuX - _textSize.Width
                            End If
                            g.DrawString(goukei, _normalFont, Brushes.Black, retsuuryoubaseX, retsuuryoubaseY)

                        End If

                        '同じ冷媒管を組んだ後は、カウントアップしない。
                        If tubSys.IsUXEquipment1600 Then
                            ' The same toggle-and-advance rule as the earlier passes, applied
                            ' after drawing, so both halves of a 1600 system get their own totals
                            ' column.
                            If Not is1600subTube Then
                                is1600subTube = True
                            Else
                                is1600subTube = False
                            End If
                        End If
                        If is1600subTube Then
                        Else
                            dispTubingSystemCurrentCount += 1
                        End If
                    Next
                    ' Rewinds to the block's first column before the end-of-block step.
                    dispTubingSystemCurrentCount = currentDispCount
                    is1600subTube = current1600subTube

                    '配管の長さ部分を囲む長方形を描く
                    g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)

                End If
                ' The next block, or the caller, continues at this block's bottom line.
                _currentY = _currentTableUnderLine

                'CS1600400のパターン判定 
                dispTubingSystemCurrentCount += 4
                ' Without 1600 systems each block covers exactly four positions, so adding 4
                ' suffices. With them the saved header-pass end is used: for A, B, B, C the next
                ' block starts at index 3, where 0 + 4 would skip index 3.
                If is1600tubesystem Then
                    dispTubingSystemCurrentCount = start1600DispCul
                    is1600subTube = start1600DispRow
                End If

            Next

            ' Only the local reference is cleared; the Graphics object belongs to e.
            g = Nothing

            ' The bottom line of the last block, as an absolute page position.
            renewalTublingTableHeight = _currentTableUnderLine

            'ヘッダー情報取得だけの場合 _currentY を元に戻し、 _currentTableTopLine を _currentTableUnderLine を元に戻す
            If getBlockSize Then
                ' Measuring mode restores the three saved fields, so only the return value reports
                ' the table's extent.
                _currentY = basePosition
                _currentTableTopLine = baseTopLine
                _currentTableUnderLine = baseUnderLine
            End If

            ' Returns 0 only through the early exit; otherwise it returns the last block's bottom
            ' Y, in both modes.
            Return renewalTublingTableHeight
        End Function
#End Region

#End Region


    End Class

End Namespace
