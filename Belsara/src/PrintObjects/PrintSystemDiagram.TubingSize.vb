' Draws, or only measures, a printed table of fixed tubes, laid out in blocks of up to four system
' columns, each block listing the distinct tubes used by those systems with per-system length and
' charge per length, followed by a six-line block of charge totals. SetTubingSize walks
' _usedTubingSystems with a column cursor (currentSystemIndex plus changeSystemFlg), so that a
' system flagged IsUXEquipment1600 takes two columns, one per tube line. The cursor is saved
' before each pass over a block's columns and restored after it, so the collect, header, row and
' summary passes all see the same columns. The method reads and advances the shared layout fields
' _currentY, _currentTableTopLine and _currentTableUnderLine. With getBlockSize set it runs the
' same layout arithmetic without drawing and then puts those fields back.
Option Strict On
Imports System.Drawing
Imports System.Drawing.Printing
Imports Talvato

Namespace PrintObjects
    Partial Friend Class PrintSystemDiagram
        Inherits PrintDocumentBase

#Region "Private Methods"

        ''' <summary>
        ''' 配管サイズを入力します
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Function SetTubingSize(ByVal e As System.Drawing.Printing.PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single

            'リニューアルのみのシステム数を取得
            Dim eq As Integer = 0
            ' Counts the systems in リニューアル mode, which get no tube or charge cells anywhere in the
            ' table.
            For Each pairTubingSystem As KeyValuePair(Of Integer, DocumentObjects.TubingSystem) In _usedTubingSystems
                If pairTubingSystem.Value.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                    eq += 1
                End If
            Next
            ' An empty _usedTubingSystems also returns here, since 0 equals Count, and no layout
            ' field has been touched yet.
            If eq = _usedTubingSystems.Count Then
                Return 0
            End If

            ' is1600 is set if any system in any block is split into two columns. Only then does
            ' the next block start from the position the column pass reached, instead of simply
            ' four systems on.
            Dim is1600 As Boolean = False
            For Each pairTubingSystem As KeyValuePair(Of Integer, DocumentObjects.TubingSystem) In _usedTubingSystems
                If pairTubingSystem.Value.IsUXEquipment1600 Then
                    is1600 = True
                    Exit For
                End If
            Next

            ' Snapshots of the shared layout fields. They are restored at the end only when
            ' getBlockSize is set, so a measuring call leaves the page position as it found it.
            Dim currentY As Single = _currentY
            Dim currentTableUnderLine As Single = _currentTableUnderLine
            Dim currentTableTopLine As Single = _currentTableTopLine
            Dim total As Single = 0

            Dim g As Graphics = e.Graphics
            Dim s As String = ""
            ' fixedTube holds the distinct fixed tube masters of the current block, keyed by
            ' Master.Key so the rows are drawn in key order. It is cleared for each block.
            Dim fixedTube As New SortedList(Of Integer, FixedDataObjects.FixedTube)
            Dim totalDataTable As New SortedList(Of TubingSizeColumnsHeader, ColumnInfo)

            ' Columns are laid out left to right, each starting at the previous one's right edge:
            ' 10% for the symbol, 26% for the size and 16% for each of the four system columns,
            ' 100% in total. With a 1000-unit-wide area that gives symbol 0–100, size 100–360, _1
            ' 360–520, _2 520–680, _3 680–840 and _4 840–1000.
            Dim col As New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.1F)
            totalDataTable.Add(TubingSizeColumnsHeader.記号, col)

            col = New ColumnInfo(col.Left + col.Width, _infoArea.Width * 0.26F)
            totalDataTable.Add(TubingSizeColumnsHeader.配管サイズ, col)

            col = New ColumnInfo(col.Left + col.Width, _infoArea.Width * 0.16F)
            ' Later code reaches these four columns by CType(2 + n, TubingSizeColumnsHeader), so
            ' the lookups only succeed if _1 to _4 carry the values 2 to 5. The code also treats
            ' them as equal width, so that _1.Width * 4 spans all four.
            totalDataTable.Add(TubingSizeColumnsHeader._1, col)
            col = New ColumnInfo(col.Left + col.Width, _infoArea.Width * 0.16F)
            totalDataTable.Add(TubingSizeColumnsHeader._2, col)
            col = New ColumnInfo(col.Left + col.Width, _infoArea.Width * 0.16F)
            totalDataTable.Add(TubingSizeColumnsHeader._3, col)
            col = New ColumnInfo(col.Left + col.Width, _infoArea.Width * 0.16F)
            totalDataTable.Add(TubingSizeColumnsHeader._4, col)
            ' Column cursor: currentSystemIndex is a position in _usedTubingSystems.Values, and
            ' changeSystemFlg is True while the cursor sits between the first and second column of
            ' a 1600 system. The index advances only when a column step ends with the flag False.
            Dim currentSystemIndex As Integer = 0
            Dim changeSystemFlg As Boolean = False
            ' Leaves half a font height of gap above the first block; each later block begins at
            ' the previous block's under line.
            _currentTableUnderLine += _normalFontHeight / 2
            ' One iteration per block of up to four system columns. Once the cursor has run past
            ' the last system, the column passes exit at once and the block is drawn with only its
            ' labels and lines.
            For rowIndex As Integer = 1 To _rowCount
                ' The cursor is saved here and restored after every column pass below, so each
                ' pass (collect tubes, header labels, each tube row, totals) starts at the block's
                ' first column.
                Dim savedCurrentSystemIndex As Integer = currentSystemIndex
                Dim savedchangeSystemFlg As Boolean = changeSystemFlg
                ' Holds where the cursor stands after this block's four columns; when is1600 is
                ' set it becomes the next block's start.
                Dim secondRowsOffset As Integer = 0
                Dim secondRowsChangeSystemFlg As Boolean = False
                fixedTube.Clear()

                ' 配管サイズ取得
                For sysId As Integer = 0 To 3
                    ' Collect pass. With systems A (plain), B (1600) and C, column 0 is A and the
                    ' index goes to 1. Column 1 is B's first line: the flag becomes True and the
                    ' index stays 1. Column 2 is B's second line: the flag goes back to False and
                    ' the index goes to 2. Column 3 is C.
                    Dim tubingSystem As DocumentObjects.TubingSystem
                    ' Stops early when the block has fewer than four systems left.
                    If currentSystemIndex > _usedTubingSystems.Count - 1 Then
                        Exit For
                    End If
                    tubingSystem = _usedTubingSystems.Values(currentSystemIndex)
                    If tubingSystem.OperationMode <> SpgGlobalModule.OperationModeKeys.リニューアル Then
                        Dim tubes As DocumentObjects.Tubes = tubingSystem.Tubes
                        ' Setting the flag on the first visit is what holds the index in place, so
                        ' the same system is read again for the next column with its other tube
                        ' list.
                        If tubingSystem.IsUXEquipment1600 Then
                            If changeSystemFlg = False Then
                                '１ラインの管はEq1600Tubes1を参照する(配管記号対応)
                                tubes = tubingSystem.Eq1600Tubes1
                                changeSystemFlg = True
                            ElseIf changeSystemFlg = True Then
                                '２ラインの管はEq1600Tubes2を参照する(配管記号対応)
                                tubes = tubingSystem.Eq1600Tubes2
                                changeSystemFlg = False
                            End If
                        End If
                        For Each cTube As DocumentObjects.Tube In tubes
                            ' ContainsValue keeps each master once even when several tubes or
                            ' systems share it. Tubes without a master are not listed.
                            If cTube.Master IsNot Nothing AndAlso Not fixedTube.ContainsValue(cTube.Master) Then
                                fixedTube.Add(cTube.Master.Key, cTube.Master)
                            End If
                        Next
                    ElseIf tubingSystem.IsUXEquipment1600 Then
                        If changeSystemFlg = False Then
                            changeSystemFlg = True
                        ElseIf changeSystemFlg = True Then
                            changeSystemFlg = False
                        End If
                    End If
                    If changeSystemFlg = True Then
                    Else
                        currentSystemIndex += 1
                    End If
                Next
                ' Captured from the collect pass because the draw passes run only when
                ' getBlockSize is False, while the next block's start is needed in both modes.
                If is1600 = True Then
                    secondRowsOffset = currentSystemIndex
                    secondRowsChangeSystemFlg = changeSystemFlg
                End If
                currentSystemIndex = savedCurrentSystemIndex
                changeSystemFlg = savedchangeSystemFlg
                ' Each block's top is the previous block's under line, or the initial gap set
                ' above for the first block.
                _currentTableTopLine = _currentTableUnderLine

                ' The header is two lines tall. The symbol label sits half a line down so it is
                ' centered over both lines, the size label takes one line each for texts 13 and
                ' 14, and text 15 is centered over all four system columns on the first line.
                If getBlockSize = False Then
                    ' 配管記号
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 19)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight / 2 + _normalFontMarginTop)

                    ' 配管サイズ
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 13)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.配管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontMarginTop)
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 14)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.配管サイズ).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)

                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 15)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader._1).Left + (totalDataTable(TubingSizeColumnsHeader._1).Width * 4 - _textSize.Width) / 2, _currentTableTopLine + _normalFontMarginTop)
                    '2014/08/06 異常時の考慮追加
                    For sysId As Integer = 0 To 3
                        ' Second header line: the same cursor walk as the collect pass gives each
                        ' column its system number and, for a 1600 system, ① on its first column
                        ' and ② on its second.
                        Dim tubingSystem As DocumentObjects.TubingSystem
                        If currentSystemIndex > _usedTubingSystems.Count - 1 Then
                            Exit For
                        End If
                        tubingSystem = _usedTubingSystems.Values(currentSystemIndex)

                        If tubingSystem.OperationMode <> SpgGlobalModule.OperationModeKeys.リニューアル Then
                            '有効系統リストとツリーのリストアイテムでは系が1からはじまっているのに対し、インデックスは0からはじまっているため
                            s = "[" & (tubingSystem.OwnerCollection.IndexOf(tubingSystem) + 1).ToString("00") & "]"
                            ' For example, a 1600 system at index 4 of its OwnerCollection prints
                            ' "[05]①" over its first column and "[05]②" over its second.
                            If tubingSystem.IsUXEquipment1600 Then
                                If changeSystemFlg = False Then
                                    s &= "①"
                                    changeSystemFlg = True
                                Else
                                    s &= "②"
                                    changeSystemFlg = False
                                End If
                            End If
                            _textSize = g.MeasureString(s, _normalFont)
                            g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(CType(2 + sysId, TubingSizeColumnsHeader)).Center - _textSize.Width / 2, _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)
                        ElseIf tubingSystem.IsUXEquipment1600 Then
                            If changeSystemFlg = False Then
                                changeSystemFlg = True
                            ElseIf changeSystemFlg = True Then
                                changeSystemFlg = False
                            End If
                        End If
                        If changeSystemFlg = True Then
                        Else
                            currentSystemIndex += 1
                        End If
                    Next
                    ' Repeats the capture made after the collect pass. Both passes walk the
                    ' columns by the same rule, so they reach the same position.
                    If is1600 = True Then
                        secondRowsOffset = currentSystemIndex
                        secondRowsChangeSystemFlg = changeSystemFlg
                    End If
                    currentSystemIndex = savedCurrentSystemIndex
                    changeSystemFlg = savedchangeSystemFlg

                    ' ラインを描画。
                    g.DrawLine(_linePen, totalDataTable(TubingSizeColumnsHeader._1).Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
                    ' The first line runs only under the system columns, where the shared label
                    ' ends; the second runs under the whole two-line header.
                    g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight * 2, _infoArea.Right, _currentTableTopLine + _normalFontHeight * 2)
                End If

                ' Tube rows start below the two-line header. This step and the row advance below
                ' also run in measuring mode, which is what keeps the returned bottom edge equal
                ' to the drawn table's.
                _currentY = _currentTableTopLine + _normalFontHeight * 2

                Dim addChargeTotals As Double() = New Double(3) {}

                For headerId As Integer = 0 To 3
                    addChargeTotals(headerId) = 0
                Next

                ' One row per distinct fixed tube of this block, in Master.Key order.
                For fixedtubeId As Integer = 0 To fixedTube.Count - 1
                    If getBlockSize = False Then
                        Dim ftube As FixedDataObjects.FixedTube = fixedTube.Values(fixedtubeId)

                        ' 配管記号
                        s = ftube.Text
                        _textSize = g.MeasureString(s, _normalFont)
                        g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)

                        ' 配管サイズ
                        s = ftube.GetTubingSizeMergedText(" x ", False, False)
                        _textSize = g.MeasureString(s, _normalFont)
                        g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.配管サイズ).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)

                        ' Row pass: for each column, writes this tube's total length in the left
                        ' half and its charge per length in the right half. A system with no
                        ' OutdoorUnitDivision ends the row's column walk, so the later columns of
                        ' that row stay empty.
                        For sysId As Integer = 0 To 3
                            Dim tubingSystem As DocumentObjects.TubingSystem
                            If currentSystemIndex > _usedTubingSystems.Count - 1 Then
                                Exit For
                            End If
                            tubingSystem = _usedTubingSystems.Values(currentSystemIndex)

                            ' This Exit For also skips the cursor step, but the cursor is restored
                            ' right after the loop, so the next row is unaffected.
                            If tubingSystem.OutdoorUnitDivision Is Nothing Then
                                Exit For
                            End If
                            ' Renewal-mode systems get no cells but still toggle the 1600 flag so
                            ' that later columns line up.
                            If tubingSystem.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                                If tubingSystem.IsUXEquipment1600 Then
                                    If changeSystemFlg = False Then
                                        changeSystemFlg = True
                                    ElseIf changeSystemFlg = True Then
                                        changeSystemFlg = False
                                    End If
                                End If
                            Else


                                ' noChargingFactoryProvided selects the first charge branch below,
                                ' which shows the outdoor unit's AdditionalCharge instead of the
                                ' tube's own rate. connectedFixedTube later picks AddChargeDT1st
                                ' over AddChargeDT2nd.
                                Dim noChargingFactoryProvided As Boolean = False

                                Dim connectedFixedTube As Boolean = False

                                ' Only an outdoor unit whose master reports
                                ' IsValidChargelessRerigerant can set the flag. With one indoor
                                ' unit it is always set. With several it is set unless the system
                                ' uses more than one distinct master and a tube of this ftube
                                ' either feeds an indoor unit directly or, in a non-multi
                                ' four-indoor system, runs from branch to branch.
                                If tubingSystem.OutdoorUnits.Typical.Master IsNot Nothing AndAlso tubingSystem.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant Then

                                    If tubingSystem.IndoorUnits.Count > 1 Then
                                        noChargingFactoryProvided = True ' 2Rの時だけ必ず配管は工場封入有りで接続される

                                        ' Counts distinct masters over the whole system's Tubes,
                                        ' not over the 1600 half lists.
                                        Dim connectedFixedTubeList As New List(Of FixedDataObjects.FixedTube)
                                        For Each tubeFromTS As DocumentObjects.Tube In tubingSystem.Tubes
                                            If tubeFromTS.Master IsNot Nothing Then
                                                If Not connectedFixedTubeList.Contains(tubeFromTS.Master) Then
                                                    connectedFixedTubeList.Add(tubeFromTS.Master)
                                                End If
                                            End If
                                        Next
                                        If connectedFixedTubeList.Count = 1 Then
                                            ' 2系統とも同じ固定管を使用していた場合のみ採用
                                            noChargingFactoryProvided = True
                                        Else
                                            ' Only the first qualifying tube of this ftube
                                            ' decides, since Exit For stops at it. If none
                                            ' qualifies, the flag stays True.
                                            For Each tubeFromTS As DocumentObjects.Tube In tubingSystem.Tubes
                                                If tubeFromTS.Master Is ftube Then
                                                    If tubeFromTS.OutItems.Count > 0 AndAlso TypeOf (tubeFromTS.OutItems(0)) Is DocumentObjects.IndoorUnit Then
                                                        ' 固定管が室内機直結されている場合終了
                                                        noChargingFactoryProvided = False
                                                        Exit For

                                                    ElseIf tubingSystem.OutdoorUnitDivision.IsMulti = False AndAlso tubingSystem.IndoorUnits.Count = 4 AndAlso tubeFromTS.OutItems.Count > 0 AndAlso TypeOf (tubeFromTS.OutItems(0)) Is DocumentObjects.Branch AndAlso tubeFromTS.InItems.Count > 0 AndAlso TypeOf (tubeFromTS.InItems(0)) Is DocumentObjects.Branch Then

                                                        noChargingFactoryProvided = False ' 4Aコモンはブランチ間は工場封入無し
                                                        connectedFixedTube = True

                                                        Exit For

                                                    End If
                                                End If
                                            Next
                                        End If
                                    Else
                                        noChargingFactoryProvided = True
                                    End If

                                End If

                                ' Length is the sum over tubes whose Master is this very ftube
                                ' object, compared by reference. For a 1600 system the half list
                                ' is chosen here and the flag flips here; for non-renewal systems
                                ' this is the only place this pass moves the flag.
                                Dim length As Double = 0
                                Dim lengths As DocumentObjects.Tubes = tubingSystem.Tubes
                                If tubingSystem.IsUXEquipment1600 Then
                                    If changeSystemFlg = True Then
                                        '２ラインの管の長さはlengths2を参照する(配管記号対応)
                                        lengths = tubingSystem.Eq1600Tubes2
                                        changeSystemFlg = False
                                    Else
                                        '１ラインの管の長さはlengths1を参照する(配管記号対応)
                                        lengths = tubingSystem.Eq1600Tubes1
                                        changeSystemFlg = True
                                    End If
                                End If
                                For Each t As DocumentObjects.Tube In lengths
                                    If t.Master Is ftube Then
                                        length += t.Length
                                    End If
                                Next
                                ' Rounds to one decimal with halves away from zero: tubes of 2.25
                                ' and 1.0 sum to 3.25 and print as 3.3.
                                length = Math.Round(length, 1, MidpointRounding.AwayFromZero)

                                ' A positive length is right-aligned a third of a font width left
                                ' of the column center, filling the left half. Zero, including a
                                ' system that does not use this tube, prints "-" near the middle
                                ' of the left half.
                                If length > 0 Then
                                    s = length.ToString("0.0")
                                    _textSize = g.MeasureString(s, _normalFont)
                                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(CType(2 + sysId, TubingSizeColumnsHeader)).Center - _textSize.Width - _normalFontWidth / 3, _currentY + _normalFontMarginTop)
                                Else
                                    s = "-"
                                    _textSize = g.MeasureString(s, _normalFont)
                                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(CType(2 + sysId, TubingSizeColumnsHeader)).Center - totalDataTable(TubingSizeColumnsHeader._1).Width / 4 - _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                                End If

                                If noChargingFactoryProvided Then ' この固定管に工場密封が設定されているか？
                                    ' AdditionalCharge is divided by 1000 in Decimal, so 1500
                                    ' becomes 1.5 before formatting. The text is right-aligned in
                                    ' the column's right half.
                                    Dim chargeless_ As Decimal = Decimal.Divide(New Decimal(tubingSystem.OutdoorUnits.Typical.Master.AdditionalCharge), New Decimal(1000L))

                                    s = chargeless_.ToString(SpgGlobalModule.ConvertFormat("0.000"))
                                    _textSize = g.MeasureString(s, _normalFont)
                                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(CType(2 + sysId, TubingSizeColumnsHeader)).Right - _textSize.Width - _normalFontWidth / 3, _currentY + _normalFontMarginTop)

                                    addChargeTotals(sysId) += length * Convert.ToDouble(chargeless_)

                                ElseIf ftube.AddCharge(tubingSystem.OutdoorUnitDivision.AddChargeIndex) > 0 Then

                                    ' 冷媒足しこみ量が1000gの場合以外はC62の冷媒補正量の値を表示、それ以外はDBの値を表示（10/31打ち合わせ）
                                    ' ただし、1500gの場合の2室内時、ブランチごとの冷媒足しこみ量が異なる配管には、1500を(750,750)ではなく(800,700)と配分する。

                                    Dim tubeAddCharge As Integer = 0
                                    ' An override from the outdoor unit master applies only to
                                    ' non-multi systems with two to four indoor units: 2 uses
                                    ' AddChargeTwin, 3 uses AddChargeTriple, and 4 uses
                                    ' AddChargeDT1st for a branch-to-branch tube found above and
                                    ' AddChargeDT2nd otherwise. connectedFixedTube is set only in
                                    ' the chargeless check, so a four-unit system whose outdoor
                                    ' unit is not chargeless always gets AddChargeDT2nd.
                                    If (tubingSystem.OutdoorUnitDivision.IsMulti = False) AndAlso tubingSystem.IndoorUnits.Count > 1 AndAlso tubingSystem.OutdoorUnits.Typical.Master IsNot Nothing Then

                                        Select Case tubingSystem.IndoorUnits.Count
                                            Case 2
                                                tubeAddCharge = tubingSystem.OutdoorUnits.Typical.Master.AddChargeTwin
                                            Case 3
                                                tubeAddCharge = tubingSystem.OutdoorUnits.Typical.Master.AddChargeTriple
                                            Case 4
                                                If connectedFixedTube Then
                                                    tubeAddCharge = tubingSystem.OutdoorUnits.Typical.Master.AddChargeDT1st
                                                Else
                                                    tubeAddCharge = tubingSystem.OutdoorUnits.Typical.Master.AddChargeDT2nd
                                                End If
                                        End Select
                                    End If

                                    ' A positive override is divided by 1000 in floating point, so
                                    ' 800 prints from 0.8. Otherwise ftube.AddCharge is printed as
                                    ' stored, without dividing.
                                    If tubeAddCharge > 0 Then
                                        s = ((tubeAddCharge / 1000).ToString(SpgGlobalModule.ConvertFormat("0.000")))
                                    Else
                                        s = ftube.AddCharge(tubingSystem.OutdoorUnitDivision.AddChargeIndex).ToString(SpgGlobalModule.ConvertFormat("0.000"))
                                    End If

                                    _textSize = g.MeasureString(s, _normalFont)
                                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(CType(2 + sysId, TubingSizeColumnsHeader)).Right - _textSize.Width - _normalFontWidth / 3, _currentY + _normalFontMarginTop)

                                    addChargeTotals(sysId) += length * ftube.AddCharge(tubingSystem.OutdoorUnitDivision.AddChargeIndex)

                                Else
                                    ' With no charge, "-" sits a quarter column right of center,
                                    ' in the right half.
                                    s = "-"
                                    _textSize = g.MeasureString(s, _normalFont)
                                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(CType(2 + sysId, TubingSizeColumnsHeader)).Center + totalDataTable(TubingSizeColumnsHeader._1).Width / 4 - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                                End If
                            End If
                            ' Same cursor step as the other passes: the index holds while the flag
                            ' marks the first half of a 1600 system.
                            If changeSystemFlg = True Then
                            Else
                                currentSystemIndex += 1
                            End If
                        Next

                        ' Restored so the next tube row walks the same columns from the block's
                        ' first one.
                        currentSystemIndex = savedCurrentSystemIndex
                        changeSystemFlg = savedchangeSystemFlg
                    End If

                    ' Advances one line per tube row in both modes.
                    _currentY += _normalFontHeight
                Next

                ' 系ごとの配管金額上部ライン
                _currentTableUnderLine = _currentY + _normalFontHeight * 6

                ' The charge block below the tube lines is six font heights tall. The rectangle
                ' and the next row's start follow this height.
                Dim haveSystemAddCharge As Boolean = False
                ' haveSystemAddCharge is set if any non-renewal system with an
                ' OutdoorUnitDivision, in any block, has a SystemAddChargeList. The under line
                ' stays six heights below the rows either way.
                For Each ts As DocumentObjects.TubingSystem In _usedTubingSystems.Values
                    If ts.OutdoorUnitDivision Is Nothing Then
                    Else
                        If ts.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                        Else

                            If ts.OutdoorUnitDivision.SystemAddChargeList IsNot Nothing Then
                                haveSystemAddCharge = True
                                _currentTableUnderLine = _currentY + _normalFontHeight * 6
                                Exit For
                            End If
                        End If
                    End If

                Next

                If getBlockSize = False Then
                    Dim totalCurrentX As Single = (totalDataTable(TubingSizeColumnsHeader.記号).Left + ((totalDataTable(TubingSizeColumnsHeader.記号).Width + totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) * 0.57F))
                    ' 配管サイズヘッダー下部を線で区切る。
                    g.DrawLine(_linePen, totalDataTable(TubingSizeColumnsHeader.配管サイズ).Left, _currentTableTopLine, totalDataTable(TubingSizeColumnsHeader.配管サイズ).Left, _currentY)
                    ' Vertical lines for each system column. The left edge runs to the under line,
                    ' from the top for the first column (bordering the spanning header) and from
                    ' one line down for the others. The mid-column split between length and charge
                    ' runs only through the tube rows.
                    For colHeader As Integer = 0 To 3
                        g.DrawLine(_linePen, totalDataTable(CType(2 + colHeader, TubingSizeColumnsHeader)).Left, _currentTableTopLine + (_normalFontHeight * CType(If(colHeader = 0, 0, 1), Integer)), totalDataTable(CType(2 + colHeader, TubingSizeColumnsHeader)).Left, _currentTableUnderLine)
                        g.DrawLine(_linePen, totalDataTable(CType(2 + colHeader, TubingSizeColumnsHeader)).Left + totalDataTable(TubingSizeColumnsHeader._1).Width / 2, _currentTableTopLine + _normalFontHeight * 2, totalDataTable(CType(2 + colHeader, TubingSizeColumnsHeader)).Left + totalDataTable(TubingSizeColumnsHeader._1).Width / 2, _currentY)
                    Next
                    '  最初のセパレート と 2つめのセパレートの間
                    g.DrawLine(_linePen, _infoArea.Left, _currentY, _infoArea.Right, _currentY)
                    '  2つめのセパレートと 3つめのセパレートの間の線
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight, _infoArea.Right, _currentY + _normalFontHeight)
                    '  3つめのセパレートと 4つめのセパレートの間の線
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 2, _infoArea.Right, _currentY + _normalFontHeight * 2)
                    '  4つめのセパレートと 5つめのセパレートの間の線
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 3, _infoArea.Right, _currentY + _normalFontHeight * 3)
                    ' Horizontal lines at one to four heights below the rows; there is none at
                    ' five heights. The last cell is therefore two lines tall and holds label 44
                    ' and the note below it, with the total drawn between them.
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight * 4, _infoArea.Right, _currentY + _normalFontHeight * 4)

                    ' Summary labels are centered over the combined symbol and size columns, one
                    ' per line.
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 41)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Left + (totalDataTable(TubingSizeColumnsHeader.記号).Width + (totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) - _textSize.Width) / 2, _currentY + _normalFontMarginTop)
                    ' 工場封入量（追加封入量）
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 50)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Left + (totalDataTable(TubingSizeColumnsHeader.記号).Width + (totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) - _textSize.Width) / 2, _currentY + _normalFontHeight + _normalFontMarginTop)
                    ' 追加封入量
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 51)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Left + (totalDataTable(TubingSizeColumnsHeader.記号).Width + (totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) - _textSize.Width) / 2, _currentY + (_normalFontHeight * 2) + _normalFontMarginTop)
                    ' 室内機追加封入量
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 52)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Left + (totalDataTable(TubingSizeColumnsHeader.記号).Width + (totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) - _textSize.Width) / 2, _currentY + (_normalFontHeight * 3) + _normalFontMarginTop)
                    ' 系統別封入量
                    s = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 44)
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Left + (totalDataTable(TubingSizeColumnsHeader.記号).Width + (totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) - _textSize.Width) / 2, _currentY + (_normalFontHeight * 4) + _normalFontMarginTop)

                    ' This note is a literal, not taken from TextManager, so it does not follow
                    ' the text resources.
                    s = "（工場出荷時封入量は含まず）"
                    _textSize = g.MeasureString(s, _normalFont)
                    g.DrawString(s, _normalFont, System.Drawing.Brushes.Black, totalDataTable(TubingSizeColumnsHeader.記号).Left + (totalDataTable(TubingSizeColumnsHeader.記号).Width + (totalDataTable(TubingSizeColumnsHeader.配管サイズ).Width) - _textSize.Width) / 2, _currentY + (_normalFontHeight * 5) + _normalFontMarginTop)

                    Dim chargeX As Single

                    ' Summary pass with the same cursor walk. For each non-renewal system that has
                    ' an OutdoorUnitDivision, it prints the strings of one AddChargeResult.
                    ' Numbers end at chargeX, a third of a column in from the right edge plus half
                    ' a font width; for _1 at 360–520 that is 520 − 53.3 + half a font width. A
                    ' "-" is centered in the column instead.
                    For rowIndex_ As Integer = 0 To 3
                        Dim ts As DocumentObjects.TubingSystem
                        If currentSystemIndex > _usedTubingSystems.Count - 1 Then
                            Exit For
                        End If
                        ts = _usedTubingSystems.Values(currentSystemIndex)
                        chargeX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Right - totalDataTable(TubingSizeColumnsHeader._1).Width / 3 + (_normalFontWidth / 2)

                        If ts.OutdoorUnitDivision IsNot Nothing AndAlso ts.OperationMode <> SpgGlobalModule.OperationModeKeys.リニューアル Then

                            Dim tubeAddChargeStr As String
                            Dim outdoorUnitsAddChargeStr As String
                            Dim indoorUnitsAddChargeStr As String
                            Dim storageUnitsAddChargeStr As String
                            Dim systemAddChargeStr As String
                            Dim totalAddChargeStr As String

                            Dim pY As Single = _currentY
                            Dim pX As Single = chargeX

                            ' CalcAddChargeResults(0) serves ordinary systems. A 1600 system asks
                            ' for 1 on its first column and 2 on its second, flipping the flag as
                            ' the other passes do.
                            Dim retH As DocumentObjects.TubingSystem.AddChargeResult = ts.CalcAddChargeResults(0)
                            If ts.IsUXEquipment1600 Then
                                If changeSystemFlg = True Then
                                    '２ラインの封入量を算出(配管記号対応)
                                    retH = ts.CalcAddChargeResults(2)
                                    changeSystemFlg = False
                                Else
                                    '１ラインの封入量を算出(配管記号対応)
                                    retH = ts.CalcAddChargeResults(1)
                                    changeSystemFlg = True
                                End If
                            End If

                            '冷媒配管量
                            _textSize = g.MeasureString(retH.TubeAddChargeStr, _normalFont)
                            pY = _currentY + _normalFontMarginTop
                            If retH.TubeAddChargeStr = "-" Then
                                pX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                pX = chargeX - _textSize.Width
                            End If

                            g.DrawString(retH.TubeAddChargeStr, _normalFont, System.Drawing.Brushes.Black, pX, pY)

                            '室外機冷媒量
                            _textSize = g.MeasureString(retH.OutdoorUnitsAddChargeStr, _normalFont)
                            pY = _currentY + _normalFontHeight + _normalFontMarginTop
                            If retH.OutdoorUnitsAddChargeStr = "-" Then
                                pX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                pX = chargeX - _textSize.Width
                            End If
                            g.DrawString(retH.OutdoorUnitsAddChargeStr, _normalFont, System.Drawing.Brushes.Black, pX, pY)

                            '室内機冷媒量
                            _textSize = g.MeasureString(retH.IndoorUnitsAddChargeStr, _normalFont)
                            pY = _currentY + _normalFontHeight * 2 + _normalFontMarginTop
                            If retH.IndoorUnitsAddChargeStr = "-" Then
                                pX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                pX = chargeX - _textSize.Width
                            End If
                            g.DrawString(retH.IndoorUnitsAddChargeStr, _normalFont, System.Drawing.Brushes.Black, pX, pY)

                            '蓄熱ユニット冷媒量
                            _textSize = g.MeasureString(retH.StorageUnitsAddChargeStr, _normalFont)
                            pY = _currentY + _normalFontHeight * 3 + _normalFontMarginTop
                            If retH.StorageUnitsAddChargeStr = "-" Then
                                pX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                pX = chargeX - _textSize.Width
                            End If
                            g.DrawString(retH.StorageUnitsAddChargeStr, _normalFont, System.Drawing.Brushes.Black, pX, pY)

                            ' Drawn only when the scan above found a SystemAddChargeList in any
                            ' system, even if this column's own system has none.
                            If haveSystemAddCharge Then
                                '系統追加量
                                _textSize = g.MeasureString(retH.SystemAddChargeStr, _normalFont)
                                pY = _currentY + _normalFontHeight * 2 + _normalFontMarginTop
                                If retH.SystemAddChargeStr = "-" Then
                                    pX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Center - _textSize.Width / 2
                                Else
                                    pX = chargeX - _textSize.Width
                                End If
                                g.DrawString(retH.SystemAddChargeStr, _normalFont, System.Drawing.Brushes.Black, pX, pY)
                            End If

                            ' TOTAL
                            _textSize = g.MeasureString(retH.TotalAddChargeStr, _normalFont)
                            ' Placed at 4.5 heights so the total sits across the last two-line
                            ' cell, level with the boundary between its two label lines.
                            pY = CSng(_currentY + _normalFontHeight * 4.5 + _normalFontMarginTop)
                            If retH.TotalAddChargeStr = "-" Then
                                pX = totalDataTable(CType(2 + rowIndex_, TubingSizeColumnsHeader)).Center - _textSize.Width / 2
                            Else
                                pX = chargeX - _textSize.Width
                            End If
                            g.DrawString(retH.TotalAddChargeStr, _normalFont, System.Drawing.Brushes.Black, pX, pY)
                        ElseIf ts.IsUXEquipment1600 Then
                            If changeSystemFlg = False Then
                                changeSystemFlg = True
                            ElseIf changeSystemFlg = True Then
                                changeSystemFlg = False
                            End If
                        End If
                        If changeSystemFlg = True Then
                        Else
                            currentSystemIndex += 1
                        End If

                    Next
                    ' Restored after the summary pass; the block is then framed from its top line
                    ' to its under line.
                    currentSystemIndex = savedCurrentSystemIndex
                    changeSystemFlg = savedchangeSystemFlg
                    ' 表全体を長方形で囲む
                    g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)
                End If
                ' 表の終端行へ移動
                _currentY = _currentTableUnderLine

                ' The next block starts four systems on, unless any system is a 1600 one; then it
                ' starts where the collect pass stopped, with the flag it had there. With A, B
                ' (1600), C and D, the first block ends at index 3 (D), not 4, because B filled
                ' two columns.
                currentSystemIndex += 4
                If is1600 = True Then
                    currentSystemIndex = secondRowsOffset
                    changeSystemFlg = secondRowsChangeSystemFlg
                End If
            Next


            ' Only drops this local reference; the Graphics object is not disposed here.
            g = Nothing

            ' The result is an absolute Y, the last block's under line, not a height measured from
            ' the starting Y. With _rowCount of 0 it is the entry under line plus the half-line
            ' gap.
            total = _currentTableUnderLine
            ' Measuring mode puts back the three layout fields; _textSize is left as last
            ' measured.
            If getBlockSize = True Then
                _currentY = currentY
                _currentTableTopLine = currentTableTopLine
                _currentTableUnderLine = currentTableUnderLine
            End If
            Return total
        End Function


#End Region

    End Class
End Namespace
