' Builds the B-type header of the actual-capacity screen and fills the outdoor-unit block of its
' calculation table, working on two C1FlexGrid controls. SetBtypeHeader clears and rebuilds the
' fixed header rows of the system-information grid and the actual-capacity grid, then raises
' _headerInitialized. SetAtype_OutdoorUnit writes one outdoor unit into the actual-capacity grid
' as a pair of rows starting at the given row, one row per cooling/heating mode. Both methods
' reuse the shared cell-range fields _item and _item2: each range is assigned, styled or filled,
' and added to MergedRanges where merging is wanted, before the next range overwrites the field.
' Captions come from _root.TextManager resources, and the header code turns "|" in a resource
' string into a line break.
Option Strict On
Option Explicit On

Imports SD = Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Imports C1.Win.C1FlexGrid


Namespace DialogObjects
Partial Friend Class actualCapacity_Dialog
    Inherits DialogBase


    ' 実能力計算表　ヘッダー部初期化済フラグ


    Private Sub SetAtype_OutdoorUnit(ByVal calc As SD.CalculationActualCapacity, _
                                     ByVal ts As SD.TubingSystem, _
                                     ByVal ou As SD.OutdoorUnit, _
                                     ByVal row As Integer, ByVal outputResult As Boolean)

        ' Ａ型室内機・室内外総合能力用
        Const MAX_COLUMN_A As Integer = 16


        ' Every cell this method touches lives in actualCapacityOfIndoorUnitC1FlexGrid, and the
        ' outdoor unit occupies rows row and row+1. Values that depend on calculation output are
        ' written only when outputResult is True. Drawing number, model name, mode labels, rated
        ' capacity and corrected capacity are written regardless.
        With Me.actualCapacityOfIndoorUnitC1FlexGrid

            ' 室内機の補正能力にて室内外能力比を使用していない場合、
            ' 定格能力には室内外総合能力を使用
            Dim isCalc As Boolean = calc.OutdoorUnitCalcResults.ContainsKey(ou.Key)

            ' Walks the 17 column positions 0 to 16 and casts each to
            ' AActualCapacityHeaderColumns, so the enum is expected to cover those values. Three
            ' Select blocks run per column: data type and alignment, an alignment override, then
            ' cell content.
            For columnIndex As Integer = 0 To MAX_COLUMN_A

                Select Case CType(columnIndex, AActualCapacityHeaderColumns)
                    Case AActualCapacityHeaderColumns.番号_図番, _
                         AActualCapacityHeaderColumns.室名_品番, _
                         AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, _
                         AActualCapacityHeaderColumns.配管相当長による能力補正_相当長

                        .Cols(CInt(columnIndex)).DataType = GetType(String)
                        .Cols(CInt(columnIndex)).TextAlign = TextAlignEnum.LeftCenter

                    Case _
                        AActualCapacityHeaderColumns.補正能力_kW, _
                        AActualCapacityHeaderColumns.補正能力_kcal_h

                        .Cols(CInt(columnIndex)).TextAlign = TextAlignEnum.RightCenter

                End Select

                ' This second pass runs after the first and wins where both set alignment, so
                ' 番号_図番 ends CenterCenter rather than LeftCenter and the two piping-length columns
                ' end RightCenter. Only columns named nowhere in this block fall to the Case Else
                ' right alignment, such as 着霜除霜による能力補正係数, 配管相当長による能力補正_補正係数 or 電気ヒータ.
                Select Case CType(columnIndex, AActualCapacityHeaderColumns)
                    Case AActualCapacityHeaderColumns.番号_図番
                        .Cols(CInt(columnIndex)).TextAlign = TextAlignEnum.CenterCenter

                    Case AActualCapacityHeaderColumns.室名_品番
                        .Cols(CInt(columnIndex)).DataType = GetType(String)
                        .Cols(CInt(columnIndex)).TextAlign = TextAlignEnum.LeftCenter

                    ' These empty cases keep the mode column and the coefficient and air-condition
                    ' columns out of Case Else, so they keep the grid's existing alignment.
                    Case AActualCapacityHeaderColumns.冷暖房, _
                         AActualCapacityHeaderColumns.機種による能力補正係数, _
                         AActualCapacityHeaderColumns.空気条件による能力補正_空気条件, _
                         AActualCapacityHeaderColumns.空気条件による能力補正_補正係数

                    Case AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, _
                         AActualCapacityHeaderColumns.配管相当長による能力補正_相当長

                        .Cols(CInt(columnIndex)).TextAlign = TextAlignEnum.RightCenter

                    ' The capacity columns are excluded from Case Else as well; the two
                    ' corrected-capacity columns were already right-aligned by the first pass.
                    Case AActualCapacityHeaderColumns.定格能力, _
                         AActualCapacityHeaderColumns.補正能力_kW, _
                         AActualCapacityHeaderColumns.補正能力_kcal_h, _
                         AActualCapacityHeaderColumns.実能力_kW, _
                         AActualCapacityHeaderColumns.実能力_kcal_h


                    Case Else
                        .Cols(CInt(columnIndex)).TextAlign = TextAlignEnum.RightCenter

                End Select

                Select Case CType(columnIndex, AActualCapacityHeaderColumns)
                    ' Values that are the same for cooling and heating are shown once. A single
                    ' white range spans both rows of the unit, is filled, and is then added to
                    ' MergedRanges so it displays as one cell.
                    Case AActualCapacityHeaderColumns.番号_図番, _
                         AActualCapacityHeaderColumns.室名_品番, _
                         AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, _
                         AActualCapacityHeaderColumns.配管相当長による能力補正_相当長

                        ' マージ
                        _item = .GetCellRange(row, columnIndex, row + 1, columnIndex)
                        _item.StyleNew.BackColor = Color.White
                        borderColor()
                        Select Case CType(columnIndex, AActualCapacityHeaderColumns)
                            Case AActualCapacityHeaderColumns.番号_図番
                                ' 図番号表示
                                _item.Data = ou.DrawingNumber
                            Case AActualCapacityHeaderColumns.室名_品番
                                ' 品番表示
                                _item.Data = ou.Master.ModelName

                            Case AActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                                ' 高低差表示

                                If outputResult Then
                                    ' Elevation and equivalent length come from the system-wide
                                    ' result rather than from this outdoor unit, and stay blank
                                    ' when outputResult is False.
                                    _item.Data = calc.SystemCalcResult.Elevation.ToString(ConvertFormat("0.0"))
                                End If
                            Case AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                ' 相当長表示
                                If outputResult Then
                                    ' The equivalent length is always read with the cooling key,
                                    ' because this one merged cell serves both mode rows.
                                    _item.Data = calc.SystemCalcResult.EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                End If
                        End Select
                        .MergedRanges.Add(_item)

                    Case Else
                        ' Every other column gets one cell per CoolHeatKeys value, placed at row
                        ' plus the enum's integer value, so each mode writes its own row. Cooling
                        ' cells are light cyan and all other modes light yellow.
                        For Each chKey As CoolHeatKeys In [Enum].GetValues(GetType(CoolHeatKeys))
                            _item = .GetCellRange(row + CInt(chKey), columnIndex)

                            ' 背景色
                            If chKey = CoolHeatKeys.冷房 Then
                                _item.StyleNew.BackColor = Color.LightCyan
                            Else
                                _item.StyleNew.BackColor = Color.LightYellow
                            End If
                            borderColor()
                            Select Case CType(columnIndex, AActualCapacityHeaderColumns)
                                ' The label is picked by resource index 11 plus the mode's integer
                                ' value, so the labels follow the CoolHeatKeys order.
                                Case AActualCapacityHeaderColumns.冷暖房
                                    ' 冷暖房
                                    .Item(row + CInt(chKey), columnIndex) = _
                                        _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + CInt(chKey))

                                Case AActualCapacityHeaderColumns.定格能力
                                    ' 定格能力

                                    ' 根拠：メール　2010年 5月16日（日）13:39
                                    ' V5.0　実能力計算書ヒアリング１　No.4　定格能力KQ（eq21)
                                    If isCalc Then
                                        ' isCalc picks the source. When the calculation holds a
                                        ' result keyed by this unit's Key, that unit's own rated
                                        ' capacity is shown; otherwise the total outdoor result is
                                        ' used. The same choice drives both corrected-capacity
                                        ' columns below.
                                        .Item(row + CInt(chKey), columnIndex) = calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(chKey).ToString(ConvertFormat("#,##0.0"))

                                    Else
                                        .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.RatedCapacity(chKey).ToString(ConvertFormat("#,##0.0"))

                                    End If

                                Case AActualCapacityHeaderColumns.機種による能力補正係数

                                    ' 能力計算DLLの場合は参照表は存在しない為、出力を行わない
                                    If (outputResult And ts.OutdoorUnitDivision.CalcPatternKey <> CalcPatternKeys.能力計算DLL) Then
                                        ' 機種による能力補正係数
                                        .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult(chKey).ToString(ConvertFormat("0.00"))
                                    End If

                                ' The cell text joins, in order: the dry-bulb temperature (Summer
                                ' for cooling, Winter for any other mode), the degree text, a
                                ' space, the relative humidity for the same season, and the
                                ' percent text.
                                Case AActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                    If outputResult Then
                                        ' 空気条件による能力補正 / 空気条件

                                        Dim conditions As String = If(chKey = CoolHeatKeys.冷房, _
                                                               ts.Temperature.DB.Summer, _
                                                               ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                        conditions = conditions & _root.TextManager.GetText(TextResourceKeys.度) & " "

                                        ' 湿度取得（18:50 2009/12/21 指摘対応）
                                        conditions = conditions & If(chKey = CoolHeatKeys.冷房, _
                                                       ts.Temperature.RH.Summer, _
                                                       ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                        ' 17:37 2009/12/25 指摘対応
                                        conditions = conditions & _root.TextManager.GetText(TextResourceKeys.Percent)

                                        .Item(row + CInt(chKey), columnIndex) = conditions
                                    End If

                                Case AActualCapacityHeaderColumns.空気条件による能力補正_補正係数
                                    If outputResult Then
                                        ' 空気条件による能力補正 / 補正係数
                                        .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.CapaEstimationByTemp(chKey).ToString(ConvertFormat("0.00"))
                                    End If

                                Case AActualCapacityHeaderColumns.配管相当長による能力補正_補正係数
                                    If outputResult Then
                                        ' 配管相当長による能力補正 / 補正係数
                                        .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.CapaEstimationByLength(chKey).ToString(ConvertFormat("0.00"))
                                    End If

                                ' The heating row shows the frost/defrost coefficient whenever
                                ' results are output. The cooling row gets one only for the two
                                ' PAC_B water-source multi groups; for all other groups that cell
                                ' stays empty.
                                Case AActualCapacityHeaderColumns.着霜除霜による能力補正係数
                                    If outputResult Then
                                        ' 着霜除霜による能力補正係数
                                        If (ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ Or _
                                            ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ) AndAlso _
                                           chKey = CoolHeatKeys.冷房 Then
                                            .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00"))
                                        End If
                                        If chKey = CoolHeatKeys.暖房 Then
                                            .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.暖房).ToString(ConvertFormat("0.00"))
                                        End If
                                    End If

                                Case AActualCapacityHeaderColumns.補正能力_kW
                                    ' 補正能力
                                    ' 根拠：メール　2010年 5月16日（日）13:39
                                    ' V5.0　実能力計算書ヒアリング１　No.4　定格能力KQ（eq21)
                                    If isCalc Then
                                        ' Corrected capacity is shown in kW with two decimals here
                                        ' and in kcal/h with no decimals below, both from the same
                                        ' per-unit or total source chosen by isCalc.
                                        .Item(row + CInt(chKey), columnIndex) = calc.OutdoorUnitCalcResult(ou.Key).EstimationCapa_kw(chKey).ToString(ConvertFormat("#,##0.00"))

                                    Else
                                        .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.EstimationCapa_kw(chKey).ToString(ConvertFormat("#,##0.00"))

                                    End If

                                Case AActualCapacityHeaderColumns.補正能力_kcal_h
                                    ' 補正能力
                                    ' 根拠：メール　2010年 5月16日（日）13:39
                                    ' V5.0　実能力計算書ヒアリング１　No.4　定格能力KQ（eq21)
                                    If isCalc Then
                                        .Item(row + CInt(chKey), columnIndex) = calc.OutdoorUnitCalcResult(ou.Key).EstimationCapa_kcal(chKey).ToString(ConvertFormat("#,##0"))

                                    Else
                                        .Item(row + CInt(chKey), columnIndex) = calc.TotalOutdoorUnitResult.EstimationCapa_kcal(chKey).ToString(ConvertFormat("#,##0"))

                                    End If


                                ' These four columns receive only their background colour and the
                                ' borderColor call; no value is written into them here.
                                Case AActualCapacityHeaderColumns.室内外補正能力比による補正係数

                                Case AActualCapacityHeaderColumns.実能力_kW

                                Case AActualCapacityHeaderColumns.実能力_kcal_h

                                Case AActualCapacityHeaderColumns.電気ヒータ

                            End Select

                        Next

                End Select

            Next

        End With

    End Sub


    ''' <summary>
    ''' Rebuilds both grids' fixed header area for the B-type layout. Each grid starts with
    ''' Clear(ClearFlags.All), which discards content, styles and merges already present, so this
    ''' must run before the grids are filled with rows.
    ''' </summary>
    Private Sub SetBtypeHeader(ByVal ts As SD.TubingSystem)

        Const resID As TextResourceKeys = TextResourceKeys.実能力計算結果確認
        ' resID and resIDOffset select the resource table used by most captions below; the number
        ' passed with them picks the entry.
        Const resIDOffset As TestResourceOffsetKeys = TestResourceOffsetKeys.Spread


        Const MAX_COLUMN_B As Integer = 12

        ' ----- 室内機情報ヘッダー設定 --- Start -----
        With systemInformationC1FlexGrid

            ' 初期化
            .Clear(ClearFlags.All)
            ' The system-information grid gets five columns and three fixed header rows. The loop
            ' below runs over BSystemInformationHeaderColumns from 冷暖房 to 相当長, so that range must
            ' stay within these five columns.
            .Cols.Count = 5

            .Rows.Fixed = 3

            ' With Custom merging, only ranges added to MergedRanges merge; clearing the list
            ' drops merges left from any earlier layout.
            .AllowMerging = AllowMergingEnum.Custom
            .MergedRanges.Clear()

            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

            ' Each caption fills one column across all three fixed rows, 0 to 2, and is merged
            ' into one cell.
            For columnIndex As Integer = BSystemInformationHeaderColumns.冷暖房 To BSystemInformationHeaderColumns.相当長
                ' 項目名
                _item = .GetCellRange(0, CInt(columnIndex), 2, CInt(columnIndex))

                Select Case CType(columnIndex, BSystemInformationHeaderColumns)
                    ' 項目説明
                    Case BSystemInformationHeaderColumns.冷暖房
                        ' The mode column has an empty caption.
                        _item.Data = ""

                        .Cols(columnIndex).Width = 51

                    Case BSystemInformationHeaderColumns.室外機
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 20)
                        .Cols(columnIndex).Width = 129

                    Case BSystemInformationHeaderColumns.室内外能力比
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 35).Replace("|", vbCrLf)
                        .Cols(columnIndex).Width = 86

                    Case BSystemInformationHeaderColumns.室外温湿度条件
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 36).Replace("|", vbCrLf)
                        .Cols(columnIndex).Width = 75

                    Case BSystemInformationHeaderColumns.相当長
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 24)
                        .Cols(columnIndex).Width = 104

                End Select

                .MergedRanges.Add(_item)

            Next

        End With
        ' ----- 室内機情報ヘッダー設定 --- End -----


        ' ----- 実能力計算表ヘッダー設定 --- Start -----
        With actualCapacityOfIndoorUnitC1FlexGrid

            ' 初期化
            .Clear(ClearFlags.All)
            ' MAX_COLUMN_B + 1 gives 13 columns, indices 0 to 12. The first three columns are
            ' fixed, and the top four rows hold the header.
            .Cols.Count = MAX_COLUMN_B + 1
            .Cols.Fixed = 3
            .Rows.Fixed = 4

            .AllowMerging = AllowMergingEnum.Custom
            .MergedRanges.Clear()

            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

            ' 室内ユニットの定格能力が１台でも　５４ｋＷを超える場合ヘッダー文言変更
            Dim isOverKw As Boolean = False
            ' isOverKw becomes True as soon as one indoor unit with a Master has a positive
            ' CoolMax or CoolMax2. Units without a Master are skipped; if no unit qualifies, the
            ' normal rated-capacity caption is used.
            For Each iu As SD.IndoorUnit In ts.IndoorUnits
                If iu.Master Is Nothing Then Continue For
                If (iu.Master.CoolMax > 0 Or iu.Master.CoolMax2 > 0) Then
                    isOverKw = True
                    Exit For
                End If
            Next

            For columnIndex As Integer = BActualCapacityHeaderColumns.番号_図番 To MAX_COLUMN_B

                ' 項目名
                Select Case CType(columnIndex, BActualCapacityHeaderColumns)
                    ' These five columns have split headers: their own caption fills rows 2 and 3,
                    ' and a group caption in _item2 spans rows 0 and 1. For 実能力_kW the group
                    ' covers that column and the next one; for 配管相当長による能力補正係数_高低差 it covers that
                    ' column and the next two. The other three listed columns sit under those
                    ' groups and leave _item2 untouched.
                    Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差, _
                         BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長, _
                         BActualCapacityHeaderColumns.配管相当長による能力補正係数_補正係数, _
                         BActualCapacityHeaderColumns.実能力_kW, _
                         BActualCapacityHeaderColumns.実能力_kcal_h

                        _item = .GetCellRange(2, CInt(columnIndex), 3, CInt(columnIndex))

                        If columnIndex = BActualCapacityHeaderColumns.実能力_kW Then
                            _item2 = .GetCellRange(0, CInt(columnIndex), 1, CInt(columnIndex) + 1)
                        ElseIf columnIndex = BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差 Then
                            _item2 = .GetCellRange(0, CInt(columnIndex), 1, CInt(columnIndex) + 2)
                        End If

                    Case Else
                        ' Every other column has one caption merged over all four header rows.
                        _item = .GetCellRange(0, CInt(columnIndex), 3, CInt(columnIndex))

                End Select

                Select Case CType(columnIndex, BActualCapacityHeaderColumns)
                    Case BActualCapacityHeaderColumns.番号_図番
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 65).Replace("|", vbCrLf)
                        .Cols(columnIndex).Width = 81

                    Case BActualCapacityHeaderColumns.室名_品番
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 41).Replace("|", vbCrLf)
                        .Cols(columnIndex).Width = 130

                    ' The mode column gets no caption, so its merged header stays empty after the
                    ' Clear.
                    Case BActualCapacityHeaderColumns.冷暖房
                        .Cols(columnIndex).Width = 49

                    Case BActualCapacityHeaderColumns.定格能力
                        ' When isOverKw is set, the first caption line comes from the 印刷_実能力計算表_旧
                        ' resource with the Base offset instead of entry 42. Both versions end
                        ' with entry 81 on its own line.
                        If isOverKw Then
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 11).Replace("|", vbCrLf) & vbCrLf & _
                            _root.TextManager.GetText(resID, resIDOffset, 81)
                        Else
                            _item.Data = _root.TextManager.GetText(resID, resIDOffset, 42).Replace("|", vbCrLf) & vbCrLf & _
                                        _root.TextManager.GetText(resID, resIDOffset, 81)
                        End If

                        .Cols(columnIndex).Width = 61

                    Case BActualCapacityHeaderColumns.室内ユニットの補正能力
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 90).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 81)
                        .Cols(columnIndex).Width = 84

                    Case BActualCapacityHeaderColumns.室内温湿度条件
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 56).Replace("|", vbCrLf)
                        .Cols(columnIndex).Width = 76

                    Case BActualCapacityHeaderColumns.温度条件による能力補正係数
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 48).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 49).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 66)
                        .Cols(columnIndex).Width = 86

                    Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差
                        ' _item2 was set above for this column, so the three-column group caption
                        ' is written here together with this column's own two-line caption.
                        _item2.Data = _root.TextManager.GetText(resID, resIDOffset, 97).Replace("|", vbCrLf) & _
                                    _root.TextManager.GetText(resID, resIDOffset, 80)

                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 71).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 83)
                        .Cols(columnIndex).Width = 65

                    Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_相当長
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 72).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 83)
                        .Cols(columnIndex).Width = 65

                    Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_補正係数
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 76).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 80)
                        .Cols(columnIndex).Width = 65


                    Case BActualCapacityHeaderColumns.実能力_kW
                        ' The group caption over the kW and kcal/h pair is written here, while
                        ' each of the two columns carries its own unit caption.
                        _item2.Data = _root.TextManager.GetText(resID, resIDOffset, 94).Replace("|", vbCrLf)
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 84)
                        .Cols(columnIndex).Width = 73

                    Case BActualCapacityHeaderColumns.実能力_kcal_h
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 82)
                        .Cols(columnIndex).Width = 73

                    Case BActualCapacityHeaderColumns.電気ヒータ
                        _item.Data = _root.TextManager.GetText(resID, resIDOffset, 95).Replace("|", vbCrLf) & vbCrLf & _
                                    _root.TextManager.GetText(resID, resIDOffset, 81)
                        .Cols(columnIndex).Width = 48

                End Select

                ' マージ
                Select Case CType(columnIndex, BActualCapacityHeaderColumns)
                    ' Only the two columns that start a group add _item2, so each group range is
                    ' registered once; every column adds its own caption range.
                    Case BActualCapacityHeaderColumns.配管相当長による能力補正係数_高低差, _
                         BActualCapacityHeaderColumns.実能力_kW

                        .MergedRanges.Add(_item)
                        .MergedRanges.Add(_item2)

                    Case Else
                        .MergedRanges.Add(_item)

                End Select

            Next

        End With

        ' Set only after both grids' headers are complete.
        _headerInitialized = True


    End Sub


End Class
End Namespace
