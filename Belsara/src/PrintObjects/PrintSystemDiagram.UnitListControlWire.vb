' Draws two tables of the system-diagram printout: a unit list that counts the units of each used
' tubing system by unit model, and a four-row legend of control-wire line styles. Both methods
' work from the shared layout state `_currentY`, `_currentTableTopLine` and
' `_currentTableUnderLine`. Each table is placed relative to the underline left by the table drawn
' before it, and each leaves its own bottom edge there for the next. With `getBlockSize` set, a
' method draws nothing, returns the bottom Y the table would reach and then restores the three
' fields, so a caller can measure a table before deciding where to draw it.
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace PrintObjects
    Partial Friend Class PrintSystemDiagram
        Inherits PrintDocumentBase

        ''' <summary>
        ''' Lays the used tubing systems out in blocks of four count columns, stacked vertically,
        ''' and returns the Y of the last block's bottom edge. Each block has a two-row header, then
        ''' one row per distinct unit model found in that block's systems. The unit-model rows are
        ''' sorted by a computed key. A system flagged `IsUXEquipment1600` takes two adjacent
        ''' columns, so a block can hold fewer than four systems.
        ''' </summary>
        Private Function SetUnitList(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                     Optional ByVal getBlockSize As Boolean = False) As Single
            Dim g As System.Drawing.Graphics = e.Graphics
            Dim i As Integer
            Dim j As Integer = 0
            Dim isSwitching As Boolean = False
            Dim ret As Single
            Dim sv_y, sv_currentTableUnderLine, sv_currentTableTopLine As Single
            ' Snapshot of the layout fields, restored at the end when only measuring so the call
            ' leaves no trace.
            sv_y = _currentY
            sv_currentTableUnderLine = _currentTableUnderLine
            sv_currentTableTopLine = _currentTableTopLine
            ret = 0
            Dim str As String = ""
            ' If any system is a twin, columns no longer map one-to-one onto systems, and the next
            ' block's start must come from the tracked index instead of a fixed step of four.
            Dim hasTWin As Boolean = False
            For Each t In _usedTubingSystems
                If t.Value.IsUXEquipment1600 Then
                    hasTWin = True
                    Exit For
                End If
            Next

            ' Half-row gap between the previous table and the first block only. Later blocks start
            ' exactly at the previous block's underline.
            _currentTableUnderLine += _normalFontHeight / 2
            Dim column As PrintDocumentBase.ColumnInfo
            Dim columns As SortedList(Of UnitListColumns, PrintDocumentBase.ColumnInfo)
            columns = New SortedList(Of UnitListColumns, PrintDocumentBase.ColumnInfo)

            ' Widths are fractions of the info area: 0.4 + 0.3 + 4 × 0.075 = 1.0. Each column
            ' starts at the previous column's right edge.
            column = New PrintDocumentBase.ColumnInfo(_infoArea.Left, _infoArea.Width * 0.4)
            columns.Add(UnitListColumns.タイプ, column)
            column = New PrintDocumentBase.ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.3)
            columns.Add(UnitListColumns.品番, column)
            column = New PrintDocumentBase.ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.075)
            columns.Add(UnitListColumns._1, column)
            column = New PrintDocumentBase.ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.075)
            columns.Add(UnitListColumns._2, column)
            column = New PrintDocumentBase.ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.075)
            columns.Add(UnitListColumns._3, column)
            column = New PrintDocumentBase.ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.075)
            columns.Add(UnitListColumns._4, column)

            ' `s_j` and `sv_isSwitching` hold the block's starting system and twin half, so each
            ' pass over the block can rescan the same systems. `tsIndex` and `divTWin2` hold where
            ' the next block begins.
            Dim s_j, tsIndex As Integer
            Dim sv_isSwitching As Boolean
            Dim divTWin2 As Boolean

            ' Each iteration produces one block of up to four column slots.
            For i = 1 To _rowCount
                s_j = j
                sv_isSwitching = isSwitching
                tsIndex = 0
                divTWin2 = False
                Dim t As TubingSystem

                ' Each block's top edge is the previous block's bottom edge, so adjacent blocks
                ' share a border line.
                _currentTableTopLine = _currentTableUnderLine

                If getBlockSize = False Then

                    ' The type and model-number headings are offset by half a row, which centres
                    ' them vertically across both header rows.
                    str = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 30)
                    _textSize = g.MeasureString(str, _normalFont)
                    g.DrawString(str, _normalFont, Brushes.Black, columns(UnitListColumns.タイプ).Center - (_textSize.Width / 2), _currentTableTopLine + _normalFontHeight / 2 + _normalFontMarginTop)

                    str = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 31)
                    _textSize = g.MeasureString(str, _normalFont)
                    g.DrawString(str, _normalFont, Brushes.Black, columns(UnitListColumns.品番).Center - (_textSize.Width / 2), _currentTableTopLine + _normalFontHeight / 2 + _normalFontMarginTop)

                    str = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 32)
                    _textSize = g.MeasureString(str, _normalFont)
                    ' This caption is centred over the combined width of the four count columns,
                    ' in the top header row only.
                    g.DrawString(str, _normalFont, Brushes.Black, columns(UnitListColumns._1).Left + (columns(UnitListColumns._1).Width * 4 - _textSize.Width) / 2, _currentTableTopLine + _normalFontMarginTop)

                    ' The column labels are "[NN]": the system's position in its owner collection
                    ' plus one, in two digits, e.g. index 4 gives "[05]". A twin system is
                    ' labelled ① on its first visit and ② on its second. `j` advances only when
                    ' `isSwitching` falls back to False, so a twin fills two consecutive columns.
                    For sIndx As Integer = 0 To 3
                        ' When the systems run out, the remaining columns of the last block stay
                        ' empty.
                        If j > _usedTubingSystems.Count() - 1 Then
                            Exit For
                        End If

                        t = _usedTubingSystems.Values(j)
                        str = "[" & (t.OwnerCollection.IndexOf(t) + 1).ToString("00") & "]"
                        If t.IsUXEquipment1600 Then
                            If isSwitching = False Then
                                str = str & "①"
                                isSwitching = True
                            Else
                                str = str & "②"
                                isSwitching = False
                            End If
                        End If
                        _textSize = g.MeasureString(str, _normalFont)
                        g.DrawString(str, _normalFont, Brushes.Black, columns(2 + sIndx).Center - (_textSize.Width / 2), _currentTableTopLine + _normalFontHeight + _normalFontMarginTop)
                        If isSwitching = True Then
                        Else
                            j += 1
                        End If
                    Next

                    ' Records where the next block starts and whether it begins on the second half
                    ' of a twin.
                    If hasTWin Then
                        tsIndex = j
                        divTWin2 = isSwitching
                    End If

                    ' Restore the cursor so the master-collection pass below starts from the
                    ' block's first system.
                    j = s_j
                    isSwitching = sv_isSwitching

                    ' The first rule runs only under the count columns, below the caption row. The
                    ' second rule spans the full width under both header rows.
                    g.DrawLine(_linePen, columns(UnitListColumns._1).Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
                    g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight * 2, _infoArea.Right, _currentTableTopLine + _normalFontHeight * 2)
                End If

                ' Unit rows begin below the two header rows.
                _currentY = _currentTableTopLine + _normalFontHeight * 2

                ' Distinct unit models, keyed so that sorted order groups them. Outdoor models use
                ' their raw `Key`, ice-storage models use 5000 + `Key`, and indoor models use
                ' `CategoryKey` × 10000 + `Key`; e.g. `CategoryKey` 2 with `Key` 15 gives 20015.
                ' `ContainsValue` only skips the same model object, and `SortedList.Add` throws
                ' when two different models map to the same key.
                Dim OOUs As SortedList(Of Integer, Object)
                OOUs = New SortedList(Of Integer, Object)
                Dim sIndx2 As Integer
                For sIndx2 = 0 To 3
                    If j > _usedTubingSystems.Count() - 1 Then
                        Exit For
                    End If

                    t = _usedTubingSystems.Values(j)
                    ' A twin system is visited twice in this loop, once per column.
                    ' `ContainsValue` keeps its models from being added twice.
                    For Each outU As OutdoorUnit In t.OutdoorUnits
                        If (Not outU.Master Is Nothing) AndAlso (Not OOUs.ContainsValue(outU.Master)) Then
                            OOUs.Add(outU.Master.Key, outU.Master)
                        End If
                    Next
                    For Each FiU As IndoorUnit In t.IndoorUnits
                        If (Not FiU.Master Is Nothing) AndAlso (Not OOUs.ContainsValue(FiU.Master)) Then
                            OOUs.Add(FiU.Master.Division.CategoryKey * 10000 + FiU.Master.Key, FiU.Master)
                        End If
                    Next
                    For Each ith As IceThermalStorageUnit In t.IceThermalStorageUnits
                        If (Not ith.Master Is Nothing) AndAlso (Not OOUs.ContainsValue(ith.Master)) Then
                            OOUs.Add(5000 + ith.Master.Key, ith.Master)
                        End If
                    Next

                    ' The same twin toggle as in the header pass, so this pass walks exactly the
                    ' same column slots.
                    If t.IsUXEquipment1600 Then
                        If isSwitching = False Then
                            isSwitching = True
                        Else
                            isSwitching = False
                        End If
                    End If

                    If isSwitching = True Then
                    Else
                        j += 1
                    End If
                Next
                ' This is set again here because the header pass is skipped when only measuring.
                If hasTWin Then
                    tsIndex = j
                    divTWin2 = isSwitching
                End If
                j = s_j
                isSwitching = sv_isSwitching

                ' `preStr` holds the previous row's type label. A repeated label is replaced by
                ' the ditto text, placed so its centre sits where the repeated label's centre
                ' would be: x moves right by half the label's width, then left by half the ditto's
                ' width.
                Dim preStr As String = ""
                For Each m As Object In OOUs.Values
                    ' When only measuring, nothing is drawn, but each row still advances
                    ' `_currentY` below, so the height is counted.
                    If getBlockSize = False Then

                        If TypeOf m Is FixedOutdoorUnit Then

                            Dim x As Single
                            x = columns(UnitListColumns.タイプ).Left + _normalFontWidth / 2
                            str = _root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機)
                            If str <> preStr Then
                                preStr = str
                            Else
                                _textSize = g.MeasureString(preStr, _normalFont)
                                x += _textSize.Width / 2
                                str = _root.TextManager.GetText(TextResourceKeys.Ditto)
                                _textSize = g.MeasureString(str, _normalFont)
                                x -= _textSize.Width / 2
                            End If
                            g.DrawString(str, _normalFont, Brushes.Black, x, _currentY + _normalFontMarginTop)

                            str = CType(m, FixedOutdoorUnit).ModelName
                            _textSize = g.MeasureString(str, _normalFont)
                            g.DrawString(str, _normalFont, Brushes.Black, columns(UnitListColumns.品番).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)

                            ' Counts, for each column slot of the block, how many of this system's
                            ' outdoor units use this model.
                            For sIndx3 As Integer = 0 To 3
                                If j > _usedTubingSystems.Count() - 1 Then
                                    Exit For
                                End If

                                Dim nu As Integer = 0
                                t = _usedTubingSystems.Values(j)
                                For Each outU As OutdoorUnit In t.OutdoorUnits
                                    ' For a twin, the first column (toggle still False) counts
                                    ' only units in `Eq1600Ous1`, and the second column counts the
                                    ' rest, so the twin's outdoor units are split between its two
                                    ' columns.
                                    If t.IsUXEquipment1600 Then
                                        If isSwitching = False Then
                                            If outU.Master Is m AndAlso t.Eq1600Ous1.Contains(outU) Then
                                                nu += 1
                                            End If
                                        Else
                                            If outU.Master Is m AndAlso Not t.Eq1600Ous1.Contains(outU) Then
                                                nu += 1
                                            End If
                                        End If
                                    Else
                                        If Not outU.Master Is m Then
                                            Continue For
                                        End If
                                        nu += 1
                                    End If
                                Next
                                ' A zero count leaves the cell blank rather than printing 0.
                                If nu > 0 Then
                                    str = nu.ToString()
                                    _textSize = g.MeasureString(str, _normalFont)
                                    ' Counts are right-aligned, with half a character width of
                                    ' padding.
                                    g.DrawString(str, _normalFont, Brushes.Black, columns(2 + sIndx3).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                                End If

                                If t.IsUXEquipment1600 Then
                                    If isSwitching = False Then
                                        isSwitching = True
                                    Else
                                        isSwitching = False
                                    End If
                                End If
                                If isSwitching = True Then
                                Else
                                    j += 1
                                End If
                            Next
                            ' Rewind so the next model row rescans the same column slots.
                            j = s_j
                            isSwitching = sv_isSwitching

                        ElseIf TypeOf m Is FixedIndoorUnit Then

                            Dim fiu As FixedIndoorUnit = CType(m, FixedIndoorUnit)

                            Dim x As Single
                            x = columns(UnitListColumns.タイプ).Left + _normalFontWidth / 2
                            str = fiu.Division.ShortDivisionName
                            If str <> preStr Then
                                preStr = str
                            Else
                                _textSize = g.MeasureString(preStr, _normalFont)
                                x += _textSize.Width / 2
                                str = _root.TextManager.GetText(TextResourceKeys.Ditto)
                                _textSize = g.MeasureString(str, _normalFont)
                                x -= _textSize.Width / 2
                            End If
                            g.DrawString(str, _normalFont, Brushes.Black, x, _currentY + _normalFontMarginTop)

                            str = fiu.ModelName
                            _textSize = g.MeasureString(str, _normalFont)
                            g.DrawString(str, _normalFont, Brushes.Black, columns(UnitListColumns.品番).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)

                            For sIndx3 As Integer = 0 To 3
                                If j > _usedTubingSystems.Count() - 1 Then
                                    Exit For
                                End If

                                ' Counts this system's indoor units that use this model.
                                Dim nu As Integer = 0
                                t = _usedTubingSystems.Values(j)
                                For Each inU As IndoorUnit In t.IndoorUnits
                                    If Not inU.Master Is m Then
                                        Continue For
                                    End If
                                    nu += 1
                                Next

                                ' For a twin, indoor counts appear only in its first column. On
                                ' the second visit the toggle is already True, so `nu` is reset
                                ' and the cell stays blank.
                                If t.IsUXEquipment1600 Then
                                    If isSwitching = False Then
                                        isSwitching = True
                                    Else
                                        nu = 0
                                        isSwitching = False
                                    End If
                                End If
                                If nu > 0 Then
                                    str = nu.ToString()
                                    _textSize = g.MeasureString(str, _normalFont)
                                    g.DrawString(str, _normalFont, Brushes.Black, columns(2 + sIndx3).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                                End If
                                If isSwitching = True Then
                                Else
                                    j += 1
                                End If
                            Next

                            j = s_j
                            isSwitching = sv_isSwitching

                        ElseIf TypeOf m Is FixedIceThermalStorageUnit Then
                            Dim x As Single
                            x = columns(UnitListColumns.タイプ).Left + _normalFontWidth / 2
                            str = _root.TextManager.GetText(TextResourceKeys.オブジェクト_蓄熱槽)
                            If str <> preStr Then
                                preStr = str
                            Else
                                _textSize = g.MeasureString(preStr, _normalFont)
                                x += _textSize.Width / 2
                                str = _root.TextManager.GetText(TextResourceKeys.Ditto)
                                _textSize = g.MeasureString(str, _normalFont)
                                x -= _textSize.Width / 2
                            End If
                            g.DrawString(str, _normalFont, Brushes.Black, x, _currentY + _normalFontMarginTop)

                            str = CType(m, FixedIceThermalStorageUnit).ModelName

                            _textSize = g.MeasureString(str, _normalFont)
                            g.DrawString(str, _normalFont, Brushes.Black, columns(UnitListColumns.品番).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)

                            For sIndx3 As Integer = 0 To 3
                                If j > _usedTubingSystems.Count() - 1 Then
                                    Exit For
                                End If

                                ' Counts this system's ice-storage units that use this model.
                                Dim nu As Integer = 0
                                t = _usedTubingSystems.Values(j)
                                For Each inU As IceThermalStorageUnit In t.IceThermalStorageUnits
                                    If Not inU.Master Is m Then
                                        Continue For
                                    End If
                                    nu += 1
                                Next

                                ' As with indoor units, a twin shows its ice-storage count only in
                                ' its first column.
                                If t.IsUXEquipment1600 Then
                                    If isSwitching = False Then
                                        isSwitching = True
                                    Else
                                        nu = 0
                                        isSwitching = False
                                    End If
                                End If
                                If nu > 0 Then
                                    str = nu.ToString()
                                    _textSize = g.MeasureString(str, _normalFont)
                                    g.DrawString(str, _normalFont, Brushes.Black, columns(2 + sIndx3).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                                End If
                                If isSwitching = True Then
                                Else
                                    j += 1
                                End If
                            Next

                            j = s_j
                            isSwitching = sv_isSwitching

                        End If
                    End If

                    ' One row per unit model, advanced in both drawing and measuring modes.
                    _currentY += _normalFontHeight
                Next

                _currentTableUnderLine = _currentY

                If getBlockSize = False Then
                    ' The type/model and model/count dividers run the full block height. The
                    ' dividers between count columns start below the caption row, because the
                    ' caption spans those columns.
                    g.DrawLine(_linePen, columns(UnitListColumns.品番).Left, _currentTableTopLine, columns(UnitListColumns.品番).Left, _currentTableUnderLine)
                    g.DrawLine(_linePen, columns(UnitListColumns._1).Left, _currentTableTopLine, columns(UnitListColumns._1).Left, _currentTableUnderLine)
                    For sIndx As Integer = 0 To 2
                        g.DrawLine(_linePen, columns(UnitListColumns._2 + sIndx).Left, _currentTableTopLine + _normalFontHeight, columns(UnitListColumns._2 + sIndx).Left, _currentTableUnderLine)
                    Next

                    g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)
                End If
                _currentY = _currentTableUnderLine

                ' With no twin systems this step advances exactly four systems, one per column.
                j += 4

                ' Example: systems A, B (twin), C, D fill the columns A, B①, B②, C. `j` ends at 3,
                ' so the next block starts at D. With A, B, C, D (twin), the columns are A, B, C,
                ' D①, and the next block resumes on D with `isSwitching` True, so its first column
                ' is D②.
                If hasTWin Then
                    j = tsIndex
                    isSwitching = divTWin2
                End If
            Next
            ' Only the local reference is dropped; the page's Graphics object stays in use by the
            ' caller.
            g = Nothing
            ret = _currentTableUnderLine

            ' In measuring mode the layout fields go back to their saved values, while `ret` still
            ' holds the computed bottom.
            If getBlockSize Then
                _currentY = sv_y
                _currentTableTopLine = sv_currentTableTopLine
                _currentTableUnderLine = sv_currentTableUnderLine
            End If

            Return ret
        End Function


        ''' <summary>
        ''' Draws a two-column legend under the previous table and returns its bottom Y. Each row
        ''' has a sample line with short diagonal ticks, followed by its text. In measuring mode
        ''' only the row heights are accumulated.
        ''' </summary>
        Private Function SetControlWireType(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                     Optional ByVal getBlockSize As Boolean = False) As Single
            ' Snapshot of the layout fields, restored at the end when only measuring.
            Dim ret As Single
            Dim sv_y, sv_currentTableUnderLine, sv_currentTableTopLine As Single
            sv_y = _currentY
            sv_currentTableUnderLine = _currentTableUnderLine
            sv_currentTableTopLine = _currentTableTopLine
            ret = 0
            Dim str As String = ""

            Dim g As System.Drawing.Graphics = e.Graphics

            ' The top edge leaves a half-row gap below the previous table's underline.
            _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2

            Dim column As PrintDocumentBase.ColumnInfo
            Dim columns As SortedList(Of ControlWireColumns, PrintDocumentBase.ColumnInfo)
            columns = New SortedList(Of ControlWireColumns, PrintDocumentBase.ColumnInfo)

            ' The sample column takes 20 % of the width and the name column takes the remaining 80
            ' %.
            column = New PrintDocumentBase.ColumnInfo(_infoArea.Left, _infoArea.Width * 0.2)
            columns.Add(ControlWireColumns.図面線種, column)
            column = New PrintDocumentBase.ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.8)
            columns.Add(ControlWireColumns.操作線の名称, column)

            If getBlockSize = False Then
                str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 10)
                _textSize = g.MeasureString(str, _normalFont)
                g.DrawString(str, _normalFont, Brushes.Black, columns(ControlWireColumns.図面線種).Center - (_textSize.Width / 2), _currentTableTopLine + _normalFontMarginTop)
                str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 11)
                _textSize = g.MeasureString(str, _normalFont)
                g.DrawString(str, _normalFont, Brushes.Black, columns(ControlWireColumns.操作線の名称).Center - (_textSize.Width / 2), _currentTableTopLine + _normalFontMarginTop)

                ' Rule under the single header row.
                g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight, _infoArea.Right, _currentTableTopLine + _normalFontHeight)
            End If


            ' `m` = 3 gives four legend rows, i = 0 to 3. The last row also gets its own pen
            ' colour.
            Dim m, dotNum As Integer
            _currentY = _currentTableTopLine + _normalFontHeight
            m = 3
            For i As Integer = 0 To m
                If getBlockSize = False Then
                    ' Two ticks by default; row 0 is drawn with three.
                    dotNum = 2
                    Select Case i
                        Case 0
                            dotNum = 3
                            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 13)
                        Case 1
                            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 12)
                        Case 2
                            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 14)
                        Case 3
                            str = _root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, TestResourceOffsetKeys.Base, 15)
                    End Select
                    ' In colour mode the last row uses `GroupingWire` and the others use
                    ' `ControlWire`. Otherwise all rows are black. A width of 0 gives GDI+'s
                    ' thinnest line, and the pen is disposed at the end of the `Using` block.
                    Using p As New System.Drawing.Pen(If(_root.AppConfig.Print_ColorMode, If(i = m, SpgDrawingConfig.GroupingWire, SpgDrawingConfig.ControlWire), Color.Black), 0)
                        ' The sample line is inset one character width from each side of the
                        ' column, at the row's vertical middle.
                        g.DrawLine(p, columns(ControlWireColumns.図面線種).Left + _normalFontWidth, _currentY + _normalFontHeight / 2, columns(ControlWireColumns.図面線種).Left + columns(ControlWireColumns.図面線種).Width - _normalFontWidth, _currentY + _normalFontHeight / 2)
                        Dim x, x1 As Single
                        ' Tick spacing is one third of a character width. The first tick centre is
                        ' the column centre minus half of `dotNum` × spacing; e.g. a font width of
                        ' 9 with three ticks gives centres at −4.5, −1.5 and +1.5 from the column
                        ' centre.
                        x1 = _normalFontWidth / 3
                        x = dotNum * x1
                        x = columns(ControlWireColumns.図面線種).Left + columns(ControlWireColumns.図面線種).Width / 2 - x / 2
                        For j As Integer = 0 To dotNum - 1
                            ' Each tick is `x1` wide and half a row tall, rising from lower left
                            ' to upper right across the sample line.
                            g.DrawLine(p, x - x1 / 2, _currentY + _normalFontHeight / 2 + _normalFontHeight / 4, x + x1 / 2, _currentY + _normalFontHeight / 2 - _normalFontHeight / 4)
                            x += x1
                        Next
                    End Using
                    _textSize = g.MeasureString(str, _normalFont)
                    g.DrawString(str, _normalFont, Brushes.Black, columns(ControlWireColumns.操作線の名称).Left + _normalFontWidth / 2, _currentY + _normalFontMarginTop)
                End If

                ' Row height is counted in both modes, so the measured height matches the drawn
                ' one.
                _currentY += _normalFontHeight
            Next
            _currentTableUnderLine = _currentY

            If getBlockSize = False Then
                ' The only vertical divider, between the sample column and the name column.
                g.DrawLine(_linePen, columns(ControlWireColumns.操作線の名称).Left, _currentTableTopLine, columns(ControlWireColumns.操作線の名称).Left, _currentTableUnderLine)

                g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)
            End If

            g = Nothing

            ret = _currentTableUnderLine


            ' In measuring mode the layout fields are put back, while `ret` keeps the bottom edge
            ' the table would have reached.
            If getBlockSize Then
                _currentY = sv_y
                _currentTableTopLine = sv_currentTableTopLine
                _currentTableUnderLine = sv_currentTableUnderLine
            End If

            Return ret
        End Function

    End Class
End Namespace
