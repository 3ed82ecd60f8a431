' Fills the actual-capacity grid for one tubing system. Each unit gets a two-row block, cooling
' above heating, and a total row comes last. With no system, only one empty placeholder block is
' drawn under the four fixed header rows. Otherwise the system is calculated twice, and the second
' result supplies every figure shown. Blocks are written in a fixed order: an optional set outdoor
' unit, then each outdoor unit, then each indoor unit, then the totals. A shared row cursor moves
' down two rows after each block, and the class fields _item, _item2 and _count carry the current
' cell range and unit counter between steps.
Option Explicit On
Option Strict On

Imports Belsara.SpgObjectsControl
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports C1.Win.C1FlexGrid
Imports System.Text.RegularExpressions


Namespace DialogObjects


    Partial Friend Class actualCapacity_Dialog
        Inherits DialogBase

        ''' <summary>
        ''' Lays out and fills actualCapacityOfIndoorUnitC1FlexGrid for ts, which may be Nothing.
        ''' Grid columns are addressed directly by EActualCapacityHeaderColumns values, so the
        ''' members from 番号_図番 to 実能力 must map to column indices below the 15 columns set here.
        ''' Columns that hold one value per unit are merged down both rows of a block. Columns with
        ''' separate cooling and heating values get one cell per row.
        ''' </summary>
        Private Sub SetEtypeActualCapacity(ByVal ts As TubingSystem)

            ''行数を決める為に室内機数＋室外機数を数える
            Dim outdoorCount As Integer = 0
            Dim indoorCount As Integer = 0
            ' These counts include units whose Master is Nothing, though the loops below skip such
            ' units, so the grid can get more rows than are written.
            If ts IsNot Nothing Then
                outdoorCount = ts.OutdoorUnits.Count
                indoorCount = ts.IndoorUnits.Count
            End If

            '' データのセットは
            '' 列毎にループをセットする
            With Me.actualCapacityOfIndoorUnitC1FlexGrid

                .Cols.Count = 15
                ' The count is four header rows, two rows per unit and two rows for the total. For
                ' example, 1 outdoor and 3 indoor units give 4 + 8 + 2 = 14 rows. A set outdoor
                ' unit adds two more rows further down.
                .Rows.Count = 4 + ((outdoorCount + indoorCount) * 2) + 2
                ' ヘッダー列の設定
                .Cols.Fixed = 3
                ' ヘッダー行の設定
                .Rows.Fixed = 4
                ' データ行のセルマージの設定
                .AllowMerging = AllowMergingEnum.Custom

                ' With no system, only rows 4 and 5 are styled, and they are left empty so the
                ' grid keeps its usual shape.
                If ts Is Nothing Then

                    ' The loop visits every enum value from 番号_図番 to 実能力 in turn, each used as a
                    ' column index.
                    For col As EActualCapacityHeaderColumns = EActualCapacityHeaderColumns.番号_図番 To EActualCapacityHeaderColumns.実能力
                        Select Case col
                            ' These columns hold one value per unit, so rows 4 and 5 become one
                            ' white merged cell. Every other column gets a cyan top cell and a
                            ' yellow bottom cell for the cooling and heating pair.
                            Case EActualCapacityHeaderColumns.番号_図番, EActualCapacityHeaderColumns.室名_品番, EActualCapacityHeaderColumns.室内外接続容量比, EActualCapacityHeaderColumns.仮定冷房能力, EActualCapacityHeaderColumns.配管相当長による補正_高低差, EActualCapacityHeaderColumns.配管相当長による補正_相当長, EActualCapacityHeaderColumns.配管相当長による補正_補正係数, EActualCapacityHeaderColumns.室内機配分比率, EActualCapacityHeaderColumns.室内機補正能力
                                _item = .GetCellRange(4, col, 5, col)
                                With _item
                                    .Data = ""
                                    ' ヘッダーの背景色の設定
                                    .StyleNew.BackColor = Color.White
                                    ' 罫線の色を変える
                                    borderColor()
                                End With
                                ' Adding the range to MergedRanges is what joins the two cells,
                                ' because AllowMerging is set to Custom above.
                                .MergedRanges.Add(_item)

                            Case Else
                                _item = .GetCellRange(4, col)
                                With _item
                                    ' ヘッダーの背景色の設定
                                    .Data = ""
                                    .StyleNew.BackColor = Color.LightCyan
                                    ' 罫線の色を変える
                                    borderColor()
                                End With
                                _item2 = .GetCellRange(5, col)
                                With _item2
                                    ' ヘッダーの背景色の設定
                                    .Data = ""
                                    .StyleNew.BackColor = Color.LightYellow
                                    .StyleNew.Border.Color = Color.LightGray
                                    .StyleNew.Border.Direction = BorderDirEnum.Both
                                End With
                        End Select
                    Next

                Else

                    Dim result As CalculationActualCapacity
                    Dim result1 As CalculationActualCapacity
                    ' The first pass runs in hybrid exception mode for PAC energy only. Its result
                    ' is passed into the second pass over all energy types, and only that second
                    ' result, result1, is displayed.
                    result = ts.Calculation(CalculatingExceptionMode.ハイブリッド, EnergyTypes.PAC, Nothing)

                    result1 = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, result)
                    ' Row cursor for the next two-row block; it starts at 4, the first row after
                    ' the fixed header rows.
                    Dim rowIndex As Integer = 4

                    Dim hasUnitResult As Boolean

                    ' A set outdoor unit gets its own block ahead of the listed outdoor units. The
                    ' two extra rows keep the later blocks and the total row inside the grid.
                    If ts.SetOutdoorUnit IsNot Nothing Then

                        .Rows.Count = .Rows.Count + 2
                        ' This OutdoorUnit wraps the set master only to get a Key for looking up
                        ' its per-unit result.
                        Dim ou As New OutdoorUnit
                        ou.Master = ts.SetOutdoorUnit

                        ' When result1 has no entry under that key, the rated and corrected
                        ' capacities fall back to TotalOutdoorUnitResult.
                        hasUnitResult = result1.OutdoorUnitCalcResults.ContainsKey(ou.Key)

                        For col As EActualCapacityHeaderColumns = EActualCapacityHeaderColumns.番号_図番 To EActualCapacityHeaderColumns.実能力
                            Select Case col
                                ' DataType and TextAlign are set on whole columns. The outdoor
                                ' unit loop later writes these settings again for every column, so
                                ' its values are the ones that finally apply to all rows.
                                Case EActualCapacityHeaderColumns.番号_図番, EActualCapacityHeaderColumns.室名_品番, EActualCapacityHeaderColumns.冷暖房, EActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                    .Cols(col).DataType = GetType(String)
                                    If col = EActualCapacityHeaderColumns.室名_品番 Then
                                        .Cols(col).TextAlign = TextAlignEnum.LeftTop
                                    ElseIf col = EActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or col = EActualCapacityHeaderColumns.冷暖房 Then
                                        .Cols(col).TextAlign = TextAlignEnum.CenterCenter
                                    Else
                                        .Cols(col).TextAlign = TextAlignEnum.CenterTop
                                    End If
                                Case EActualCapacityHeaderColumns.室内外接続容量比
                                    .Cols(col).DataType = GetType(String)
                                    .Cols(col).TextAlign = TextAlignEnum.CenterTop
                                Case EActualCapacityHeaderColumns.定格能力, EActualCapacityHeaderColumns.補正能力, EActualCapacityHeaderColumns.仮定冷房能力
                                    .Cols(col).TextAlign = TextAlignEnum.RightCenter

                            End Select

                            ' 番号_図番, 室名_品番 and 室内外接続容量比 become two-row merged cells, and the
                            ' cooling/heating columns get one cell per row. Any other column
                            ' becomes a blank white two-row cell.
                            Select Case col
                                Case EActualCapacityHeaderColumns.番号_図番, EActualCapacityHeaderColumns.室名_品番, EActualCapacityHeaderColumns.室内外接続容量比
                                    '１つの行の内容を、室外機台数に関係なく結合

                                    _item = .GetCellRange(rowIndex, col, rowIndex + 1, col)
                                    With _item
                                        .StyleNew.BackColor = Color.White
                                        ' 罫線の色を変える
                                        borderColor()
                                        If col = EActualCapacityHeaderColumns.室名_品番 Then
                                            .Data = ou.Master.ModelName
                                        ElseIf col = EActualCapacityHeaderColumns.室内外接続容量比 Then
                                            ' The connection ratio is read from the system indexer
                                            ' with the cooling key and shown with one decimal, so
                                            ' 1.234 becomes "1.2".
                                            .Data = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                        End If
                                    End With
                                    .MergedRanges.Add(_item)

                                Case EActualCapacityHeaderColumns.冷暖房, EActualCapacityHeaderColumns.定格能力, EActualCapacityHeaderColumns.空気条件による能力補正_空気条件, EActualCapacityHeaderColumns.補正能力, EActualCapacityHeaderColumns.仮定冷房能力
                                    ' The cell row is rowIndex plus the key's integer value. The
                                    ' layout therefore relies on the cooling and heating keys
                                    ' landing on the block's first and second rows, as the total
                                    ' row assumes with its fixed rowIndex and rowIndex + 1.
                                    For heatcoolrow As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        _item = .GetCellRange(rowIndex + CInt(heatcoolrow), col)
                                        With _item
                                            If heatcoolrow = CoolHeatKeys.冷房 Then
                                                .StyleNew.BackColor = Color.LightCyan
                                            Else
                                                .StyleNew.BackColor = Color.LightYellow
                                            End If

                                            ' 罫線の色を変える
                                            borderColor()
                                        End With
                                        Select Case col
                                            Case EActualCapacityHeaderColumns.冷暖房
                                                ' The label comes from text resource entries 11 and
                                                ' 12, offset by the key's integer value. The total
                                                ' row uses the same entries for its two rows.
                                                .Item(rowIndex + CInt(heatcoolrow), col) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + CInt(heatcoolrow))

                                            Case EActualCapacityHeaderColumns.定格能力
                                                If hasUnitResult Then
                                                    ' Rated capacity is shown with one decimal. It comes
                                                    ' from this unit's own result, or from the system
                                                    ' total when the unit has no entry.
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.OutdoorUnitCalcResult(ou.Key).RatedCapacity(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.0"))
                                                Else
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.TotalOutdoorUnitResult.RatedCapacity(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.0"))
                                                End If

                                            Case EActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim standardAirWK As String
                                                ''冷房なら冷房条件を使用、暖房なら暖房条件を使用する
                                                standardAirWK = If(heatcoolrow = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))

                                                standardAirWK = standardAirWK + _root.TextManager.GetText(TextResourceKeys.度) + " "
                                                standardAirWK += If(heatcoolrow = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                standardAirWK += _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(rowIndex + CInt(heatcoolrow), col) = standardAirWK

                                            Case EActualCapacityHeaderColumns.補正能力
                                                If hasUnitResult Then
                                                    ' Corrected capacity comes from TempCapacity2 and is
                                                    ' shown with two decimals. It falls back to the
                                                    ' total result in the same way as the rated
                                                    ' capacity.
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.OutdoorUnitCalcResult(ou.Key).TempCapacity2(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))
                                                Else
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.TotalOutdoorUnitResult.TempCapacity2(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))
                                                End If
                                            ' For the set outdoor unit, the assumed cooling
                                            ' capacity is always left blank on both rows.
                                            Case EActualCapacityHeaderColumns.仮定冷房能力
                                                .Item(rowIndex + CInt(heatcoolrow), col) = ""

                                        End Select
                                    Next
                                Case Else
                                    '１つの行の内容を、室外機台数に関係なく結合

                                    _item = .GetCellRange(rowIndex, col, rowIndex + 1, col)
                                    With _item
                                        ' ヘッダーの背景色の設定
                                        .StyleNew.BackColor = Color.White
                                        ' 罫線の色を変える
                                        borderColor()
                                    End With

                            End Select

                            ' セルを結合する
                            .MergedRanges.Add(_item)

                        Next
                        ' Moves the cursor past this block's two rows so the listed outdoor units
                        ' start below it.
                        rowIndex += 2
                    End If

                    ' _count restarts so it counts only outdoor units that have a Master.
                    _count = 0
                    ''室外機分のheaderを作成
                    For Each ou As OutdoorUnit In ts.OutdoorUnits
                        ' A unit without a Master is skipped without using up rows, so the next
                        ' unit's block starts where this one would have.
                        If ou.Master Is Nothing Then Continue For
                        _count += 1

                        outdoorCount = ts.OutdoorUnits.Count
                        hasUnitResult = result1.OutdoorUnitCalcResults.ContainsKey(ou.Key)

                        For col As EActualCapacityHeaderColumns = EActualCapacityHeaderColumns.番号_図番 To EActualCapacityHeaderColumns.実能力
                            Select Case col
                                ' This Select covers every column, so it sets the final alignment
                                ' for all rows, including the indoor blocks written later. Columns
                                ' not listed here are right-aligned and vertically centred.
                                Case EActualCapacityHeaderColumns.番号_図番, EActualCapacityHeaderColumns.室名_品番, EActualCapacityHeaderColumns.冷暖房, EActualCapacityHeaderColumns.室内外接続容量比, EActualCapacityHeaderColumns.空気条件による能力補正_空気条件, EActualCapacityHeaderColumns.空気条件による能力補正_補正比, EActualCapacityHeaderColumns.配管相当長による補正_高低差, EActualCapacityHeaderColumns.配管相当長による補正_相当長, EActualCapacityHeaderColumns.配管相当長による補正_補正係数
                                    .Cols(col).DataType = GetType(String)
                                    If col = EActualCapacityHeaderColumns.室名_品番 Then
                                        .Cols(col).TextAlign = TextAlignEnum.LeftTop
                                    ElseIf col = EActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or col = EActualCapacityHeaderColumns.冷暖房 Or col = EActualCapacityHeaderColumns.空気条件による能力補正_補正比 Or col = EActualCapacityHeaderColumns.配管相当長による補正_補正係数 Then
                                        .Cols(col).TextAlign = TextAlignEnum.CenterCenter
                                    ElseIf col = EActualCapacityHeaderColumns.配管相当長による補正_高低差 Or col = EActualCapacityHeaderColumns.配管相当長による補正_相当長 Then
                                        .Cols(col).TextAlign = TextAlignEnum.RightTop
                                    Else
                                        .Cols(col).TextAlign = TextAlignEnum.CenterTop
                                    End If
                                Case Else
                                    .Cols(col).TextAlign = TextAlignEnum.RightCenter
                            End Select

                            Select Case col
                                ' Uses the same cooling/heating layout as the set-unit block.
                                ' Rated and corrected values come from this unit's own result when
                                ' present.
                                Case EActualCapacityHeaderColumns.冷暖房, EActualCapacityHeaderColumns.定格能力, EActualCapacityHeaderColumns.空気条件による能力補正_空気条件, EActualCapacityHeaderColumns.補正能力, EActualCapacityHeaderColumns.仮定冷房能力
                                    For heatcoolrow As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        _item = .GetCellRange(rowIndex + CInt(heatcoolrow), col)
                                        With _item
                                            If heatcoolrow = CoolHeatKeys.冷房 Then
                                                .StyleNew.BackColor = Color.LightCyan
                                            Else
                                                .StyleNew.BackColor = Color.LightYellow
                                            End If

                                            ' 罫線の色を変える
                                            borderColor()
                                        End With
                                        Select Case col
                                            Case EActualCapacityHeaderColumns.冷暖房
                                                .Item(rowIndex + CInt(heatcoolrow), col) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + CInt(heatcoolrow))

                                            Case EActualCapacityHeaderColumns.定格能力
                                                If hasUnitResult Then
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.OutdoorUnitCalcResult(ou.Key).RatedCapacity(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.0"))
                                                Else
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.TotalOutdoorUnitResult.RatedCapacity(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.0"))
                                                End If

                                            Case EActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim standardAirWK As String
                                                ''冷房なら冷房条件を使用、暖房なら暖房条件を使用する
                                                standardAirWK = If(heatcoolrow = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))

                                                standardAirWK = standardAirWK + _root.TextManager.GetText(TextResourceKeys.度) + " "
                                                standardAirWK += If(heatcoolrow = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                standardAirWK += _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(rowIndex + CInt(heatcoolrow), col) = standardAirWK

                                            Case EActualCapacityHeaderColumns.補正能力
                                                If hasUnitResult Then
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.OutdoorUnitCalcResult(ou.Key).TempCapacity2(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))
                                                Else
                                                    .Item(rowIndex + CInt(heatcoolrow), col) = result1.TotalOutdoorUnitResult.TempCapacity2(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))
                                                End If

                                            Case EActualCapacityHeaderColumns.仮定冷房能力
                                                If hasUnitResult Then
                                                    ' This column is filled only when the unit has its
                                                    ' own result and its master text matches "^.-E",
                                                    ' meaning any one character followed by "-E" at the
                                                    ' start. Even then, only the heating row gets
                                                    ' CapaEstimationByFrostDefrost, with two decimals.
                                                    ' For example "A-E10" matches and "AB-E10" does not;
                                                    ' every other case stays empty.
                                                    If Regex.IsMatch(ou.Master.Text, "^.-E") Then

                                                        If heatcoolrow = CoolHeatKeys.暖房 Then
                                                            .Item(rowIndex + CInt(heatcoolrow), col) = result1.OutdoorUnitCalcResult(ou.Key).CapaEstimationByFrostDefrost(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))
                                                        End If
                                                    End If
                                                End If

                                        End Select
                                    Next
                                ' The drawing number and model name go into merged two-row cells.
                                ' Every other single-value column falls to the blank white case
                                ' below.
                                Case EActualCapacityHeaderColumns.番号_図番, EActualCapacityHeaderColumns.室名_品番
                                    '１つの行の内容を、室外機台数に関係なく結合

                                    _item = .GetCellRange(rowIndex, col, rowIndex + 1, col)
                                    With _item
                                        ' ヘッダーの背景色の設定
                                        .StyleNew.BackColor = Color.White
                                        ' 罫線の色を変える
                                        borderColor()

                                        If col = EActualCapacityHeaderColumns.番号_図番 Then
                                            .Data = ou.DrawingNumber
                                        ElseIf col = EActualCapacityHeaderColumns.室名_品番 Then
                                            .Data = ou.Master.ModelName
                                        End If
                                    End With

                                Case Else
                                    '１つの行の内容を、室外機台数に関係なく結合

                                    _item = .GetCellRange(rowIndex, col, rowIndex + 1, col)
                                    With _item
                                        ' ヘッダーの背景色の設定
                                        .StyleNew.BackColor = Color.White
                                        ' 罫線の色を変える
                                        borderColor()
                                    End With


                            End Select

                            ' セルを結合する
                            .MergedRanges.Add(_item)
                            .MergedRanges.Add(_item2)

                        Next

                        rowIndex += 2
                    Next

                    ' The counter restarts for indoor units; a value of 1 marks the first indoor
                    ' unit that has a Master.
                    _count = 0
                    '' 室内機分のheaderを作成
                    For Each indoor As IndoorUnit In ts.IndoorUnits
                        If indoor.Master Is Nothing Then Continue For
                        _count += 1

                        ' indoorCount counts every indoor unit, including those without a Master,
                        ' and decides how far the shared ratio cell reaches.
                        indoorCount = ts.IndoorUnits.Count

                        For col As EActualCapacityHeaderColumns = EActualCapacityHeaderColumns.番号_図番 To EActualCapacityHeaderColumns.実能力
                            Select Case col
                                Case EActualCapacityHeaderColumns.番号_図番, EActualCapacityHeaderColumns.室名_品番, EActualCapacityHeaderColumns.室内外接続容量比, EActualCapacityHeaderColumns.仮定冷房能力, EActualCapacityHeaderColumns.配管相当長による補正_高低差, EActualCapacityHeaderColumns.配管相当長による補正_相当長
                                    ' The connection ratio column gets one blank merged cell
                                    ' spanning every indoor block, created only for the first
                                    ' indoor unit. For example, 3 indoor units starting at row 6
                                    ' give a cell covering rows 6 to 11.
                                    If col = EActualCapacityHeaderColumns.室内外接続容量比 Then
                                        If _count = 1 Then
                                            _item = .GetCellRange(rowIndex, col, rowIndex + (indoorCount * 2) - 1, col)
                                            _item.Data = ""
                                        End If
                                    Else
                                        '1つの行の内容を、室内機台数に関係なく結合
                                        _item = .GetCellRange(rowIndex, col, rowIndex + 1, col)
                                    End If
                                    With _item
                                        ' ヘッダーの背景色の設定
                                        .StyleNew.BackColor = Color.White
                                        ' 罫線の色を変える
                                        borderColor()
                                    End With
                                    ' Fills the single-value cells. 室内外接続容量比 and 仮定冷房能力 have no
                                    ' case here, so they stay blank for indoor units.
                                    Select Case col
                                        Case EActualCapacityHeaderColumns.番号_図番
                                            ' Shows the unit's index plus one in parentheses, then
                                            ' the drawing number on the next line; index 0 appears
                                            ' as "(1)".
                                            _item.Data = "(" + (indoor.IndexOf + 1).ToString + ")" + ControlChars.CrLf + indoor.DrawingNumber
                                        Case EActualCapacityHeaderColumns.室名_品番
                                            ' The room name and the model name are shown on two
                                            ' lines of the same merged cell.
                                            _item.Data = indoor.RoomName + ControlChars.CrLf + indoor.Master.ModelName

                                        Case EActualCapacityHeaderColumns.配管相当長による補正_高低差
                                            ' Elevation is shown with one decimal. The equivalent
                                            ' length on the next case is the result's indexer read
                                            ' with the cooling key, also with one decimal.
                                            _item.Data = result1.IndoorUnitCalcResult(indoor.Key).Elevation.ToString(ConvertFormat("0.0"))
                                        Case EActualCapacityHeaderColumns.配管相当長による補正_相当長
                                            _item.Data = result1.IndoorUnitCalcResult(indoor.Key)(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))

                                    End Select
                                    ' セルを結合する
                                    .MergedRanges.Add(_item)
                                ' Columns with distinct cooling and heating values get two single
                                ' cells: cyan for cooling and light yellow for heating, with light
                                ' gray borders on both sides. These cells are not added to
                                ' MergedRanges.
                                Case Else
                                    For heatcoolrow As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        With .GetCellRange(rowIndex + CInt(heatcoolrow), col)
                                            If heatcoolrow = CoolHeatKeys.冷房 Then
                                                .StyleNew.BackColor = Color.LightCyan
                                            Else
                                                .StyleNew.BackColor = Color.LightYellow
                                            End If

                                            .StyleNew.Border.Color = Color.LightGray
                                            .StyleNew.Border.Direction = BorderDirEnum.Both
                                        End With

                                        Select Case col
                                            Case EActualCapacityHeaderColumns.冷暖房
                                                .Item(rowIndex + CInt(heatcoolrow), col) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + CInt(heatcoolrow))

                                            Case EActualCapacityHeaderColumns.定格能力
                                                ' Unlike the outdoor blocks, there is no fallback to
                                                ' a total here. Every indoor value is read from
                                                ' result1.IndoorUnitCalcResult under indoor.Key.
                                                .Item(rowIndex + CInt(heatcoolrow), col) = result1.IndoorUnitCalcResult(indoor.Key).RatedCapacity(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.0"))

                                            Case EActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim standardAirWK As String
                                                ''冷房なら冷房条件を使用、暖房なら暖房条件を使用する
                                                standardAirWK = If(heatcoolrow = CoolHeatKeys.冷房, indoor.Temperature.DB.Summer, indoor.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))

                                                standardAirWK = standardAirWK + _root.TextManager.GetText(TextResourceKeys.度) + " "
                                                standardAirWK += If(heatcoolrow = CoolHeatKeys.冷房, indoor.Temperature.RH.Summer, indoor.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                standardAirWK += _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(rowIndex + CInt(heatcoolrow), col) = standardAirWK

                                            Case EActualCapacityHeaderColumns.空気条件による能力補正_補正比

                                                .Item(rowIndex + CInt(heatcoolrow), col) = result1.IndoorUnitCalcResult(indoor.Key).CapaEstimationByTemp(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))

                                            Case EActualCapacityHeaderColumns.補正能力
                                                ' TempNouryoku and TempNouryoku3 are indexed by the
                                                ' key's integer value, while the other result
                                                ' members take the key itself.
                                                .Item(rowIndex + CInt(heatcoolrow), col) = result1.IndoorUnitCalcResult(indoor.Key).TempNouryoku(CInt(heatcoolrow)).ToString(ConvertFormat("0.00"))

                                            Case EActualCapacityHeaderColumns.配管相当長による補正_補正係数
                                                .Item(rowIndex + CInt(heatcoolrow), col) = result1.IndoorUnitCalcResult(indoor.Key).CapaEstimationByLength(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))

                                            Case EActualCapacityHeaderColumns.室内機配分比率
                                                ' The distribution ratio is converted to Double and
                                                ' multiplied by 100 to show a percentage; for
                                                ' example 0.2513 becomes "25.13".
                                                .Item(rowIndex + CInt(heatcoolrow), col) = (Convert.ToDouble(result1.IndoorUnitCalcResult(indoor.Key).Haibunritu(CInt(heatcoolrow))) * 100).ToString(ConvertFormat("0.00"))

                                            Case EActualCapacityHeaderColumns.室内機補正能力

                                                .Item(rowIndex + CInt(heatcoolrow), col) = result1.IndoorUnitCalcResult(indoor.Key).TempNouryoku3(CInt(heatcoolrow)).ToString(ConvertFormat("0.00"))

                                            Case EActualCapacityHeaderColumns.実能力
                                                ' Actual capacity in kW for each mode. The total row
                                                ' below sums these same values.
                                                .Item(rowIndex + CInt(heatcoolrow), col) = result1.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kw(CType(heatcoolrow, CoolHeatKeys)).ToString(ConvertFormat("0.00"))

                                        End Select
                                    Next
                            End Select
                        Next

                        rowIndex += 2
                    Next


                    ' The total row is written at the cursor left after the last indoor block with
                    ' a Master, so it follows the last written unit rather than sitting on the
                    ' grid's final rows.
                    For col As EActualCapacityHeaderColumns = EActualCapacityHeaderColumns.番号_図番 To EActualCapacityHeaderColumns.実能力
                        Select Case col
                            Case EActualCapacityHeaderColumns.番号_図番
                                'メッセージを結合して、表示する
                                _item = .GetCellRange(rowIndex, col, rowIndex + 1, col + 1)
                                With _item
                                    .StyleNew.DataType = GetType(String)
                                    .StyleNew.TextAlign = TextAlignEnum.CenterCenter
                                    .StyleNew.BackColor = Color.White

                                    ' 罫線の色を変える
                                    borderColor()
                                    .Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Message, 15)
                                End With

                            Case EActualCapacityHeaderColumns.冷暖房

                                ' Labels the two total rows with text entries 11 and 12: cooling
                                ' on the first row in cyan, heating on the second in yellow.
                                For row As Integer = rowIndex To rowIndex + 1
                                    _item = .GetCellRange(row, col)
                                    With _item
                                        .StyleNew.DataType = GetType(String)
                                        .StyleNew.TextAlign = TextAlignEnum.CenterCenter
                                        ' ヘッダーの背景色の設定
                                        If row = rowIndex Then
                                            .StyleNew.BackColor = Color.LightCyan
                                        Else
                                            .StyleNew.BackColor = Color.LightYellow
                                        End If
                                        ' 罫線の色を変える
                                        borderColor()
                                        .Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + row - rowIndex)
                                    End With
                                Next
                            Case EActualCapacityHeaderColumns.定格能力
                                ''１つの行の内容を、室外機台数に関係なく結合
                                _item = .GetCellRange(rowIndex, col, rowIndex + 1, col + 9)
                                With _item
                                    .StyleNew.DataType = GetType(String)
                                    .StyleNew.TextAlign = TextAlignEnum.RightCenter
                                    ' 罫線の色を変える
                                    borderColor()
                                End With
                            Case EActualCapacityHeaderColumns.実能力
                                For heatcoolrow As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                    ' Sums ActualCapacity_kw over indoor units that have a Master,
                                    ' once per mode, using Decimal arithmetic. For example 2.20
                                    ' and 3.55 give "5.75"; with no such units the total shows
                                    ' "0.00".
                                    Dim totalCapacity As Decimal
                                    totalCapacity = 0D
                                    For Each indoor As IndoorUnit In ts.IndoorUnits
                                        If indoor.Master Is Nothing Then Continue For
                                        totalCapacity = Decimal.Add(totalCapacity, result1.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kw(CType(heatcoolrow, CoolHeatKeys)))
                                    Next
                                    .Item(rowIndex + CInt(heatcoolrow), col) = totalCapacity.ToString(ConvertFormat("0.00"))
                                    _item.StyleNew.TextAlign = TextAlignEnum.RightCenter
                                    ' Each total cell is then coloured cyan or yellow to match its
                                    ' mode row.
                                    _item = .GetCellRange(rowIndex + CInt(heatcoolrow), col)
                                    With _item
                                        If heatcoolrow = CoolHeatKeys.冷房 Then
                                            .StyleNew.BackColor = Color.LightCyan
                                        Else
                                            .StyleNew.BackColor = Color.LightYellow
                                        End If
                                        ' 罫線の色を変える
                                        borderColor()
                                    End With
                                Next

                        End Select
                        ' セルを結合する
                        .MergedRanges.Add(_item)
                    Next

                End If

            End With

            ' Redraw is set to True only after every cell, style and merge above is in place.
            Me.actualCapacityOfIndoorUnitC1FlexGrid.Redraw = True


        End Sub



    End Class
End Namespace
