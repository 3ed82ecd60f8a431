' Fills the dialog's actual-capacity grid for one TubingSystem. When no system is given, it lays
' out only an empty pair of placeholder rows. With a system, the calculation runs once and its
' results are written in two-row blocks, one row per CoolHeatKeys value: first the optional set
' outdoor unit, then each outdoor unit, then each indoor unit, and last a totals block. A running
' row index, SetOutdoorRow, starts at the first non-fixed row and moves down two rows after each
' block, so the block order decides where each unit lands. Styling and merging go through the
' shared fields _item and _item2, with borderColor called after each range is chosen.
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports C1.Win.C1FlexGrid
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
    Partial Friend Class actualCapacity_Dialog
        Inherits DialogBase

        ''' <summary>
        ''' ts may be Nothing. In that case no calculation runs and only rows 4 and 5 are styled as
        ''' an empty block. Every column loop walks CActualCapacityHeaderColumns from 番号_図番 to 実能力
        ''' and uses the enum value as the grid column index, so the grid's 14 columns must cover
        ''' that range of values.
        ''' </summary>
        Private Sub SetCtypeActualCapacity(ByVal ts As TubingSystem)

            '全表セルの書式設定
            With actualCapacityOfIndoorUnitC1FlexGrid
                .Cols.Count = 14                                        '列数
                ' The count is four header rows, plus two rows per outdoor and indoor unit, plus
                ' two rows for the totals block. For example, 1 outdoor and 3 indoor units give 4
                ' + 8 + 2 = 14 rows. With no system the count is 6, which is just enough for the
                ' placeholder at rows 4 and 5. The set outdoor unit is not counted here; its two
                ' rows are added later, when it is present.
                .Rows.Count = 4 + If(ts Is Nothing, 0, ts.OutdoorUnits.Count + ts.IndoorUnits.Count) * 2 + 2               '行数
                ' The first three columns stay in place when the grid scrolls sideways. The four
                ' fixed rows are the header, so data starts at row index 4, which is also the
                ' starting value of SetOutdoorRow.
                .Cols.Fixed = 3                                         '固定列数
                .Rows.Fixed = 4                                         '固定行数
                ' With Custom merging, the grid merges only the ranges placed in MergedRanges.
                ' That is why each block adds its merged ranges there explicitly after styling
                ' them.
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

                ' The calculation runs once here, and every data row reads from this single
                ' result. When ts is Nothing this stays Nothing, and it is never read because
                ' every use sits in the Else branch below.
                Dim CalcData As CalculationActualCapacity = If(ts Is Nothing, Nothing, ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing))

                If ts Is Nothing Then
                    ' Columns named in the first Case get one white cell spanning both placeholder
                    ' rows. Every other column gets a cyan upper cell and a yellow lower cell, the
                    ' same two-colour scheme the data rows use for the two modes.
                    For i As CActualCapacityHeaderColumns = CActualCapacityHeaderColumns.番号_図番 To CActualCapacityHeaderColumns.実能力
                        Select Case i
                            Case CActualCapacityHeaderColumns.番号_図番,
                                CActualCapacityHeaderColumns.室名_品番,
                                CActualCapacityHeaderColumns.室内外接続容量比,
                                CActualCapacityHeaderColumns.配管相当長による補正_高低差,
                                CActualCapacityHeaderColumns.配管相当長による補正_相当長,
                                CActualCapacityHeaderColumns.配管相当長による補正_補正係数,
                                CActualCapacityHeaderColumns.室内機配分比率,
                                CActualCapacityHeaderColumns.室内機補正能力
                                ' The range covers rows 4 and 5 of column i, and its Data is set
                                ' to an empty string across the whole range.
                                _item = .GetCellRange(4, i, 5, i)
                                _item.Data = ""
                                _item.StyleNew.BackColor = Color.White
                                borderColor()
                            Case Else
                                _item = .GetCellRange(4, i)
                                _item.Data = ""
                                _item.StyleNew.BackColor = Color.LightCyan
                                borderColor()
                                ' The lower cell is held in _item2 and styled directly, with a
                                ' light-gray horizontal border instead of a call to borderColor.
                                _item2 = .GetCellRange(5, i)
                                _item2.Data = ""
                                _item2.StyleNew.BackColor = Color.LightYellow
                                _item2.StyleNew.Border.Color = Color.LightGray
                                _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
                        End Select
                    Next i
                Else
                    '設置室外機
                    Dim SetOutdoorRow As Integer = 4
                    '設置室外機が存在する場合
                    If ts.SetOutdoorUnit IsNot Nothing Then
                        ' Adds the two rows for the set outdoor unit, which the initial row count
                        ' did not include.
                        .Rows.Count += 2
                        ' A new OutdoorUnit wraps ts.SetOutdoorUnit as its Master, giving a Key
                        ' that can be looked up in the calculation results.
                        Dim SetOutdoor As New DocumentObjects.OutdoorUnit
                        SetOutdoor.Master = ts.SetOutdoorUnit
                        '表示項目の設定(数字の若い項目から順に作成する)
                        Dim flgIndoorCalcData As Boolean = CalcData.OutdoorUnitCalcResults.ContainsKey(SetOutdoor.Key)
                        ' flgIndoorCalcData picks the data source. If the calculation holds a
                        ' result under this unit's Key, the unit's own values are shown; otherwise
                        ' TotalOutdoorUnitResult fills the same cells. The first Select sets
                        ' DataType and TextAlign on whole columns, so the outdoor-unit loop below
                        ' overwrites these settings for every row, including this block's.
                        For i As CActualCapacityHeaderColumns = CActualCapacityHeaderColumns.番号_図番 To CActualCapacityHeaderColumns.実能力
                            Select Case i
                                Case CActualCapacityHeaderColumns.番号_図番,
                                    CActualCapacityHeaderColumns.室名_品番,
                                    CActualCapacityHeaderColumns.冷暖房,
                                    CActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                    'cType設定
                                    .Cols(CInt(i)).DataType = GetType(String)
                                    '配置設定
                                    If i = CActualCapacityHeaderColumns.室名_品番 Then
                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.LeftTop
                                    ElseIf i = CActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or
                                        i = CActualCapacityHeaderColumns.冷暖房 Then
                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.CenterCenter
                                    Else
                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.CenterTop
                                    End If
                                Case CActualCapacityHeaderColumns.室内外接続容量比
                                    'cType設定
                                    .Cols(CInt(i)).DataType = GetType(String)
                                    '配置設定
                                    .Cols(CInt(i)).TextAlign = TextAlignEnum.CenterTop
                                ' Capacity columns are right-aligned and keep their default data
                                ' type in this block.
                                Case CActualCapacityHeaderColumns.定格能力,
                                    CActualCapacityHeaderColumns.補正能力
                                    '配置設定
                                    .Cols(CInt(i)).TextAlign = TextAlignEnum.RightCenter
                            End Select
                            '共通設定
                            Select Case i
                                ' The number, name and ratio columns each become one white cell
                                ' merged across the block's two rows. For the set unit the number
                                ' cell is left blank, and only the name and ratio are filled.
                                Case CActualCapacityHeaderColumns.番号_図番,
                                    CActualCapacityHeaderColumns.室名_品番,
                                    CActualCapacityHeaderColumns.室内外接続容量比
                                    '白抜き項目
                                    _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, i)
                                    '背景色設定
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()

                                    '表示設定
                                    If i = CActualCapacityHeaderColumns.室名_品番 Then
                                        _item.Data = SetOutdoor.Master.ModelName
                                    ElseIf i = CActualCapacityHeaderColumns.室内外接続容量比 Then
                                        ' The ratio comes from the system's default indexer with
                                        ' CoolHeatKeys.冷房 and is shown with one decimal. Only this
                                        ' block fills the ratio column; outdoor blocks leave it
                                        ' blank.
                                        _item.Data = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                    End If
                                    .MergedRanges.Add(_item)
                                ' Per-mode columns get one cell for each row, at row SetOutdoorRow
                                ' + j. The code therefore treats the two CoolHeatKeys values as
                                ' the row offsets within the two-row block.
                                Case CActualCapacityHeaderColumns.冷暖房,
                                    CActualCapacityHeaderColumns.定格能力,
                                    CActualCapacityHeaderColumns.空気条件による能力補正_空気条件,
                                    CActualCapacityHeaderColumns.補正能力
                                    '項目記入項目
                                    For j As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        _item = .GetCellRange(SetOutdoorRow + j, i)
                                        '背景色設定
                                        If j = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        borderColor()
                                        '表示設定
                                        Select Case i
                                            Case CActualCapacityHeaderColumns.冷暖房
                                                ' The label text is read from the Spread resource
                                                ' table at offset 11 + j, so cooling and heating use
                                                ' two consecutive entries. The same offsets label
                                                ' every unit block and the totals block.
                                                .Item(SetOutdoorRow + j, i) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + j)      '実能力確認結果ロードオフセット
                                            Case CActualCapacityHeaderColumns.定格能力
                                                If flgIndoorCalcData Then
                                                    ' Shows rated capacity with one decimal, taken from
                                                    ' the unit's own result or from the totals,
                                                    ' depending on flgIndoorCalcData.
                                                    .Item(SetOutdoorRow + j, i) = CalcData.OutdoorUnitCalcResult(SetOutdoor.Key).RatedCapacity(j).ToString(ConvertFormat("0.0"))
                                                Else
                                                    .Item(SetOutdoorRow + j, i) = CalcData.TotalOutdoorUnitResult.RatedCapacity(j).ToString(ConvertFormat("0.0"))
                                                End If
                                            Case CActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim rateString As String
                                                ' Builds the air condition as dry-bulb temperature
                                                ' followed by humidity, using summer values for the
                                                ' cooling row and winter values for the heating row.
                                                ' For example, DB 27 and RH 47 give "27.0", then the
                                                ' 度 text and a space, then "47", then the Percent
                                                ' text. This block uses the system's Temperature;
                                                ' indoor rows use each unit's own.
                                                rateString = If(j = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                                rateString &= _root.TextManager.GetText(TextResourceKeys.度) + " "
                                                rateString &= If(j = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                rateString &= _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(SetOutdoorRow + j, i) = rateString
                                            Case CActualCapacityHeaderColumns.補正能力
                                                If flgIndoorCalcData Then
                                                    ' TempCapacity2 is shown with two decimals, while
                                                    ' rated capacity uses one.
                                                    .Item(SetOutdoorRow + j, i) = CalcData.OutdoorUnitCalcResult(SetOutdoor.Key).TempCapacity2(j).ToString(ConvertFormat("0.00"))
                                                Else
                                                    .Item(SetOutdoorRow + j, i) = CalcData.TotalOutdoorUnitResult.TempCapacity2(j).ToString(ConvertFormat("0.00"))
                                                End If
                                        End Select
                                    Next j
                                ' All remaining columns become blank white cells merged across
                                ' both rows.
                                Case Else
                                    _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, i)
                                    '背景色設定
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                            End Select
                            ' Adds whatever _item holds after the Select. For the per-mode
                            ' columns, that is the single heating-row cell left over from the
                            ' inner loop.
                            .MergedRanges.Add(_item)
                        Next i
                        ' Moves past this block so the first outdoor unit starts on the next pair
                        ' of rows.
                        SetOutdoorRow += 2
                    End If

                    '室外機
                    _count = 0          '初期化
                    ' A unit without a Master is skipped before _count is raised. It gets no rows
                    ' and does not advance SetOutdoorRow.
                    For Each OutdoorUnit As OutdoorUnit In ts.OutdoorUnits
                        If OutdoorUnit.Master Is Nothing Then Continue For
                        '_count：室外機履歴
                        _count += 1
                        '_max：室外機合計数
                        Dim _max As Integer = ts.OutdoorUnits.Count
                        '表示項目の設定(数字の若い項目から順に作成する)
                        Dim flgIndoorCalcData As Boolean = CalcData.OutdoorUnitCalcResults.ContainsKey(OutdoorUnit.Key)
                        ' This loop types more columns as String than the set-unit loop, including
                        ' the correction and pipe-length columns, and sets every other column to
                        ' RightCenter. Because these are column-level settings, they also apply to
                        ' the set unit's rows above.
                        For i As CActualCapacityHeaderColumns = CActualCapacityHeaderColumns.番号_図番 To CActualCapacityHeaderColumns.実能力
                            Select Case i
                                Case CActualCapacityHeaderColumns.番号_図番,
                                    CActualCapacityHeaderColumns.室名_品番,
                                    CActualCapacityHeaderColumns.冷暖房,
                                    CActualCapacityHeaderColumns.室内外接続容量比,
                                    CActualCapacityHeaderColumns.空気条件による能力補正_空気条件,
                                    CActualCapacityHeaderColumns.空気条件による能力補正_補正比,
                                    CActualCapacityHeaderColumns.配管相当長による補正_高低差,
                                    CActualCapacityHeaderColumns.配管相当長による補正_相当長,
                                    CActualCapacityHeaderColumns.配管相当長による補正_補正係数
                                    'cType設定
                                    .Cols(CInt(i)).DataType = GetType(String)
                                    '配置設定
                                    If i = CActualCapacityHeaderColumns.室名_品番 Then
                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.LeftTop
                                    ElseIf i = CActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or
                                        i = CActualCapacityHeaderColumns.冷暖房 Or
                                        i = CActualCapacityHeaderColumns.空気条件による能力補正_補正比 Or
                                        i = CActualCapacityHeaderColumns.配管相当長による補正_補正係数 Then

                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.CenterCenter

                                    ElseIf i = CActualCapacityHeaderColumns.配管相当長による補正_高低差 Or
                                    i = CActualCapacityHeaderColumns.配管相当長による補正_相当長 Then
                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.RightTop
                                    Else
                                        .Cols(CInt(i)).TextAlign = TextAlignEnum.CenterTop
                                    End If
                                Case Else
                                    '配置設定
                                    .Cols(CInt(i)).TextAlign = TextAlignEnum.RightCenter
                            End Select
                            '共通設定
                            Select Case i
                                ' Fills the same two mode rows as the set unit block, using this
                                ' outdoor unit's Key for the lookup and the same fallback to
                                ' totals.
                                Case CActualCapacityHeaderColumns.冷暖房,
                                    CActualCapacityHeaderColumns.定格能力,
                                    CActualCapacityHeaderColumns.空気条件による能力補正_空気条件,
                                    CActualCapacityHeaderColumns.補正能力
                                    '項目記入項目
                                    For j As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        _item = .GetCellRange(SetOutdoorRow + j, i)
                                        '背景色設定
                                        If j = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        borderColor()
                                        '表示設定
                                        Select Case i
                                            Case CActualCapacityHeaderColumns.冷暖房
                                                .Item(SetOutdoorRow + j, i) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + j)      '実能力確認結果ロードオフセット
                                            Case CActualCapacityHeaderColumns.定格能力
                                                If flgIndoorCalcData Then
                                                    .Item(SetOutdoorRow + j, i) = CalcData.OutdoorUnitCalcResult(OutdoorUnit.Key).RatedCapacity(j).ToString(ConvertFormat("0.0"))
                                                Else
                                                    .Item(SetOutdoorRow + j, i) = CalcData.TotalOutdoorUnitResult.RatedCapacity(j).ToString(ConvertFormat("0.0"))
                                                End If
                                            Case CActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim rateString As String
                                                rateString = If(j = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                                rateString &= _root.TextManager.GetText(TextResourceKeys.度) + " "
                                                rateString &= If(j = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                rateString &= _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(SetOutdoorRow + j, i) = rateString
                                            Case CActualCapacityHeaderColumns.補正能力
                                                If flgIndoorCalcData Then
                                                    .Item(SetOutdoorRow + j, i) = CalcData.OutdoorUnitCalcResult(OutdoorUnit.Key).TempCapacity2(j).ToString(ConvertFormat("0.00"))
                                                Else
                                                    .Item(SetOutdoorRow + j, i) = CalcData.TotalOutdoorUnitResult.TempCapacity2(j).ToString(ConvertFormat("0.00"))
                                                End If
                                        End Select
                                    Next j
                                ' The number and name cells are merged across both rows and show
                                ' this unit's DrawingNumber and its Master's ModelName.
                                Case CActualCapacityHeaderColumns.番号_図番,
                                    CActualCapacityHeaderColumns.室名_品番
                                    '白抜き項目
                                    _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, i)
                                    '背景色設定
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()

                                    '表示設定
                                    If i = CActualCapacityHeaderColumns.番号_図番 Then
                                        _item.Data = OutdoorUnit.DrawingNumber
                                    ElseIf i = CActualCapacityHeaderColumns.室名_品番 Then
                                        _item.Data = OutdoorUnit.Master.ModelName
                                    End If
                                ' Every other column, including the ratio and the indoor-only
                                ' correction columns, is a blank merged white cell in outdoor
                                ' blocks.
                                Case Else
                                    _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, i)
                                    '背景色設定
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                            End Select
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)
                        Next i
                        ' Advances to the next two-row block.
                        SetOutdoorRow += 2
                    Next

                    '_count：履歴をクリア
                    _count = 0

                    '室内機
                    For Each IndoorUnit As IndoorUnit In ts.IndoorUnits
                        ' A unit without a Master is skipped and does not raise _count, so the
                        ' first indoor unit that has a Master is the one with _count = 1.
                        If IndoorUnit.Master Is Nothing Then Continue For
                        '_count：インデックス
                        _count += 1
                        '_max：カウント数
                        Dim _max As Integer = ts.IndoorUnits.Count

                        '表示項目の設定(数字の若い項目から順に作成する)
                        For i As CActualCapacityHeaderColumns = CActualCapacityHeaderColumns.番号_図番 To CActualCapacityHeaderColumns.実能力
                            Select Case i
                                ' Each of these columns is one merged white cell per unit, except
                                ' the ratio column. The ratio column is a single blank cell
                                ' spanning all indoor rows, created only when _count is 1.
                                Case CActualCapacityHeaderColumns.番号_図番,
                                    CActualCapacityHeaderColumns.室名_品番,
                                    CActualCapacityHeaderColumns.室内外接続容量比,
                                    CActualCapacityHeaderColumns.配管相当長による補正_高低差,
                                    CActualCapacityHeaderColumns.配管相当長による補正_相当長

                                    If i = CActualCapacityHeaderColumns.室内外接続容量比 Then
                                        If _count = 1 Then
                                            ' The range spans _max * 2 rows from the first indoor
                                            ' row. For example, 3 indoor units starting at row 8
                                            ' cover rows 8 through 13. _max is the full
                                            ' IndoorUnits count, including any units skipped for
                                            ' lacking a Master.
                                            _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + (_max * 2) - 1, i)
                                            _item.Data = ""
                                        End If
                                    Else
                                        _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, i)
                                    End If

                                    '背景色設定
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()

                                    Select Case i
                                        Case CActualCapacityHeaderColumns.番号_図番
                                            ' Shows the unit's one-based position in brackets,
                                            ' with the drawing number on the next line. For
                                            ' example, IndexOf 0 gives "(1)" on the first line.
                                            _item.Data = "(" & (IndoorUnit.IndexOf + 1).ToString & ")" &
                                                ControlChars.NewLine & IndoorUnit.DrawingNumber

                                        Case CActualCapacityHeaderColumns.室名_品番
                                            _item.Data = IndoorUnit.RoomName &
                                                ControlChars.NewLine & IndoorUnit.Master.ModelName

                                        Case CActualCapacityHeaderColumns.配管相当長による補正_高低差
                                            ' Height difference and equivalent length come from
                                            ' this unit's own result. Equivalent length always
                                            ' reads the cooling entry, so one value stands for
                                            ' both mode rows.
                                            _item.Data = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).Elevation.ToString(ConvertFormat("0.0"))

                                        Case CActualCapacityHeaderColumns.配管相当長による補正_相当長
                                            _item.Data = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).EqualLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))

                                    End Select
                                    .MergedRanges.Add(_item)
                                ' Every other column gets one cell per mode row. These cells use a
                                ' local CellRange rather than _item and are styled directly with a
                                ' light-gray horizontal border, so _item keeps the last merged
                                ' range.
                                Case Else
                                    '項目記入項目
                                    For j As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        Dim cell As CellRange = .GetCellRange(SetOutdoorRow + j, i)
                                        '背景色設定
                                        If j = CoolHeatKeys.冷房 Then
                                            cell.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            cell.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        cell.StyleNew.Border.Color = Color.LightGray
                                        cell.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal

                                        '表示設定
                                        Select Case i
                                            Case CActualCapacityHeaderColumns.冷暖房
                                                .Item(SetOutdoorRow + j, i) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + j)      '実能力確認結果ロードオフセット

                                            Case CActualCapacityHeaderColumns.定格能力
                                                ' All indoor values come from IndoorUnitCalcResult
                                                ' under this unit's Key. Unlike the outdoor rows,
                                                ' there is no fallback to totals.
                                                .Item(SetOutdoorRow + j, i) = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).RatedCapacity(j).ToString(ConvertFormat("0.0"))

                                            Case CActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim rateString As String
                                                ' Uses the indoor unit's own Temperature, with the
                                                ' same format as the outdoor rows: DB with one
                                                ' decimal, RH with none.
                                                rateString = If(j = CoolHeatKeys.冷房, IndoorUnit.Temperature.DB.Summer, IndoorUnit.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                                rateString &= _root.TextManager.GetText(TextResourceKeys.度) + " "
                                                rateString &= If(j = CoolHeatKeys.冷房, IndoorUnit.Temperature.RH.Summer, IndoorUnit.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                rateString &= _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(SetOutdoorRow + j, i) = rateString

                                            Case CActualCapacityHeaderColumns.空気条件による能力補正_補正比
                                                ' Shows the correction ratio from air conditions,
                                                ' with two decimals.
                                                .Item(SetOutdoorRow + j, i) = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).CapaEstimationByTemp(j).ToString(ConvertFormat("0.00"))

                                            Case CActualCapacityHeaderColumns.補正能力
                                                .Item(SetOutdoorRow + j, i) = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).TempNouryoku(j).ToString(ConvertFormat("0.00"))

                                            Case CActualCapacityHeaderColumns.配管相当長による補正_補正係数
                                                .Item(SetOutdoorRow + j, i) = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).CapaEstimationByLength(j).ToString(ConvertFormat("0.00"))

                                            Case CActualCapacityHeaderColumns.室内機配分比率
                                                ' Haibunritu is converted to Double and multiplied
                                                ' by 100 before formatting, so 0.25 is shown as
                                                ' 25.00.
                                                .Item(SetOutdoorRow + j, i) = (Convert.ToDouble(CalcData.IndoorUnitCalcResult(IndoorUnit.Key).Haibunritu(j)) * 100).ToString(ConvertFormat("0.00"))
                                            Case CActualCapacityHeaderColumns.室内機補正能力
                                                .Item(SetOutdoorRow + j, i) = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).TempNouryoku3(j).ToString(ConvertFormat("0.00"))
                                            Case CActualCapacityHeaderColumns.実能力
                                                ' Shows ActualCapacity_kw for each mode. The totals
                                                ' block below sums these same values.
                                                .Item(SetOutdoorRow + j, i) = CalcData.IndoorUnitCalcResult(IndoorUnit.Key).ActualCapacity_kw(j).ToString(ConvertFormat("0.00"))
                                        End Select
                                    Next j

                            End Select
                        Next i
                        ' Advances past this unit. After the last indoor unit, SetOutdoorRow
                        ' points at the totals rows.
                        SetOutdoorRow += 2

                    Next

                    ' The totals block uses the two rows after the last indoor unit. The label
                    ' covers both rows and two columns, the 冷暖房 column repeats the mode labels, a
                    ' wide blank range starts at 定格能力, and 実能力 holds the sums.
                    For i As CActualCapacityHeaderColumns = CActualCapacityHeaderColumns.番号_図番 To CActualCapacityHeaderColumns.実能力
                        Select Case i
                            Case CActualCapacityHeaderColumns.番号_図番
                                ' The range spans both total rows and columns i and i + 1, and it
                                ' is merged by the Add that follows the Select.
                                _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, CInt(i) + 1)
                                _item.StyleNew.DataType = GetType(String)
                                '配置設定
                                _item.StyleNew.TextAlign = TextAlignEnum.CenterCenter
                                '背景色設定
                                _item.StyleNew.BackColor = Color.White
                                borderColor()
                                '表示設定
                                _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Message, 15)  '実能力確認集計ロードオフセット
                            Case CActualCapacityHeaderColumns.冷暖房
                                Dim tcount As Integer = 0
                                ' tcount takes the values 0 and 1 alongside the two rows, giving
                                ' the same 11 + offset labels as the unit blocks.
                                For h As Integer = SetOutdoorRow To SetOutdoorRow + 1
                                    _item = .GetCellRange(h, i)     '1行目
                                    _item.StyleNew.DataType = GetType(String)
                                    '配置設定
                                    _item.StyleNew.TextAlign = TextAlignEnum.CenterCenter
                                    '背景色設定
                                    If h = SetOutdoorRow Then
                                        _item.StyleNew.BackColor = Color.LightCyan
                                    Else
                                        _item.StyleNew.BackColor = Color.LightYellow
                                    End If
                                    borderColor()
                                    '表示設定
                                    _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + tcount)      '実能力確認結果ロードオフセット
                                    tcount += 1
                                Next h

                            Case CActualCapacityHeaderColumns.定格能力
                                ' The range is ten columns wide, from 定格能力 through i + 9, over
                                ' both rows. No data or background colour is set here; it is
                                ' merged by the Add that follows the Select.
                                _item = .GetCellRange(SetOutdoorRow, i, SetOutdoorRow + 1, i + 9)
                                _item.StyleNew.DataType = GetType(String)
                                '配置設定
                                _item.StyleNew.TextAlign = TextAlignEnum.RightCenter
                                '背景色設定は不要
                                borderColor()

                            Case CActualCapacityHeaderColumns.実能力
                                For h As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                    ' A Decimal total is kept for each mode and summed over the
                                    ' indoor units that have a Master, which are the same units
                                    ' that got rows. For example, 2.80 and 3.60 give 6.40.
                                    Dim total As Decimal = 0
                                    For Each IndoorUnit As IndoorUnit In ts.IndoorUnits
                                        If IndoorUnit.Master Is Nothing Then Continue For
                                        total += CalcData.IndoorUnitCalcResult(IndoorUnit.Key).ActualCapacity_kw(h)
                                    Next
                                    .Item(SetOutdoorRow + h, i) = total.ToString(ConvertFormat("0.00"))
                                    _item.StyleNew.TextAlign = TextAlignEnum.RightCenter

                                    '背景色設定
                                    _item = .GetCellRange(SetOutdoorRow + h, i)
                                    ' _item now points at the total cell just written, so the
                                    ' background colour and borderColor apply to that cell.
                                    If h = CoolHeatKeys.冷房 Then
                                        _item.StyleNew.BackColor = Color.LightCyan
                                    Else
                                        _item.StyleNew.BackColor = Color.LightYellow
                                    End If
                                    borderColor()
                                Next
                        End Select
                        ' This runs for every column. A column matched by no Case adds the range
                        ' that _item still holds from an earlier column.
                        .MergedRanges.Add(_item)

                    Next
                End If

            End With

            ' Setting Redraw to True makes the grid repaint with the finished cells, styles and
            ' merges.
            With Me.actualCapacityOfIndoorUnitC1FlexGrid
                '作画開始
                .Redraw = True
            End With

        End Sub
    End Class

End Namespace
