' Builds the two grids of the actual capacity dialog for a B-type tubing system: a one-row-pair
' summary of the system and a table with a row pair for each indoor unit. Both methods reset the
' grid size, switch to custom merging and lay out each entry as a cooling row (light cyan) over a
' heating row (light yellow), with white two-row cells for single-value columns. Passing Nothing
' draws an empty placeholder layout; otherwise the cells are filled from the TubingSystem and, for
' the unit table, from one CalculationActualCapacity result. Both methods work through the shared
' fields _item and _item2, call borderColor right after _item is set, and take label text from
' _root.TextManager.
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects

Namespace DialogObjects
Partial Friend Class actualCapacity_Dialog
    Inherits DialogBase

#Region "Bタイプシステムの実能力計算結果表を作成"

    ''' <summary>
    ''' Bタイプシステムの実能力計算結果表を作成
    ''' </summary>
    Private Sub SetBtypeTubingSystem(ByVal ts As TubingSystem)

        ' The summary grid has 5 columns and 3 fixed header rows, so the data sits in rows 3
        ' (cooling) and 4 (heating).
        With systemInformationC1FlexGrid '計算用フレックスグリッド

            '設定内容をすべてクリア
            .Cols.Count = 5
            .Rows.Count = 5
            ' Rows 0 to 2 are fixed, so row indices 3 and 4 below are the first two scrollable
            ' rows.
            .Rows.Fixed = 3

            ' With Custom merging, only ranges added to MergedRanges are merged. The empty layout
            ' adds none, so its cells stay unmerged even where a two-row range is styled.
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

            ' This is stored in both the empty and the filled case, before anything is drawn.
            _systemCount = systemComboBox.SelectedIndex

            If (ts Is Nothing) Then

                ' The loop runs over every column from 冷暖房 through 相当長 by enum value, so it
                ' assumes those members are contiguous and match grid column indices.
                For c As BSystemInformationHeaderColumns = BSystemInformationHeaderColumns.冷暖房 To BSystemInformationHeaderColumns.相当長

                    Select Case (c)
                        ' These two columns hold a separate value for cooling and for heating.
                        ' They are split into a cyan row-3 cell and a yellow row-4 cell, and the
                        ' yellow cell gets a light gray horizontal border.
                        Case BSystemInformationHeaderColumns.冷暖房, BSystemInformationHeaderColumns.室外温湿度条件
                            _item = .GetCellRange(3, c)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item.Data = ""
                            _item2 = .GetCellRange(4, c)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal '外枠を灰色にする
                            _item2.Data = ""

                        Case Else
                            ' Columns with a single value get one white range covering rows 3 and
                            ' 4. borderColor takes no argument and is called right after _item is
                            ' reassigned.
                            _item = .GetCellRange(3, c, 4, c)
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                            _item.Data = ""

                    End Select

                Next

            Else

                ' The filled layout repeats the colouring of the empty one. It also sets column
                ' data types and alignment, writes the values, and registers the merged ranges.
                For c As BSystemInformationHeaderColumns = BSystemInformationHeaderColumns.冷暖房 To BSystemInformationHeaderColumns.相当長

                    Select Case (c)
                        Case BSystemInformationHeaderColumns.冷暖房, BSystemInformationHeaderColumns.室外温湿度条件
                            ' These columns are forced to String because they receive composed
                            ' text such as labels and temperature/humidity strings.
                            .Cols(c).DataType = GetType(System.String)
                            .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            _item = .GetCellRange(3, c)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, c)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal '外枠を灰色にする
                        Case Else
                            _item = .GetCellRange(3, c, 4, c)
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                            ' Single-value columns are top-aligned, so the text sits at the top of
                            ' the merged two-row cell. The model-name column is left-aligned and
                            ' the rest are right-aligned.
                            If c = BSystemInformationHeaderColumns.相当長 Then
                                .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                            ElseIf c = BSystemInformationHeaderColumns.室外機 Then
                                .Cols(c).DataType = GetType(System.String)
                                .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                            Else
                                .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If

                    End Select

                    '見出し
                    Select Case c
                        Case BSystemInformationHeaderColumns.冷暖房
                            ' Offsets 11 and 12 of the Spread texts label the cooling and heating
                            ' rows. The unit table uses the same offsets through 11 + coolHeatKey.
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)  '冷房
                            _item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)  '暖房

                        ' The model name is written only when both a typical outdoor unit and its
                        ' master exist. Otherwise the cell gets no data.
                        Case BSystemInformationHeaderColumns.室外機
                            '室外機
                            'outdoorUnitが登録されていない可能性があれば、データ長をめぐって例外が発生する可能性
                            If Not ts.OutdoorUnits.Typical Is Nothing AndAlso Not ts.OutdoorUnits.Typical.Master Is Nothing Then
                                _item.Data = ts.OutdoorUnits.Typical.Master.ModelName
                            End If

                        ' Only the cooling entry of ts.Item is shown, formatted with the "0.00"
                        ' pattern and followed by the percent text.
                        Case BSystemInformationHeaderColumns.室内外能力比
                            '室内外能力比
                            _item.Data = ts.Item(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")) & _root.TextManager.GetText(TextResourceKeys.Percent)

                        Case BSystemInformationHeaderColumns.室外温湿度条件
                            '室外温湿度条件
                            '計算結果表に表示する見出し文字列の編集時に使用するcoolHeatKeyのイテレータ
                            Dim coolHeatKey As CoolHeatKeys
                            ' Each pass builds one "temperature, degree text, space, humidity,
                            ' percent" string. Cooling uses the Summer DB/RH values and heating
                            ' uses the Winter ones.
                            For coolHeatKey = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                '見出し文字列
                                Dim headerText As String

                                '室外温度
                                headerText = If(coolHeatKey = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                ' The trailing space separates the temperature from the humidity
                                ' in the same cell.
                                headerText = headerText & _root.TextManager.GetText(TextResourceKeys.度) & " "    '℃入れる
                                '相対湿度
                                headerText = headerText & If(coolHeatKey = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString() & _root.TextManager.GetText(TextResourceKeys.Percent)


                                ' The cooling string goes to the row-3 cell and the heating string
                                ' to the row-4 cell, matching the colours set above.
                                If coolHeatKey = CoolHeatKeys.冷房 Then
                                    _item.Data = headerText
                                Else
                                    _item2.Data = headerText
                                End If

                            Next
                        Case BSystemInformationHeaderColumns.相当長
                            ' Resource text 70314 is formatted with the system's
                            ' MeasureCoefficient, written to one decimal place.
                            _item.Data = _root.TextManager.GetFormattedText(70314, ts.MeasureCoefficient.ToString(ConvertFormat("0.0")))    '常用倍率
                    End Select

                    '配管類の入力セルは行をマージ
                    Select Case (c)
                        ' Each of these ranges is a single cell, so adding them keeps cooling and
                        ' heating in separate rows.
                        Case BSystemInformationHeaderColumns.冷暖房, BSystemInformationHeaderColumns.室外温湿度条件
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)
                        ' Here _item spans rows 3 to 4, so registering it merges the column into
                        ' one cell across both rows.
                        Case Else
                            .MergedRanges.Add(_item)
                    End Select

                Next

            End If

        End With

    End Sub

#End Region

#Region " Bタイプシステムの実能力計算結果表を作成 "
    ''' <summary>
    ''' Bタイプシステムの実能力計算結果表を作成
    ''' </summary>
    Private Sub SetBtypeActualCapacity(ByVal ts As TubingSystem)

        ' The unit table has 13 columns and 4 fixed header rows. Each indoor unit then takes two
        ' rows starting at row 4: cooling on the first row, heating on the second.
        With actualCapacityOfIndoorUnitC1FlexGrid '計算用フレックスグリッド

            '設定内容をすべてクリア
            .Cols.Count = 13
            ' With no system there is room for one placeholder pair in rows 4 and 5, which gives 6
            ' rows in total.
            If ts Is Nothing Then
                .Rows.Count = 6
            Else
                ' Two rows are reserved for every indoor unit in the collection. For example, 3
                ' units give 4 + 3 × 2 = 10 rows, so the units sit in rows 4-5, 6-7 and 8-9.
                .Rows.Count = 4 + ts.IndoorUnits.Count * 2
            End If
            .Rows.Fixed = 4

            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

            Dim cal As CalculationActualCapacity = Nothing
            ' The calculation runs once per call, and its per-unit results are then looked up by
            ' iu.Key inside the loops below.
            If ts IsNot Nothing Then cal = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
            If (ts Is Nothing) Then

                For c As BActualCapacityHeaderColumns = BActualCapacityHeaderColumns.番号_図番 To BActualCapacityHeaderColumns.実能力_kcal_h

                    Select Case (c)
                        ' These columns show one value per unit, so each gets one white range over
                        ' rows 4 and 5. All other columns get a cyan cooling cell and a yellow
                        ' heating cell.
                        Case BActualCapacityHeaderColumns.番号_図番, BActualCapacityHeaderColumns.室名_品番, BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差, BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長
                            _item = .GetCellRange(4, c, 5, c)
                            _item.Data = ""
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                        Case Else
                            _item = .GetCellRange(4, c)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item.Data = ""
                            _item2 = .GetCellRange(5, c)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal '外枠を灰色にする

                            _item2.Data = ""
                    End Select
                Next
            Else
                ' When ActualCapacityCancel is set, only the unit number, drawing number, room
                ' name, model name and cool/heat labels are written; every other cell is set to an
                ' empty string.
                If ts.OutdoorUnitDivision.ActualCapacityCancel Then
                    ' This is the first row of the current unit's pair. It starts just below the 4
                    ' fixed rows.
                    Dim iRowPerIndoorUnit As Integer = 4

                    For Each iu As IndoorUnit In ts.IndoorUnits
                        ' Units without a master are skipped before iRowPerIndoorUnit advances.
                        ' The next unit therefore takes their rows, and the rows reserved for
                        ' skipped units stay unfilled at the bottom of the grid.
                        If iu.Master Is Nothing Then Continue For
                        For c As BActualCapacityHeaderColumns = BActualCapacityHeaderColumns.番号_図番 To BActualCapacityHeaderColumns.実能力_kcal_h

                            Select Case (c)
                                Case BActualCapacityHeaderColumns.番号_図番, BActualCapacityHeaderColumns.冷暖房
                                    .Cols(c).DataType = GetType(System.String)
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                                Case BActualCapacityHeaderColumns.室名_品番
                                    .Cols(c).DataType = GetType(System.String)
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                                Case Else
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                            End Select

                            Select Case c
                                Case BActualCapacityHeaderColumns.番号_図番, BActualCapacityHeaderColumns.室名_品番, BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差, BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長, BActualCapacityHeaderColumns.電気ヒータ
                                    ' Single-value columns, including 電気ヒータ here, become one white
                                    ' cell spanning the unit's two rows. That cell is added to
                                    ' MergedRanges at the end of this case.
                                    _item = .GetCellRange(iRowPerIndoorUnit, c, iRowPerIndoorUnit + 1, c)
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                                    Select Case c
                                        Case BActualCapacityHeaderColumns.番号_図番
                                            ' In VB, + binds tighter than &, so IndexOf + 1 is
                                            ' computed before joining. An IndexOf of 0 gives "(1)"
                                            ' followed by a line break and the drawing number.
                                            _item.Data = "(" & iu.IndexOf + 1 & ")" & vbNewLine & iu.DrawingNumber
                                        Case BActualCapacityHeaderColumns.室名_品番
                                            _item.Data = iu.RoomName & vbNewLine & iu.Master.ModelName
                                        Case Else
                                            _item.Data = ""
                                    End Select

                                    .MergedRanges.Add(_item)
                                Case Else
                                    Dim coolHeatKey As CoolHeatKeys
                                    For coolHeatKey = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                                        ' The row is the pair's first row plus the numeric value
                                        ' of coolHeatKey. The cooling and heating cells land in
                                        ' the two rows of the pair only while 冷房 and 暖房 are 0 and
                                        ' 1.
                                        _item = .GetCellRange(iRowPerIndoorUnit + coolHeatKey, c)
                                        If coolHeatKey = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        borderColor()
                                        Select Case c
                                            Case BActualCapacityHeaderColumns.冷暖房
                                                ' The label text comes from offset 11 + coolHeatKey,
                                                ' which is the same cooling/heating text used in the
                                                ' summary grid.
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + coolHeatKey)
                                                _item = .GetCellRange(iRowPerIndoorUnit + coolHeatKey, c)
                                            Case Else
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = ""
                                        End Select

                                    Next

                            End Select
                        Next
                        ' Moving down two rows puts the next shown unit directly under this one,
                        ' for example from row 4 to row 6.
                        iRowPerIndoorUnit += 2
                    Next
                Else
                    ' This branch uses the same row layout as the cancel branch, but fills the
                    ' value columns from cal.
                    Dim iRowPerIndoorUnit As Integer = 4

                    For Each iu As IndoorUnit In ts.IndoorUnits
                        If iu.Master Is Nothing Then Continue For
                        For c As BActualCapacityHeaderColumns = BActualCapacityHeaderColumns.番号_図番 To BActualCapacityHeaderColumns.実能力_kcal_h

                            Select Case (c)
                                ' The column types and alignments are set again for every unit and
                                ' every column. The values are the same each time, so only the
                                ' last write matters.
                                Case BActualCapacityHeaderColumns.番号_図番, BActualCapacityHeaderColumns.冷暖房, BActualCapacityHeaderColumns.室内温湿度条件
                                    .Cols(c).DataType = GetType(System.String)
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                                Case BActualCapacityHeaderColumns.温度条件による能力補正係数, BActualCapacityHeaderColumns.配管相当長による能力補正係数_補正係数
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                                Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差, BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                                Case BActualCapacityHeaderColumns.室名_品番
                                    .Cols(c).DataType = GetType(System.String)
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                                Case Else
                                    .Cols(c).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                            End Select

                            Select Case c
                                Case BActualCapacityHeaderColumns.番号_図番, BActualCapacityHeaderColumns.室名_品番, BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差, BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長, BActualCapacityHeaderColumns.電気ヒータ
                                    _item = .GetCellRange(iRowPerIndoorUnit, c, iRowPerIndoorUnit + 1, c)
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                                    Select Case c
                                        Case BActualCapacityHeaderColumns.番号_図番
                                            _item.Data = "(" & iu.IndexOf + 1 & ")" & vbNewLine & iu.DrawingNumber
                                        Case BActualCapacityHeaderColumns.室名_品番
                                            _item.Data = iu.RoomName & vbNewLine & iu.Master.ModelName
                                        Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差
                                            ' The elevation comes from this unit's calculation
                                            ' result and is written with the "0.0" pattern.
                                            _item.Data = cal.IndoorUnitCalcResult(iu.Key).Elevation.ToString(ConvertFormat("0.0"))
                                        Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長
                                            ' The 相当長 column shows the result's value indexed by
                                            ' 冷房 only. It appears once in the merged two-row cell.
                                            _item.Data = cal.IndoorUnitCalcResult(iu.Key)(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                        Case BActualCapacityHeaderColumns.電気ヒータ
                                            ' A heater capacity of zero or less writes nothing, so
                                            ' the cell shows no value for units without a heater.
                                            If iu.Master.HeaterCapacity > 0D Then _item.Data = iu.Master.HeaterCapacity.ToString(ConvertFormat("0.00"))
                                    End Select

                                    .MergedRanges.Add(_item)
                                Case Else
                                    Dim coolHeatKey As CoolHeatKeys
                                    ' Each value column gets one cell per mode. Every result
                                    ' property is indexed by the same coolHeatKey, so the cooling
                                    ' and heating figures land on their matching coloured rows.
                                    For coolHeatKey = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                                        _item = .GetCellRange(iRowPerIndoorUnit + coolHeatKey, c)
                                        If coolHeatKey = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        borderColor()
                                        Select Case c
                                            Case BActualCapacityHeaderColumns.冷暖房
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + coolHeatKey)
                                                _item = .GetCellRange(iRowPerIndoorUnit + coolHeatKey, c)
                                            Case BActualCapacityHeaderColumns.定格能力
                                                ' The rated capacity uses the "#,##0.0" pattern,
                                                ' which groups thousands, as does the kcal/h column
                                                ' further down.
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = cal.IndoorUnitCalcResult(iu.Key).RatedCapacity(coolHeatKey).ToString(ConvertFormat("#,##0.0"))
                                            Case BActualCapacityHeaderColumns.室内ユニットの補正能力
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = cal.IndoorUnitCalcResult(iu.Key).EstimationCapa_kw(coolHeatKey).ToString(ConvertFormat("0.00"))
                                            Case BActualCapacityHeaderColumns.室内温湿度条件
                                                Dim estimationCapa_text As String
                                                ' This is the indoor-unit counterpart of the outdoor
                                                ' condition string. Here the humidity is formatted
                                                ' with "0", while the summary grid uses plain
                                                ' ToString.
                                                estimationCapa_text = If(coolHeatKey = CoolHeatKeys.冷房, iu.Temperature.DB.Summer, iu.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                                estimationCapa_text = estimationCapa_text & _root.TextManager.GetText(TextResourceKeys.度) & " "
                                                estimationCapa_text = estimationCapa_text & If(coolHeatKey = CoolHeatKeys.冷房, iu.Temperature.RH.Summer, iu.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = estimationCapa_text
                                            Case BActualCapacityHeaderColumns.温度条件による能力補正係数
                                                ' The temperature and length correction factors are
                                                ' both written with one decimal place, in separate
                                                ' columns.
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = cal.IndoorUnitCalcResult(iu.Key).CapaEstimationByTemp(coolHeatKey).ToString(ConvertFormat("0.0"))
                                            Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_補正係数
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = cal.IndoorUnitCalcResult(iu.Key).CapaEstimationByLength(coolHeatKey).ToString(ConvertFormat("0.0"))
                                            Case BActualCapacityHeaderColumns.実能力_kW
                                                ' The actual capacity appears twice per mode: kW
                                                ' with "0.00" here, and kcal/h with "#,##0.0" below.
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = cal.IndoorUnitCalcResult(iu.Key).ActualCapacity_kw(coolHeatKey).ToString(ConvertFormat("0.00"))
                                            Case BActualCapacityHeaderColumns.実能力_kcal_h
                                                .Item(iRowPerIndoorUnit + coolHeatKey, c) = cal.IndoorUnitCalcResult(iu.Key).ActualCapacity_kcal(coolHeatKey).ToString(ConvertFormat("#,##0.0"))
                                        End Select

                                    Next
                            End Select
                        Next
                        iRowPerIndoorUnit += 2
                    Next
                End If


            End If

        End With
        ' Redraw is turned on only after every cell, style and merge has been set, so the grid
        ' repaints once with the finished table.
        actualCapacityOfIndoorUnitC1FlexGrid.Redraw = True

    End Sub

#End Region

End Class
End Namespace
