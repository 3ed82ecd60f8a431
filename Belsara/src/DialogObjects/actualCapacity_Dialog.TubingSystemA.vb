' Fills the two data rows of the system information grid on the actual-capacity dialog for a
' type-A tubing system. It uses one of three layouts. With no system, it draws empty styled cells.
' When the outdoor division's ActualCapacityCancel flag is set, it shows row labels and unit-only
' temperature text. Otherwise it writes cooling figures in row 3 and heating figures in row 4,
' taken from the TubingSystem and the CalculationActualCapacity results. Cell ranges pass through
' the shared fields _item and _item2, and in the filled layouts each range is added to
' MergedRanges; water-source systems also get water temperature, flow and antifreeze columns.
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
Partial Class actualCapacity_Dialog
    Inherits DialogBase

#Region "内部変数"
    '選択システム数
#End Region


#Region "システム表領域の組み立て　Atype"
    ''' <summary>システム表領域の組み立て　Atype</summary>
    ''' <param name="ts">TubingSystemオブジェクト</param>
    ''' <param name="calc">CalculationActualCapacityオブジェクト</param>
    Private Sub SetAtypeTubingSystem(ByVal ts As DocumentObjects.TubingSystem, ByVal calc As DocumentObjects.CalculationActualCapacity)
        ' Decided before the grid is touched: true only when ts, its OutdoorUnitDivision and the
        ' WaterHeatSource flag are all present, so the extra water columns at the end are skipped
        ' for a missing system.
        Dim haveThroughOutdoorUnit As Boolean = False
        'スルーユニット有り
        If Not ts Is Nothing AndAlso Not ts.OutdoorUnitDivision Is Nothing AndAlso ts.OutdoorUnitDivision.WaterHeatSource = True Then
            haveThroughOutdoorUnit = True
        End If
        With systemInformationC1FlexGrid
            ' Three fixed header rows plus two data rows; in every branch below row 3 carries the
            ' cooling figures and row 4 the heating figures.
            .Rows.Count = 5
            .Rows.Fixed = 3
            ' With Custom merging the grid joins only ranges added to MergedRanges, which is why
            ' the filled branches register each range explicitly.
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            ' Header cells are centred; the selected combo box index is then kept in _systemCount
            ' before any branch runs.
            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            'システムNoの選択状況
            _systemCount = systemComboBox.SelectedIndex
            '2.実能力計算実行の場合
            If ts Is Nothing Then
                ' With no tubing system every column from 冷暖房 up to column 6 is cleared and styled
                ' only, and nothing is added to MergedRanges here.
                For i As ASystemInformationHeaderColumns = ASystemInformationHeaderColumns.冷暖房 To CType(6, ASystemInformationHeaderColumns)
                    '※内部、外部能力比と相当長は2行マージン
                    Select Case i
                        Case ASystemInformationHeaderColumns.室内外能力比, ASystemInformationHeaderColumns.相当長
                            ' The capacity-ratio and equivalent-length columns use one range
                            ' spanning rows 3 to 4, so a single white cell holds a value shared by
                            ' cooling and heating.
                            _item = .GetCellRange(3, i, 4, i)
                            _item.Data = ""
                            '背景色
                            _item.StyleNew.BackColor = Color.White

                            ' borderColor takes no arguments and is called just after _item is
                            ' reassigned, so it has to stay after the GetCellRange call in each
                            ' case.
                            borderColor()
                        Case Else
                            ' Other columns split into a light cyan cooling cell and a light
                            ' yellow heating cell, the heating cell bordered in light gray on all
                            ' sides.
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item.Data = ""
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.All
                            _item2.Data = ""
                    End Select
                Next
                '3.実能力計算結果確認
            ElseIf ts.OutdoorUnitDivision.ActualCapacityCancel Then
                '室内外能力比、外気処理室内機能力比が無い場合

                For i As ASystemInformationHeaderColumns = ASystemInformationHeaderColumns.冷暖房 To CType(6, ASystemInformationHeaderColumns)
                    ' Cancelled calculation: the columns are styled as in the normal result
                    ' layout, but only the row labels and the placeholder unit text are written.
                    Select Case i
                        Case ASystemInformationHeaderColumns.室内外能力比, ASystemInformationHeaderColumns.相当長
                            _item = .GetCellRange(3, i, 4, i)
                            _item.StyleNew.BackColor = Color.White
                        Case Else
                            .Cols(i).DataType = GetType(String)
                            .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.All
                    End Select

                    Select Case i
                        '冷暖房
                        Case ASystemInformationHeaderColumns.冷暖房
                            ' Row labels come from this screen's text resources, offset 11 for the
                            ' cooling row and 12 for the heating row.
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)
                            _item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)
                        Case ASystemInformationHeaderColumns.室外温湿度条件

                            ' Cooling and heating get the same text, _item taking the cooling pass
                            ' and _item2 the heating pass.
                            For j As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                ' Only the degree and percent unit texts are shown, padded with
                                ' spaces and without any numbers.
                                Dim text As String = "         " & _root.TextManager.GetText(TextResourceKeys.度) & "         " & _root.TextManager.GetText(TextResourceKeys.Percent)

                                If j = CoolHeatKeys.冷房 Then
                                    _item.Data = text
                                Else
                                    _item2.Data = text
                                End If
                            Next
                    End Select

                    ' Ranges are registered after their data is set; merged columns add one
                    ' two-row range, the others add the cooling and heating cells separately.
                    Select Case i
                        Case ASystemInformationHeaderColumns.室内外能力比, ASystemInformationHeaderColumns.相当長
                            .MergedRanges.Add(_item)
                        Case Else
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)
                    End Select
                Next
            Else
                ' Normal result display, with values read from ts and from the calculation results
                ' in calc.
                For i As ASystemInformationHeaderColumns = ASystemInformationHeaderColumns.冷暖房 To CType(6, ASystemInformationHeaderColumns)
                    Select Case i
                        ' These five columns hold separate cooling and heating values; the label
                        ' and outdoor-condition columns are centred, the numeric totals
                        ' right-aligned.
                        Case ASystemInformationHeaderColumns.冷暖房, ASystemInformationHeaderColumns.室外温湿度条件, ASystemInformationHeaderColumns.室内機補正能力合計, ASystemInformationHeaderColumns.室外機補正能力合計, ASystemInformationHeaderColumns.室内外機補正能力比
                            .Cols(i).DataType = GetType(String)
                            If i = ASystemInformationHeaderColumns.室外温湿度条件 Or i = ASystemInformationHeaderColumns.冷暖房 Then
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            Else
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.All
                        Case Else
                            ' All remaining columns, including 室内外能力比 and 相当長, use one white range
                            ' over both rows; 相当長 is centred at the top, the rest right-aligned as
                            ' text.
                            _item = .GetCellRange(3, i, 4, i)
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                            If i = ASystemInformationHeaderColumns.相当長 Then
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                            Else
                                .Cols(i).DataType = GetType(String)
                                .Cols(i).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If
                    End Select

                    '室内機補正能力合計
                    Dim indoorCool As Double = 0
                    ' Indoor totals add each indoor unit's estimated cooling and heating capacity
                    ' from calc, looked up by the unit's Key; units whose Master is Nothing are
                    ' left out. These totals are worked out on every column pass but written only
                    ' by the three capacity columns.
                    Dim indoorHeat As Double = 0
                    For Each indoor As DocumentObjects.IndoorUnit In ts.IndoorUnits
                        If indoor.Master Is Nothing Then Continue For
                        indoorCool += Convert.ToDouble(calc.IndoorUnitCalcResult(indoor.Key).EstimationCapa_kw(CoolHeatKeys.冷房))
                        indoorHeat += Convert.ToDouble(calc.IndoorUnitCalcResult(indoor.Key).EstimationCapa_kw(CoolHeatKeys.暖房))
                    Next
                    '室外機補正能力合計
                    Dim outdoorCool As Double = 0
                    Dim outdoorHeat As Double = 0
                    ' Outdoor totals come from the combined outdoor result, not from individual
                    ' units.
                    outdoorCool += Convert.ToDouble(calc.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.冷房))
                    outdoorHeat += Convert.ToDouble(calc.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.暖房))
                    '室内外機補正能力比
                    Dim ratioCool As Double = 0
                    Dim ratioHeat As Double = 0
                    ' The ratio is indoor over outdoor as a percentage and stays 0 when the
                    ' outdoor total is zero or negative, avoiding a division by zero; e.g. indoor
                    ' 22.4 and outdoor 28.0 give 80.00.
                    If outdoorCool > 0 Then
                        ratioCool = indoorCool / outdoorCool * 100
                    End If
                    If outdoorHeat > 0 Then
                        ratioHeat = indoorHeat / outdoorHeat * 100
                    End If

                    Select Case i
                        '冷暖房
                        Case ASystemInformationHeaderColumns.冷暖房
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)
                            _item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)
                        Case ASystemInformationHeaderColumns.室内外能力比
                            ' Only the cooling entry of the system's indexed ratio is shown, at
                            ' two decimals, in the merged cell.
                            _item.Data = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00"))
                        Case ASystemInformationHeaderColumns.室外温湿度条件
                            For j As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                ' The summer dry-bulb value is used for cooling and the winter one
                                ' for heating, at one decimal, followed by degree text, a space,
                                ' the relative humidity and percent; e.g. 35 and 40 become "35.0",
                                ' degree, " 40", percent.
                                Dim text As String = If(j = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                text = text & _root.TextManager.GetText(TextResourceKeys.度) & " "
                                text &= If(j = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString()
                                text &= _root.TextManager.GetText(TextResourceKeys.Percent)

                                If j = CoolHeatKeys.冷房 Then
                                    _item.Data = text
                                Else
                                    _item2.Data = text
                                End If
                            Next
                        Case ASystemInformationHeaderColumns.相当長
                            ' The measure coefficient is inserted at one decimal into a formatted
                            ' resource text.
                            _item.Data = _root.TextManager.GetFormattedText(70314, New String() {ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))})
                        Case ASystemInformationHeaderColumns.室内機補正能力合計
                            ' Totals use thousands separators and two decimals, so 1234.5 is shown
                            ' as "1,234.50".
                            _item.Data = indoorCool.ToString(ConvertFormat("#,##0.00"))
                            _item2.Data = indoorHeat.ToString(ConvertFormat("#,##0.00"))
                        Case ASystemInformationHeaderColumns.室外機補正能力合計
                            _item.Data = outdoorCool.ToString(ConvertFormat("#,##0.00"))
                            _item2.Data = outdoorHeat.ToString(ConvertFormat("#,##0.00"))
                        Case ASystemInformationHeaderColumns.室内外機補正能力比
                            _item.Data = ratioCool.ToString(ConvertFormat("0.00"))
                            _item2.Data = ratioHeat.ToString(ConvertFormat("0.00"))
                    End Select

                    Select Case i
                        Case ASystemInformationHeaderColumns.室内外能力比, ASystemInformationHeaderColumns.相当長
                            .MergedRanges.Add(_item)
                        Case Else
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)
                    End Select
                Next

                'スルーユニット有り
                If haveThroughOutdoorUnit Then
                    ' Water-source systems add columns 7 to 9 after the type-A columns, with y 1,
                    ' 2 and 3 mapping to columns 7, 8 and 9.
                    For y As Integer = 1 To 3
                        Dim col As Integer = 6 + y
                        If y = 1 Then
                            .Cols(col).DataType = GetType(String)
                            If y = 2 Or y = 0 Then
                                .Cols(col).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                            Else
                                .Cols(col).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If
                            ' Column 7 puts the summer water temperature in the cooling row and
                            ' the winter one in the heating row.
                            _item = .GetCellRange(3, col)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, col)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.All
                            _item.Data = ts.WaterTemp.Summer.ToString()
                            _item2.Data = ts.WaterTemp.Winter.ToString()
                        Else
                            ' Columns 8 and 9 are single white ranges over both rows; column 8 is
                            ' centred at the top and column 9 right-aligned as text.
                            _item = .GetCellRange(3, col, 4, col)
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                            If col = 8 Then
                                .Cols(col).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                            Else
                                .Cols(col).DataType = GetType(String)
                                .Cols(col).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
                            End If
                            Select Case y
                                Case 2
                                    Dim waterFlow As String = ""
                                    ' Each outdoor unit's flow is joined in collection order, with
                                    ' "/" added only before the second and later values; e.g.
                                    ' flows 5 and 6 give "5/6", and with no units the cell is left
                                    ' empty.
                                    For Each outdoor As DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                                        If waterFlow.Length > 0 Then
                                            waterFlow &= "/"
                                        End If
                                        waterFlow &= outdoor.WaterFlow.ToString()
                                    Next
                                    _item.Data = waterFlow
                                Case 3
                                    _item.Data = ts.AntiFreezeSolution.ToString()
                            End Select
                            ' Only the ranges of columns 8 and 9 are registered here; the two
                            ' cells of column 7 are not added to MergedRanges.
                            .MergedRanges.Add(_item)
                        End If
                    Next
                End If
            End If
        End With
    End Sub
#End Region
End Class
End Namespace
