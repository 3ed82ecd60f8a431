' Builds and fills the two C1FlexGrid tables of the actual-capacity dialog: a six-column system
' grid and a fourteen-column per-unit grid. SetDtypeHeader clears both grids and lays out fixed
' header rows, merged cells, column widths and texts from _root.TextManager, then sets
' _headerInitialized. SetDtypeTubingSystem fills the two data rows of the system grid from a
' TubingSystem and a CalculationActualCapacity, with row 3 holding 冷房 figures and row 4 holding 暖房
' figures. SetDtypeHeader calls Clear(ClearFlags.All), so it has to run before
' SetDtypeTubingSystem; running it afterwards wipes the filled rows. Both methods use the fields
' _item and _item2 as scratch cell ranges and use enum values directly as column indexes.
Option Explicit On
Imports Talvato.Common
Imports Belsara.DocumentObjects
Imports Talvato.FileAccessLayer
Imports C1.Win.C1FlexGrid
Imports Talvato.CalculationObjects
Imports Talvato.SpgGlobalModule
Namespace DialogObjects
Partial Class actualCapacity_Dialog
    Inherits Belsara.DialogObjects.DialogBase

#Region "ワークシートヘッダー定義"

    ''' <summary>
    ''' Header texts for both grids come from the 実能力計算結果確認_計算DLL resource in the Spread offset
    ''' group, each column tied to a fixed offset. A '|' in a text marks a line break and is
    ''' replaced with CrLf, so the header cells show several lines.
    ''' </summary>
    Private Sub SetDtypeHeader()
        Const ResourceKey As TextResourceKeys = TextResourceKeys.実能力計算結果確認_計算DLL
        Const OffsetKey As TestResourceOffsetKeys = TestResourceOffsetKeys.Spread

        With systemInformationC1FlexGrid
            ' ClearFlags.All drops content and styles, so the header can be rebuilt on every call
            ' from a known empty state.
            .Clear(ClearFlags.All)
            'システム情報表ヘッダー設定
            ' 列の追加 '
            .Cols.Count = 6
            ' 行の追加 '
            .Rows.Fixed = 3
            'セル結合 '
            .AllowMerging = AllowMergingEnum.RestrictBoth
            ' Emptying MergedRanges before adding keeps repeated calls from stacking the same
            ' merges.
            .MergedRanges.Clear()
            Dim i As DSystemInformationHeaderColumns
            ' The loop treats enum values as column indexes, so the members from 冷暖房 to 室内機補正能力合計
            ' must be consecutive and fit the six columns. Each header cell spans rows 0 to 2 of
            ' its column.
            For i = DSystemInformationHeaderColumns.冷暖房 To DSystemInformationHeaderColumns.室内機補正能力合計
                _item = .GetCellRange(0, i, 2, i)
                Select Case i
                    Case DSystemInformationHeaderColumns.冷暖房
                        ' The 冷暖房 header stays blank; SetDtypeTubingSystem writes that column's
                        ' labels into the data rows.
                        _item.Data = ""
                        .Cols(i).Width = 49
                    Case DSystemInformationHeaderColumns.室内外能力比
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 0).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 86
                    Case DSystemInformationHeaderColumns.相当長
                        ' This text is used as is, with no '|' replacement.
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 1)
                        .Cols(i).Width = 106
                    Case DSystemInformationHeaderColumns.室内機定格能力合計
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 3).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 86
                    Case DSystemInformationHeaderColumns.室外機補正能力合計
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 4).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 86
                    Case DSystemInformationHeaderColumns.室内機補正能力合計
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 5).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 86
                End Select
                ' Each column's three-row range becomes its own merge, giving one tall header cell
                ' per column.
                .MergedRanges.Add(_item)
            Next
        End With

        '実能力表ヘッダー設定
        With actualCapacityOfIndoorUnitC1FlexGrid
            ' The per-unit grid is rebuilt the same way; its fourteen columns match the fourteen
            ' enum members handled below, from 番号_図番 to 実能力_kcal_h.
            .Clear(ClearFlags.All)
            ' 列の追加 '
            .Cols.Count = 14
            ' 行の追加 '
            .Cols.Fixed = 3
            ' Four fixed rows allow a two-level header, with group titles in rows 0-1 and column
            ' titles in rows 2-3. The three fixed columns set just above stay in view when the
            ' grid scrolls sideways.
            .Rows.Fixed = 4
            'セル結合 '
            .AllowMerging = AllowMergingEnum.RestrictBoth
            .MergedRanges.Clear()
            ' Centering the fixed style applies to every header cell at once, including the
            ' multi-line ones built below.
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

            Dim i As DActualCapacityHeaderColumns
            For i = DActualCapacityHeaderColumns.番号_図番 To DActualCapacityHeaderColumns.実能力_kcal_h
                'データ変更
                Select Case i
                    ' These eight columns sit under a two-level header: their own title fills rows
                    ' 2-3 and a group title spans rows 0-1 above them. They are exactly the
                    ' columns covered by the three group ranges below (実能力_kW plus one column;
                    ' 空気条件 and 高低差 each plus two), so the enum order must keep each group's
                    ' columns adjacent.
                    Case DActualCapacityHeaderColumns.実能力_kW, DActualCapacityHeaderColumns.配管相当長による能力補正_補正係数, _
                        DActualCapacityHeaderColumns.空気条件による能力補正_空気条件, DActualCapacityHeaderColumns.空気条件による能力補正_補正係数, _
                        DActualCapacityHeaderColumns.空気条件による能力補正_補正能力, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, _
                        DActualCapacityHeaderColumns.配管相当長による能力補正_相当長, DActualCapacityHeaderColumns.実能力_kcal_h
                        _item = .GetCellRange(2, i, 3, i)
                        If i = DActualCapacityHeaderColumns.実能力_kW Then
                            ' For 実能力_kW at column c, the group title covers columns c and c+1 in
                            ' rows 0-1.
                            _item2 = .GetCellRange(0, i, 1, i + 1)
                        ElseIf i = DActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or i = DActualCapacityHeaderColumns.配管相当長による能力補正_高低差 Then
                            ' 空気条件 and 高低差 each lead a three-column group, so the range runs from
                            ' i to i+2.
                            _item2 = .GetCellRange(0, i, 1, i + 2)
                        End If
                    Case Else
                        ' A column outside any group gets a single range over all four header
                        ' rows.
                        _item = .GetCellRange(0, i, 3, i)
                End Select
                ' _item2 is written only in the cases that created it in this same iteration. In
                ' any other iteration it still holds an earlier group range.
                Select Case i
                    Case DActualCapacityHeaderColumns.番号_図番
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 10).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 81
                    Case DActualCapacityHeaderColumns.室名_品番
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 11).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 130
                    Case DActualCapacityHeaderColumns.冷暖房
                        ' No text is set, so this merged four-row cell stays empty after the Clear
                        ' above.
                        .Cols(i).Width = 49
                    Case DActualCapacityHeaderColumns.定格能力
                        ' A second text from another offset is appended after a CrLf so it sits on
                        ' its own line under the title. Most columns below follow the same
                        ' pattern.
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 12).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 81)
                        .Cols(i).Width = 61
                    Case DActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                        ' The group title goes into _item2, which spans rows 0-1 over three
                        ' columns. The column's own title goes into _item, which spans rows 2-3.
                        _item2.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 13).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 18)
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 21).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 73
                    Case DActualCapacityHeaderColumns.空気条件による能力補正_補正係数
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 22).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 80)
                        .Cols(i).Width = 73
                    Case DActualCapacityHeaderColumns.空気条件による能力補正_補正能力
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 23).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 80)
                        .Cols(i).Width = 73
                    Case DActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                        ' These two texts are joined with no CrLf between them, so any break comes
                        ' only from '|' inside the texts.
                        _item2.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 14).Replace("|", ControlChars.CrLf) + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 64).Replace("|", ControlChars.CrLf)
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 24).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 83)
                        .Cols(i).Width = 73
                    Case DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 25).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 83)
                        .Cols(i).Width = 73
                    Case DActualCapacityHeaderColumns.配管相当長による能力補正_補正係数
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 26).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 80)
                        .Cols(i).Width = 73
                    Case DActualCapacityHeaderColumns.温度条件
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 15).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 55).Replace("|", ControlChars.CrLf)
                        .Cols(i).Width = 79
                    Case DActualCapacityHeaderColumns.電気ヒータ
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 16).Replace("|", ControlChars.CrLf) + ControlChars.CrLf + _
                            _root.TextManager.GetText(ResourceKey, OffsetKey, 81)
                        .Cols(i).Width = 64
                    Case DActualCapacityHeaderColumns.実能力_kW
                        ' This is the same split as the other group leaders: the group title spans
                        ' 実能力_kW and 実能力_kcal_h, then this column's own title sits below it.
                        _item2.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 17).Replace("|", ControlChars.CrLf)
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 29)
                        .Cols(i).Width = 66
                    Case DActualCapacityHeaderColumns.実能力_kcal_h
                        _item.Data = _root.TextManager.GetText(ResourceKey, OffsetKey, 30)
                        .Cols(i).Width = 66
                End Select
                'merge設定
                Select Case i
                    ' Only group leaders add _item2, so each group title is merged once, even
                    ' though the later columns of the group also pass through the loop.
                    Case DActualCapacityHeaderColumns.空気条件による能力補正_空気条件, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, _
                        DActualCapacityHeaderColumns.実能力_kW
                        .MergedRanges.Add(_item)
                        .MergedRanges.Add(_item2)
                    Case Else
                        .MergedRanges.Add(_item)
                End Select
            Next
        End With
        ' The flag is set only after both grids are complete.
        _headerInitialized = True
    End Sub
#End Region

    ''' <summary>
    ''' Three layouts are chosen from ts: blank colored placeholders when ts is Nothing, labels only
    ''' when ts.IsCancelActualCapacity() is True, and computed figures from ts and calc otherwise.
    ''' In every layout, 相当長 is one cell over both data rows.
    ''' </summary>
    Private Sub SetDtypeTubingSystem(ByVal ts As TubingSystem, ByVal calc As CalculationActualCapacity)
        '系統情報表
        With systemInformationC1FlexGrid
            ' 列の追加 '
            .Cols.Count = 6
            ' 行の追加 '
            .Rows.Count = 5
            ' Five rows with three fixed leave exactly two data rows, 3 and 4, which every
            ' GetCellRange below addresses.
            .Rows.Fixed = 3
            'セル結合 '
            .AllowMerging = AllowMergingEnum.RestrictBoth
            ' SetDtypeHeader does not set the fixed-cell alignment for this grid, so it is
            ' centered here.
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

            ' SelectedIndex is stored in _systemCount and is -1 when nothing is selected.
            _systemCount = systemComboBox.SelectedIndex

            ' With no tubing system, every data cell is emptied and colored: LightCyan for row 3,
            ' LightYellow for row 4, and white for the two-row 相当長 cell.
            If ts Is Nothing Then
                Dim i As DSystemInformationHeaderColumns
                '系統情報表初期表示
                For i = DSystemInformationHeaderColumns.冷暖房 To DSystemInformationHeaderColumns.室内機補正能力合計

                    Select Case i
                        Case DSystemInformationHeaderColumns.相当長
                            _item = .GetCellRange(3, i, 4, i)
                            _item.Data = ""
                            _item.StyleNew.BackColor = System.Drawing.Color.White
                            borderColor()
                        Case Else
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = System.Drawing.Color.LightCyan
                            borderColor()
                            _item.Data = ""
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = System.Drawing.Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = BorderDirEnum.Horizontal
                            _item2.Data = ""
                    End Select
                Next
            ElseIf ts.IsCancelActualCapacity() = True Then
                '実能力不一致計算時
                Dim i As DSystemInformationHeaderColumns
                ' This branch uses the same colors as the blank layout, but it writes only the 冷暖房
                ' labels and no figures.
                For i = DSystemInformationHeaderColumns.冷暖房 To DSystemInformationHeaderColumns.室内機補正能力合計
                    Select Case i
                        Case DSystemInformationHeaderColumns.相当長
                            _item = .GetCellRange(3, i, 4, i)
                            _item.StyleNew.BackColor = System.Drawing.Color.White
                        Case Else
                            ' Values in these columns are text, so the column type is set to
                            ' String rather than left for the grid to infer.
                            .Cols(i).DataType = GetType(String)
                            .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = System.Drawing.Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = System.Drawing.Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = BorderDirEnum.Horizontal
                    End Select
                    Select Case i
                        Case DSystemInformationHeaderColumns.冷暖房
                            ' Offsets 11 and 12 of 実能力計算結果確認 label row 3 and row 4; the computed
                            ' branch uses the same pair.
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)
                            _item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)
                    End Select
                    Select Case i
                        Case DSystemInformationHeaderColumns.相当長
                            .MergedRanges.Add(_item)
                        Case Else
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)
                    End Select
                Next
            Else
                Dim i As DSystemInformationHeaderColumns
                ' In this layout, numeric columns are right-aligned at the top and 冷暖房 is
                ' centered. Any column outside the first Case becomes a white cell over both rows.
                For i = DSystemInformationHeaderColumns.冷暖房 To DSystemInformationHeaderColumns.室内機補正能力合計
                    Select Case i
                        Case DSystemInformationHeaderColumns.冷暖房, _
                             DSystemInformationHeaderColumns.室内外能力比, _
                             DSystemInformationHeaderColumns.室内機定格能力合計, _
                             DSystemInformationHeaderColumns.室外機補正能力合計, _
                             DSystemInformationHeaderColumns.室内機補正能力合計
                            .Cols(i).DataType = GetType(String)
                            If i = DSystemInformationHeaderColumns.冷暖房 Then
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            Else
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = System.Drawing.Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = System.Drawing.Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = BorderDirEnum.Horizontal
                        Case Else
                            _item = .GetCellRange(3, i, 4, i)
                            _item.StyleNew.BackColor = System.Drawing.Color.White
                            borderColor()
                            If i = DSystemInformationHeaderColumns.相当長 Then
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                            Else
                                .Cols(i).DataType = GetType(String)
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If
                    End Select

                    Select Case i
                        Case DSystemInformationHeaderColumns.冷暖房
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)
                            _item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)
                        Case DSystemInformationHeaderColumns.室内外能力比
                            ' ts indexed by CoolHeatKeys gives the per-mode value for this column,
                            ' shown with two decimals.
                            _item.Data = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00"))
                            _item2.Data = ts(CoolHeatKeys.暖房).ToString(ConvertFormat("0.00"))
                        Case DSystemInformationHeaderColumns.相当長
                            ' The text ID at offset 2 is a format text filled with
                            ' MeasureCoefficient at one decimal. The result is the single value
                            ' shown across both rows.
                            _item.Data = _root.TextManager.GetFormattedText(_root.TextManager.GetTextID(TextResourceKeys.実能力計算結果確認_計算DLL, TestResourceOffsetKeys.Spread, 2), ts.MeasureCoefficient.ToString(ConvertFormat("0.0")))
                        Case DSystemInformationHeaderColumns.室内機定格能力合計
                            Dim indoorSystemCapa_c As Double = 0
                            Dim indoorSystemCapa_h As Double = 0
                            ' This rated total adds every indoor unit, including units without a
                            ' Master, unlike the corrected total below. With no indoor units, both
                            ' sums stay 0.
                            For Each indoor As IndoorUnit In ts.IndoorUnits
                                indoorSystemCapa_c += CDbl(indoor.GetCapacity(CoolHeatKeys.冷房))
                                indoorSystemCapa_h += CDbl(indoor.GetCapacity(CoolHeatKeys.暖房))
                            Next
                            _item.Data = indoorSystemCapa_c.ToString(ConvertFormat("#,##0.00"))
                            _item2.Data = indoorSystemCapa_h.ToString(ConvertFormat("#,##0.00"))
                        Case DSystemInformationHeaderColumns.室外機補正能力合計
                            Dim outdoorSystemCapa_c As Double = 0
                            Dim outdoorSystemCapa_h As Double = 0
                            ' When both system results are positive, the outdoor total is the
                            ' system result scaled by factors given in percent. And evaluates both
                            ' sides, and if either is 0 or less, both modes come from the per-unit
                            ' sum below instead. For 冷房 with result 28.0, temp 95, length 90 and
                            ' total 100, the total is 28.0 × 0.95 × 0.90 × 1.00 = 23.94.
                            If calc.SystemCalcResult(CoolHeatKeys.冷房) > 0 And calc.SystemCalcResult(CoolHeatKeys.暖房) > 0 Then
                                outdoorSystemCapa_c = CDbl(calc.SystemCalcResult(CoolHeatKeys.冷房) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(CoolHeatKeys.冷房) / 100 _
                                                 * calc.TotalOutdoorUnitResult.CapaEstimationByLength(CoolHeatKeys.冷房) / 100 * calc.TotalOutdoorUnitResult(CoolHeatKeys.冷房) / 100)
                                ' 暖房 uses the same chain plus the CapaEstimationByFrostDefrost
                                ' factor. With result 31.5, temp 100, length 90, total 100 and
                                ' frost 80, the total is 31.5 × 0.9 × 0.8 = 22.68.
                                outdoorSystemCapa_h = CDbl(calc.SystemCalcResult(CoolHeatKeys.暖房) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(CoolHeatKeys.暖房) / 100 _
                                                 * calc.TotalOutdoorUnitResult.CapaEstimationByLength(CoolHeatKeys.暖房) / 100 * calc.TotalOutdoorUnitResult(CoolHeatKeys.暖房) / 100 _
                                                 * calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.暖房) / 100)
                            Else
                                ' The fallback adds each outdoor unit's ActualCapacity_kw for both
                                ' modes. With no outdoor units, both totals stay 0.
                                For Each outdoor As OutdoorUnit In ts.OutdoorUnits
                                    If outdoor.Master Is Nothing Then Continue For
                                    ' OutdoorUnitCalcResult is looked up by outdoor.Key. Units without a
                                    ' model have no entry there and are skipped.
                                    outdoorSystemCapa_c += CDbl(calc.OutdoorUnitCalcResult(outdoor.Key).ActualCapacity_kw(CoolHeatKeys.冷房))
                                    outdoorSystemCapa_h += CDbl(calc.OutdoorUnitCalcResult(outdoor.Key).ActualCapacity_kw(CoolHeatKeys.暖房))
                                Next
                            End If
                            _item.Data = outdoorSystemCapa_c.ToString(ConvertFormat("#,##0.00"))
                            _item2.Data = outdoorSystemCapa_h.ToString(ConvertFormat("#,##0.00"))
                        Case DSystemInformationHeaderColumns.室内機補正能力合計
                            Dim indoorSystemCapa_c As Double = 0
                            Dim indoorSystemCapa_h As Double = 0
                            For Each indoor As IndoorUnit In ts.IndoorUnits
                                If indoor.Master Is Nothing Then Continue For
                                ' IndoorUnitCalcResult is looked up by indoor.Key. Units without a
                                ' model have no entry and are skipped. With no indoor units both
                                ' totals stay 0.
                                indoorSystemCapa_c += CDbl(calc.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kw(CoolHeatKeys.冷房))
                                indoorSystemCapa_h += CDbl(calc.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kw(CoolHeatKeys.暖房))
                            Next

                            ' Row 3 gets the 冷房 sum and row 4 the 暖房 sum, using the same pattern
                            ' as the other capacity columns.
                            _item.Data = indoorSystemCapa_c.ToString(ConvertFormat("#,##0.00"))
                            _item2.Data = indoorSystemCapa_h.ToString(ConvertFormat("#,##0.00"))
                    End Select

                    ' 相当長 is one range over both rows, so only _item is merged for it. Every other
                    ' column adds its two single-row ranges separately, which keeps the 冷房 and 暖房
                    ' cells apart.
                    Select Case i
                        Case DSystemInformationHeaderColumns.相当長
                            .MergedRanges.Add(_item)
                        Case Else
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)
                    End Select
                Next
            End If
        End With
    End Sub
End Class
End Namespace
