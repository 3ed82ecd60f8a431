' Prints the fittings table under the refrigerant piping diagram, or only measures its height.
' Used tubing systems are laid out in blocks of four quantity columns. A system flagged
' IsUXEquipment1600 takes two adjacent columns, marked ① and ②, with its own counts for each half.
' For each block the systems are collected into a UnitListManager, a two-row header is drawn, then
' one row per joint entry in a fixed order of joint kinds, then the grid lines. The position
' _currentY and the table lines are shared page state that each block advances; in measuring mode
' they are restored before returning.
Imports System.Drawing.Printing
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects

Namespace PrintObjects
Partial Friend Class PrintSystemDiagram
    Inherits PrintDocumentBase


#Region " 冷媒配管系統図 "
    ''' <summary>冷媒配管系統図を分岐管種類毎に印した表を印刷する。</summary>
    ''' <param name="e">印刷情報を含む</param>
    ''' <returns>印刷後のY座標</returns>
    Private Function SetJointType(ByVal e As PrintPageEventArgs, Optional ByVal getBlockSize As Boolean = False) As Single

        ' 1600
        Dim existFlag As Boolean = False
        ' existFlag is set if any used system is a 1600 unit. When it is set, each block's start
        ' is taken from the column walk instead of a fixed step of four, because a 1600 unit fills
        ' two columns.
        For Each kvp In Me._usedTubingSystems
            If kvp.Value.IsUXEquipment1600 = True Then
                existFlag = True
                Exit For
            End If
        Next

        ' Saved so that a measuring call (getBlockSize = True) can put the page position back
        ' untouched.
        Dim orgY As Single = Me._currentY
        Dim orgTableUnder As Single = Me._currentTableUnderLine
        Dim orgTableTop As Single = Me._currentTableTopLine

        Dim retval As Single = 0

        Dim displayMaterial As String = ""

        Dim g As Graphics = e.Graphics

        '配管系統の長方形の下ラインを「継手類区分一覧表」にぴったりつけるため「継手類区分一覧表」の前にラインの座標を再計算する必要がある
        _currentTableUnderLine = _currentTableUnderLine + _normalFontHeight / 2.0!

        ' 「継手類区分一覧表」枠データの設定

        ' 印刷オブジェクト用変数
        Dim jcolumns As New SortedList(Of JointTypeColumns, ColumnInfo)
        ' Each column starts where the previous one ends. The width fractions 0.125 + 0.275 + 0.3
        ' + 4 × 0.075 add up to 1.0, so the seven columns exactly fill _infoArea.Width.
        Dim jtypeColumn As ColumnInfo

        ' Column設定
        jtypeColumn = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.125!)       '記号
        jcolumns.Add(JointTypeColumns.記号, jtypeColumn)
        jtypeColumn = New ColumnInfo(jtypeColumn.Left + jtypeColumn.Width, _infoArea.Width * 0.275!)      '名称
        jcolumns.Add(JointTypeColumns.継手類種類, jtypeColumn)
        jtypeColumn = New ColumnInfo(jtypeColumn.Left + jtypeColumn.Width, _infoArea.Width * 0.3!)        '品番
        jcolumns.Add(JointTypeColumns.品番, jtypeColumn)
        jtypeColumn = New ColumnInfo(jtypeColumn.Left + jtypeColumn.Width, _infoArea.Width * 0.075!)       '№1
        jcolumns.Add(JointTypeColumns._1, jtypeColumn)
        jtypeColumn = New ColumnInfo(jtypeColumn.Left + jtypeColumn.Width, _infoArea.Width * 0.075!)       '№2
        jcolumns.Add(JointTypeColumns._2, jtypeColumn)
        jtypeColumn = New ColumnInfo(jtypeColumn.Left + jtypeColumn.Width, _infoArea.Width * 0.075!)       '№3
        jcolumns.Add(JointTypeColumns._3, jtypeColumn)
        jtypeColumn = New ColumnInfo(jtypeColumn.Left + jtypeColumn.Width, _infoArea.Width * 0.075!)       '№4
        jcolumns.Add(JointTypeColumns._4, jtypeColumn)

        ' tsIndex is the position in _usedTubingSystems.Values of the system for the current
        ' column. eq1600LeftFlag is True while the left half (①) of a 1600 unit has been used and
        ' its right half (②) is still due.
        Dim tsIndex As Integer = 0
        Dim eq1600LeftFlag As Boolean = False

        ' One manager is reused for every block. It is cleared and refilled per block, so
        ' JointList holds only the joints of the four columns being printed.
        Dim ul As New UnitListManager(_root)

        ' Each pass prints one block of up to four system columns. _rowCount is taken as the
        ' number of blocks needed.
        For line As Integer = 1 To _rowCount
            ' configured line
            Dim preTsIndex As Integer = tsIndex

            displayMaterial = ""
            ' The walks over the four columns below all advance tsIndex and the flag. They restore
            ' them from these copies so that each walk starts at the same column.
            Dim preLeftFlag As Boolean = eq1600LeftFlag

            Dim preBlockIndex As Integer = 0
            Dim previousValueExist As Boolean = False

            ' Each block's top is the previous block's bottom, so consecutive blocks share a
            ' border line.
            Me._currentTableTopLine = Me._currentTableUnderLine

            ' 1列目～4列目
            ul.Clear()
            ' Collects the block's systems. A 1600 unit is met twice, once for each half. It is
            ' added only once, and tsIndex is not advanced after its left half. For example,
            ' systems A, B, C(1600), D give the columns A, B, C①, C②, and the walk ends with
            ' tsIndex pointing at D.
            For i As Integer = 1 To 4
                If tsIndex > Me._usedTubingSystems.Count - 1 Then
                    ' exit for i
                    Exit For
                End If

                Dim ts As TubingSystem = Me._usedTubingSystems.Values(tsIndex)
                If ts.IsUXEquipment1600 = True Then
                    If ul.TubingSystems.ContainsKey(ts.Key) = False Then
                        ul.TubingSystems.Add(ts.Key, ts)
                    End If

                    If eq1600LeftFlag = False Then
                        eq1600LeftFlag = True
                    Else
                        eq1600LeftFlag = False
                    End If
                Else
                    ul.TubingSystems.Add(ts.Key, ts)
                End If

                If eq1600LeftFlag = False Then
                    tsIndex += 1
                End If
            Next
            ' Called after TubingSystems is filled and before JointList and the Eq1600 lists are
            ' read below.
            ul.UpdateUnitList()     ' ※
            ' Remembers where this walk stopped (index and pending half) as the start of the next
            ' block. If a 1600 unit lands in column 4, the flag stays True and the next block
            ' begins with its ② half.
            If existFlag = True Then
                preBlockIndex = tsIndex
                previousValueExist = eq1600LeftFlag
            End If
            tsIndex = preTsIndex
            eq1600LeftFlag = preLeftFlag

            If getBlockSize = False Then

#Region "1行目"
                ' Header labels for the symbol, name and part-number columns come from text
                ' resources 19–21. They are centred horizontally and placed half a font height
                ' down so they sit in the middle of the two-line header.
                displayMaterial = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 19)
                _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(JointTypeColumns.記号).Center - _textSize.Width / 2.0!, Me._currentTableTopLine + _normalFontHeight / 2.0! + _normalFontMarginTop)

                displayMaterial = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 20)
                _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(JointTypeColumns.継手類種類).Center - _textSize.Width / 2.0!, Me._currentTableTopLine + _normalFontHeight / 2.0! + _normalFontMarginTop)

                displayMaterial = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 21)
                _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(JointTypeColumns.品番).Center - _textSize.Width / 2.0!, Me._currentTableTopLine + _normalFontHeight / 2.0! + _normalFontMarginTop)

                displayMaterial = _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, TestResourceOffsetKeys.Base, 22)
                _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                ' This label is centred across all four quantity columns: Left + (4 × column width
                ' − text width) / 2. It sits in the top line of the header only.
                g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(JointTypeColumns._1).Left + (jcolumns(JointTypeColumns._1).Width * 4.0! - _textSize.Width) / 2.0!, Me._currentTableTopLine + _normalFontMarginTop)

                For i As Integer = 0 To 3
                    If tsIndex > Me._usedTubingSystems.Count - 1 Then
                        ' exit for i
                        Exit For
                    End If

                    Dim ts As TubingSystem = Me._usedTubingSystems.Values(tsIndex)

                    ' The system label is its 1-based position in its owner collection, padded to
                    ' two digits. For example, index 4 gives "[05]". A 1600 unit gets ① for its
                    ' first column and ② for its second.
                    displayMaterial = "[" & (ts.OwnerCollection.IndexOf(ts) + 1).ToString("00") & "]"
                    If ts.IsUXEquipment1600 = True Then
                        If eq1600LeftFlag = False Then
                            displayMaterial = displayMaterial & "①"
                            eq1600LeftFlag = True
                        Else
                            displayMaterial = displayMaterial & "②"
                            eq1600LeftFlag = False
                        End If
                    End If
                    _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                    g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(CType(JointTypeColumns._1 + i, JointTypeColumns)).Center - _textSize.Width / 2.0!, Me._currentTableTopLine + _normalFontHeight + _normalFontMarginTop)


                    ' The index advances only after a non-1600 system or after the ② half. This
                    ' keeps the header columns aligned with the columns collected above.
                    If eq1600LeftFlag = True Then
                    Else
                        tsIndex += 1

                    End If
                Next

                ' Records where the header walk ended, including a 1600 system split across
                ' blocks, for the jump to the next block. The column walk above sets the same
                ' values when only measuring.
                If existFlag = True Then
                    ' Records where the header walk ended, including a 1600 system split across
                    ' blocks, for the jump to the next block. The column walk above sets the same values when only measuring.
                    preBlockIndex = tsIndex
                    previousValueExist = eq1600LeftFlag
                End If
                tsIndex = preTsIndex
                eq1600LeftFlag = preLeftFlag
#End Region

                ' 行を描く
                g.DrawLine(Me._linePen, jcolumns(JointTypeColumns._1).Left, Me._currentTableTopLine + _normalFontHeight, _infoArea.Right, Me._currentTableTopLine + _normalFontHeight)
                ' The first line spans only the quantity columns and separates the shared label
                ' from the system labels. The second line closes the header, two font heights
                ' below the top.
                g.DrawLine(Me._linePen, Me._infoArea.Left, Me._currentTableTopLine + _normalFontHeight * 2.0!, Me._infoArea.Right, Me._currentTableTopLine + _normalFontHeight * 2.0!)

            End If

            ' Body rows start below the two-line header. Rows are emitted kind by kind in the
            ' order of this Select, so the table is grouped by joint kind.
            Me._currentY = Me._currentTableTopLine + _normalFontHeight * 2.0!
            For orderBy As Integer = 0 To 10
                Dim jtkey As ObjectTypeKeys = ObjectTypeKeys.None
                Select Case orderBy
                    Case 0
                        jtkey = ObjectTypeKeys.分岐菅
                    Case 1
                        jtkey = ObjectTypeKeys.ヘッダー
                    Case 2
                        jtkey = ObjectTypeKeys.電磁弁
                    Case 3
                        jtkey = ObjectTypeKeys.集合電磁弁
                    Case 4
                        jtkey = ObjectTypeKeys.ボールバルブ
                    Case 5
                        jtkey = ObjectTypeKeys.ガス管弁キット
                    Case 6
                        jtkey = ObjectTypeKeys.レデューサー
                    Case 7
                        jtkey = ObjectTypeKeys.EEEバルブ
                    Case 9
                        jtkey = ObjectTypeKeys.内蔵式洗浄レス配管キット
                    Case 10
                        jtkey = ObjectTypeKeys.洗浄レス配管キット
                End Select

                ' Reset for each kind, so a ditto mark only ever refers to the row above it within
                ' the same kind.
                Dim preJTypeName As String = ""

                ' 記号の表示にuldの添え字が必要なのにあらかじめkeyをもっていない。
                For Each pair In ul.JointList
                    Dim jt As ObjectTypeKeys
                    Dim sInt As Integer
                    ul.SeparateKey(pair.Key, jt, sInt)
                    If jt = jtkey Then

                        ' In measuring mode nothing is drawn. The row still advances _currentY
                        ' below, so the measured height equals the printed height.
                        If getBlockSize = False Then
                            Dim jTypeName As String = pair.Value.DivisionName
                            Dim jName As String = pair.Value.ModelName
                            ' The symbol defaults to the integer from the key. Where that integer
                            ' is found in the matching FixedDatas table, the 1-based position in
                            ' that table is used instead.
                            displayMaterial = sInt.ToString	   ' 分岐管用表示文字列

                            ' Any exception during the lookup is discarded, and the symbol stays
                            ' as the integer from the key.
                            Try
                                ' 種別に応じて記号を設定
                                Select Case jtkey
                                    Case ObjectTypeKeys.分岐菅
                                        If FixedDatas.Branches.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.Branches(sInt).IndexOf + 1).ToString
                                        End If
                                    Case ObjectTypeKeys.ヘッダー
                                        If FixedDatas.HeaderJoints.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.HeaderJoints(sInt).IndexOf + 1).ToString
                                        End If
                                    Case ObjectTypeKeys.電磁弁
                                        If FixedDatas.SolenoidValves.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.SolenoidValves(sInt).IndexOf + 1).ToString
                                        End If
                                    Case ObjectTypeKeys.集合電磁弁
                                        If FixedDatas.CompoundSolenoidValves.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.CompoundSolenoidValves(sInt).IndexOf + 1).ToString
                                        End If
                                    Case ObjectTypeKeys.ボールバルブ
                                        If FixedDatas.BallValves.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.BallValves(sInt).IndexOf + 1).ToString
                                        End If
                                    Case ObjectTypeKeys.ガス管弁キット
                                        If FixedDatas.RAPValves.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.RAPValves(sInt).IndexOf + 1).ToString
                                        End If
                                    ' No lookup is done for this kind, so its symbol stays the
                                    ' integer from the key.
                                    Case ObjectTypeKeys.レデューサー
                                    Case ObjectTypeKeys.EEEバルブ
                                        If FixedDatas.EEEValves.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.EEEValves(sInt).IndexOf + 1).ToString
                                        End If

                                    Case ObjectTypeKeys.内蔵式洗浄レス配管キット, ObjectTypeKeys.洗浄レス配管キット
                                        If FixedDatas.CleanlessPipingKits.Contains(sInt) Then
                                            displayMaterial = (FixedDatas.CleanlessPipingKits(sInt).IndexOf + 1).ToString
                                        End If

                                End Select

                            Catch ex As Exception
                            End Try

                            _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                            g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(JointTypeColumns.記号).Center - _textSize.Width / 2.0!, Me._currentY + _normalFontMarginTop)

                            Dim jImage As Image = Nothing
                            ' The icon is a square one font height tall minus the top and bottom
                            ' margins. It is placed one font width inside the symbol column, to
                            ' the left of the centred symbol.
                            Dim jImageSize As SizeF = New SizeF(_normalFontHeight - _normalFontMarginTop * 2, _normalFontHeight - _normalFontMarginTop * 2)
                            Dim jImagePoint As PointF = New PointF(jcolumns(JointTypeColumns.記号).Left + _normalFontWidth, Me._currentY + _normalFontMarginTop)

                            Select Case jtkey
                                Case ObjectTypeKeys.分岐菅
                                    ' Assumes the entry's LinkObject is a FixedBranch. Tee
                                    ' branches and other branches get different icons.
                                    Dim br As FixedBranch = CType(pair.Value.LinkObject, FixedBranch)
                                    If br.IsTees Then
                                        jImage = _root.ImageManager.GetImage("tees_top")
                                    Else
                                        jImage = _root.ImageManager.GetImage("branch_left")
                                    End If
                                Case ObjectTypeKeys.ヘッダー
                                    jImage = _root.ImageManager.GetImage("header_single")
                                    ' Header and compound solenoid valve icons are twice as wide
                                    ' and shifted half a font width left to fit in the column.
                                    jImageSize.Width = jImageSize.Width * 2.0!
                                    jImagePoint.X = jImagePoint.X - _normalFontWidth / 2.0!

                                Case ObjectTypeKeys.電磁弁
                                    jImage = _root.ImageManager.GetImage("solenoid_valve")
                                Case ObjectTypeKeys.集合電磁弁
                                    jImage = _root.ImageManager.GetImage("compound_solenoid_valve")
                                    jImageSize.Width = jImageSize.Width * 2.0!
                                    jImagePoint.X = jImagePoint.X - _normalFontWidth / 2.0!

                                Case ObjectTypeKeys.ボールバルブ
                                    jImage = _root.ImageManager.GetImage("ballvalve_h")
                                Case ObjectTypeKeys.ガス管弁キット
                                    jImage = _root.ImageManager.GetImage("rap_valve")
                                Case ObjectTypeKeys.レデューサー
                                    jImage = _root.ImageManager.GetImage("reducer_left")
                                Case ObjectTypeKeys.EEEバルブ
                                    jImage = _root.ImageManager.GetImage("eeevalve_h")
                                Case ObjectTypeKeys.内蔵式洗浄レス配管キット, ObjectTypeKeys.洗浄レス配管キット
                                    jImage = _root.ImageManager.GetImage("cleanless_pipingkit_left")
                            End Select

                            ' If the image manager returns Nothing, the row is printed with no
                            ' icon.
                            If jImage IsNot Nothing Then
                                g.DrawImage(jImage, jImagePoint.X, jImagePoint.Y, jImageSize.Width, jImageSize.Height)
                            End If

                            ' Names are left-aligned half a font width inside the name column.
                            Dim xPoint As Single = jcolumns(JointTypeColumns.継手類種類).Left + _normalFontWidth / 2.0!

                            ' 名称の表示
                            If jTypeName <> preJTypeName Then
                                ' A name that differs from the row above is printed in full. A
                                ' repeated name is replaced by the ditto text, centred under where
                                ' that name was printed.
                                preJTypeName = jTypeName
                                displayMaterial = jTypeName
                            Else
                                ' 前セルの表示の中央に表示
                                _textSize = g.MeasureString(preJTypeName, Me._normalFont)
                                ' For example, if the previous name is 40 wide and the ditto text
                                ' is 10 wide, the ditto starts at 40/2 − 10/2 = 15 past the name
                                ' start.
                                xPoint = xPoint + _textSize.Width / 2.0!

                                displayMaterial = _root.TextManager.GetText(TextResourceKeys.Ditto)
                                _textSize = g.MeasureString(displayMaterial, Me._normalFont)

                                xPoint = xPoint - _textSize.Width / 2.0!
                            End If

                            g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, xPoint, Me._currentY + _normalFontMarginTop)

                            ' 品名の表示
                            displayMaterial = jName
                            _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                            ' Part names are left-aligned half a font width into the part-number
                            ' column.
                            g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(JointTypeColumns.品番).Left + _normalFontWidth / 2.0!, Me._currentY + _normalFontMarginTop)

                            ' 数量、1列目～4列目
                            For i As Integer = 0 To 3
                                ' Walks the same columns as the header, so each count lines up
                                ' under its system label.
                                If tsIndex > Me._usedTubingSystems.Count - 1 Then
                                    ' Exit For i
                                    Exit For
                                End If

                                Dim ts As TubingSystem = Me._usedTubingSystems.Values(tsIndex)

                                Dim subValue As Integer = 0

                                If ts.IsUXEquipment1600 = True Then
                                    If eq1600LeftFlag = False Then
                                        ' The ① column of a 1600 unit reads Eq1600JointList1 and
                                        ' the ② column reads Eq1600JointList2. If the joint is not
                                        ' in that list, the count stays 0.
                                        If ul.Eq1600JointList1.ContainsKey(pair.Key) = True Then
                                            subValue = ul.Eq1600JointList1(pair.Key)(ts.Key)
                                        End If
                                        eq1600LeftFlag = True
                                    Else
                                        If ul.Eq1600JointList2.ContainsKey(pair.Key) = True Then
                                            subValue = ul.Eq1600JointList2(pair.Key)(ts.Key)
                                        End If
                                        eq1600LeftFlag = False
                                    End If
                                Else
                                    ' Ordinary systems read their count from the joint entry,
                                    ' indexed by the system key.
                                    subValue = pair.Value(ts.Key)
                                End If

                                ' Zero counts are left blank rather than printed as 0.
                                If subValue > 0 Then
                                    displayMaterial = subValue.ToString
                                Else
                                    displayMaterial = ""
                                End If
                                _textSize = g.MeasureString(displayMaterial, Me._normalFont)
                                ' Counts are right-aligned, half a font width in from the column's
                                ' right edge.
                                g.DrawString(displayMaterial, Me._normalFont, Brushes.Black, jcolumns(CType(JointTypeColumns._1 + i, JointTypeColumns)).Right - _textSize.Width - _normalFontWidth / 2.0!, Me._currentY + _normalFontMarginTop)


                                If eq1600LeftFlag = True Then
                                Else
                                    tsIndex += 1
                                End If
                            Next

                            ' Restored so the next joint row walks the same columns from the
                            ' block's start.
                            tsIndex = preTsIndex
                            eq1600LeftFlag = preLeftFlag
                        End If  ' getblocksize

                        ' Advances one row per matching joint entry in both modes. The block
                        ' height is therefore header plus one font height per entry.
                        Me._currentY += _normalFontHeight
                    End If

                Next

            Next

            ' The block's bottom is the position after its last row. The vertical lines and the
            ' outer frame below stretch to it.
            Me._currentTableUnderLine = Me._currentY
            If getBlockSize = False Then
                ' 縦線描画
                ' 継手類種類間
                g.DrawLine(Me._linePen, jcolumns(JointTypeColumns.継手類種類).Left, Me._currentTableTopLine, jcolumns(JointTypeColumns.継手類種類).Left, Me._currentTableUnderLine)
                ' 品番間
                g.DrawLine(Me._linePen, jcolumns(JointTypeColumns.品番).Left, Me._currentTableTopLine, jcolumns(JointTypeColumns.品番).Left, Me._currentTableUnderLine)
                ' 数量毎間
                g.DrawLine(Me._linePen, jcolumns(JointTypeColumns._1).Left, Me._currentTableTopLine, jcolumns(JointTypeColumns._1).Left, Me._currentTableUnderLine)
                '一行目
                For i As Integer = 0 To 2
                    ' The separators between quantity columns start one font height down. This
                    ' leaves the header's top line open for the label centred across all four
                    ' columns.
                    g.DrawLine(Me._linePen, jcolumns(CType(JointTypeColumns._2 + i, JointTypeColumns)).Left, Me._currentTableTopLine + _normalFontHeight, jcolumns(CType(JointTypeColumns._2 + i, JointTypeColumns)).Left, Me._currentTableUnderLine)
                Next

                '外枠
                g.DrawRectangle(Me._linePen, _infoArea.Left, Me._currentTableTopLine, _infoArea.Width, Me._currentTableUnderLine - Me._currentTableTopLine)
            End If

            Me._currentY = Me._currentTableUnderLine
            ' Without 1600 units every block holds exactly four systems, so the start moves by
            ' four from the restored index. With them, the next start comes from where the walks
            ' stopped, which may be the ② half of a split unit.
            tsIndex = tsIndex + 4
            If existFlag = True Then
                tsIndex = preBlockIndex
                eq1600LeftFlag = previousValueExist
            End If

        Next

        g = Nothing
        ' The return value is the bottom of the last block, which is also the overall table
        ' bottom.
        retval = Me._currentTableUnderLine

        ' In measuring mode the page position and table lines go back to their saved values. The
        ' caller gets the height without the table being placed.
        If getBlockSize = True Then
            Me._currentY = orgY
            Me._currentTableTopLine = orgTableTop
            Me._currentTableUnderLine = orgTableUnder
        End If

        Return retval
    End Function
#End Region

End Class
End Namespace
