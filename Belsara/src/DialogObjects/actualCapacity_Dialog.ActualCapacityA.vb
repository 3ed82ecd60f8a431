' Builds the indoor/outdoor actual-capacity grid for one tubing system as a four-row fixed header
' followed by a cooling row and a heating row for each unit. There are three layouts: a blank
' placeholder pair when no system is given, unit labels without figures when ActualCapacityCancel
' is set on the system's outdoor unit division, and a full layout otherwise. In the full layout,
' outdoor rows (including any set unit) come from SetAtype_OutdoorUnit and indoor rows are filled
' from calc. The running row index and the shared _item range are the state every step works
' through.
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
    Partial Class actualCapacity_Dialog
        Inherits DialogBase

#Region " A型（室外機部分能力)表示"

        ''' <summary>
        ''' A型(室外機部分能力)を表示します。
        ''' </summary>
        ''' <param name="ts">表示する系統データ(TubingSystem)</param>
        ''' <param name="calc">表示するA型(室外機部分能力)計算結果データ()</param>
        ''' <remarks></remarks>
        Private Sub SetAtypeActualCapacity(ByVal ts As DocumentObjects.TubingSystem, ByVal calc As DocumentObjects.CalculationActualCapacity)
            ' Next free grid row. Every unit uses two rows, so each unit's loop ends with row +=
            ' 2.
            Dim row As Integer

            ' All the Cols, Rows, GetCellRange and Item calls below act on this grid.
            With actualCapacityOfIndoorUnitC1FlexGrid
                ' Columns are addressed directly by AActualCapacityHeaderColumns values, from
                ' 番号_図番 to 電気ヒータ, so the column count has to cover that whole range.
                .Cols.Count = 17
                ' Two rows per unit. One placeholder unit is counted when ts is Nothing. Example:
                ' 1 outdoor and 3 indoor units give 4 + 4*2 = 12 rows, and a set unit makes it 14.
                ' Units skipped later because their Master is Nothing still count here, so their
                ' rows stay empty at the bottom.
                .Rows.Count = 4 + If(ts Is Nothing, 1, ts.OutdoorUnits.Count + ts.IndoorUnits.Count) * 2
                ' The extra pair is for the set outdoor unit, which the full layout draws before
                ' the listed outdoor units. AndAlso keeps ts.SetOutdoorUnit from being read when
                ' ts is Nothing.
                If ts IsNot Nothing AndAlso ts.SetOutdoorUnit IsNot Nothing Then
                    .Rows.Count += 2
                End If
                ' Rows 0-3 are the fixed header, so unit data starts at row 4.
                .Rows.Fixed = 4
                ' With Custom merging only the ranges added to MergedRanges are shown merged. Each
                ' unit's two-row columns are added to it explicitly below.
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

                ' With no system there is just one blank pair at rows 4 and 5, which the row count
                ' above leaves room for.
                If ts Is Nothing Then
                    'ヘッダーの設定
                    row = 4
                    ' Same column range as the other branches, so the empty grid has the same
                    ' coloured layout as a filled one.
                    For header As AActualCapacityHeaderColumns = AActualCapacityHeaderColumns.番号_図番 To AActualCapacityHeaderColumns.電気ヒータ
                        Select Case header
                            ' These four columns (number, room/model, elevation, equivalent
                            ' length) hold one value per unit. Every branch styles them as a
                            ' single white range over both rows.
                            Case AActualCapacityHeaderColumns.番号_図番, AActualCapacityHeaderColumns.室名_品番, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                _item = .GetCellRange(4, header, 5, header)
                                _item.Data = ""
                                _item.StyleNew.BackColor = Color.White
                                borderColor()
                            Case Else
                                ' Cooling row of the placeholder pair, coloured cyan like the
                                ' cooling rows of real units.
                                _item = .GetCellRange(4, header)
                                _item.Data = ""
                                _item.StyleNew.BackColor = Color.LightCyan
                                borderColor()

                                ' Heating row, coloured yellow. It uses the second shared field
                                ' _item2 and sets its border directly rather than through
                                ' borderColor.
                                _item2 = .GetCellRange(5, header)
                                _item2.Data = ""
                                _item2.StyleNew.BackColor = Color.LightYellow
                                _item2.StyleNew.Border.Color = Color.LightGray
                                _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Both
                        End Select
                    Next

                ElseIf ts.OutdoorUnitDivision.ActualCapacityCancel Then

                    ' The cancelled layout only labels units. No figures from calc are written in
                    ' this branch.
                    row = 4
                    For Each outU As DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                        ' Units without master data are skipped and do not advance row, so the
                        ' next unit takes their place.
                        If outU.Master Is Nothing Then Continue For
                        'ヘッダーの設定
                        For header As AActualCapacityHeaderColumns = AActualCapacityHeaderColumns.番号_図番 To AActualCapacityHeaderColumns.電気ヒータ
                            ' Column type and alignment are set again for each outdoor unit.
                            ' Setting them more than once gives the same result.
                            Select Case header
                                Case AActualCapacityHeaderColumns.冷暖房, AActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                    ' The cooling/heating label and air-condition columns hold
                                    ' composed text, so they are typed as String and centred.
                                    .Cols(header).DataType = GetType(String)
                                    .Cols(header).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                                Case AActualCapacityHeaderColumns.番号_図番
                                    .Cols(header).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                                Case AActualCapacityHeaderColumns.室名_品番
                                    .Cols(header).DataType = GetType(String)
                                    .Cols(header).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                            End Select
                            Select Case header
                                Case AActualCapacityHeaderColumns.番号_図番, AActualCapacityHeaderColumns.室名_品番, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                    ' Two-row range for the unit. Only the number and model
                                    ' columns get data here; the elevation and length columns stay
                                    ' blank.
                                    _item = .GetCellRange(row, header, row + 1, header)
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                                    If header = AActualCapacityHeaderColumns.番号_図番 Then
                                        _item.Data = outU.DrawingNumber
                                    ElseIf header = AActualCapacityHeaderColumns.室名_品番 Then
                                        _item.Data = outU.Master.ModelName
                                    End If

                                    'セル結合
                                    .MergedRanges.Add(_item)
                                Case Else
                                    ' ch adds an offset to row, so the cooling key picks the
                                    ' unit's upper (cyan) row and the heating key the row below
                                    ' (yellow).
                                    For ch = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        _item = .GetCellRange(row + ch, header)
                                        If ch = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        borderColor()

                                        If header = AActualCapacityHeaderColumns.冷暖房 Then
                                            ' The label text comes from resource offset 11 for
                                            ' cooling and the next offset for heating, keeping the
                                            ' same key order as the rows.
                                            .Item(row + ch, header) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + ch)
                                        ElseIf header = AActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Then
                                            ' Unit placeholder only: the degree and percent signs
                                            ' padded with spaces, without temperature or humidity
                                            ' values.
                                            Dim tmp As String = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                                            .Item(row + ch, header) = tmp
                                        End If
                                    Next
                            End Select
                        Next

                        'データ設定
                        row += 2
                    Next

                    '行データ設定
                    For Each inU As DocumentObjects.IndoorUnit In ts.IndoorUnits
                        ' Indoor units follow right after the outdoor rows and use the same
                        ' two-row pattern.
                        If inU.Master Is Nothing Then Continue For
                        'ヘッダーの設定
                        For header As AActualCapacityHeaderColumns = AActualCapacityHeaderColumns.番号_図番 To AActualCapacityHeaderColumns.電気ヒータ
                            Select Case header
                                Case AActualCapacityHeaderColumns.番号_図番, AActualCapacityHeaderColumns.室名_品番, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                    _item = .GetCellRange(row, header, row + 1, header)
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                                    If header = AActualCapacityHeaderColumns.番号_図番 Then
                                        ' The number cell shows the unit's zero-based IndexOf plus
                                        ' one in parentheses, with the drawing number on the next
                                        ' line. For example, IndexOf 2 gives "(3)".
                                        _item.Data = "(" + (inU.IndexOf + 1).ToString + ")" & vbCrLf & inU.DrawingNumber
                                    ElseIf header = AActualCapacityHeaderColumns.室名_品番 Then
                                        ' Room name and model name go in one merged cell, on two
                                        ' lines.
                                        _item.Data = inU.RoomName & vbCrLf & inU.Master.ModelName
                                    End If

                                    'セル結合
                                    .MergedRanges.Add(_item)
                                Case Else
                                    For ch = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                        _item = .GetCellRange(row + ch, header)
                                        If ch = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If
                                        borderColor()

                                        If header = AActualCapacityHeaderColumns.冷暖房 Then
                                            .Item(row + ch, header) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + ch)
                                        ElseIf header = AActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Then
                                            Dim tmp As String = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                                            .Item(row + ch, header) = tmp
                                        End If
                                    Next
                            End Select
                        Next

                        'データ設定
                        row += 2
                    Next
                Else

                    ' The full layout starts at the same first data row as the other branches.
                    row = 4
                    ' Passed to SetAtype_OutdoorUnit. It is True only if no set unit has been
                    ' drawn.
                    Dim first As Boolean = True

                    'セットの設定
                    If ts.SetOutdoorUnit IsNot Nothing Then
                        ' The set unit exists only as master data on the system, so it is wrapped
                        ' in a temporary OutdoorUnit to reuse the same outdoor row routine.
                        Dim tmpOut As New DocumentObjects.OutdoorUnit
                        tmpOut.Master = ts.SetOutdoorUnit
                        ' The set unit always goes first and gets True. The two extra rows added
                        ' to the count at the top are for it.
                        SetAtype_OutdoorUnit(calc, ts, tmpOut, row, True)
                        first = False

                        ' Moves past the set unit's pair, so the listed outdoor units start two
                        ' rows lower.
                        row += 2
                    End If

                    '行データ設定
                    For Each outU As DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                        ' Outdoor units without master data are skipped and leave no rows.
                        If outU.Master Is Nothing Then Continue For
                        ' first is not changed inside this loop, so every listed outdoor unit gets
                        ' the same value: True when there is no set unit, False after one.
                        SetAtype_OutdoorUnit(calc, ts, outU, row, first)

                        'データ設定
                        row += 2
                    Next

                    '行データ設定
                    For Each inU As DocumentObjects.IndoorUnit In ts.IndoorUnits
                        ' The indoor loop works like the one in the cancelled layout, but here it
                        ' writes the calculated figures.
                        If inU.Master Is Nothing Then Continue For
                        'ヘッダーの設定
                        For header As AActualCapacityHeaderColumns = AActualCapacityHeaderColumns.番号_図番 To AActualCapacityHeaderColumns.電気ヒータ

                            ' cancel is decided per column. It can only become True when the
                            ' system's IsCancelActualCapacity flag is set.
                            Dim cancel As Boolean = False
                            ' When cancelled, every column in the list below is styled but left
                            ' empty.
                            If ts.IsCancelActualCapacity Then
                                cancel = True
                                Select Case header
                                    ' Columns not in this list, such as number, room/model and the
                                    ' cooling/heating label, still get their values in the branch
                                    ' below. Some members appear twice in the list, which does not
                                    ' change the match.
                                    Case AActualCapacityHeaderColumns.定格能力, AActualCapacityHeaderColumns.空気条件による能力補正_空気条件,
                                        AActualCapacityHeaderColumns.機種による能力補正係数, AActualCapacityHeaderColumns.空気条件による能力補正_補正係数, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長,
                                        AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_補正係数, AActualCapacityHeaderColumns.空気条件による能力補正_補正係数,
                                        AActualCapacityHeaderColumns.機種による能力補正係数, AActualCapacityHeaderColumns.補正能力_kW, AActualCapacityHeaderColumns.実能力_kW,
                                        AActualCapacityHeaderColumns.補正能力_kcal_h, AActualCapacityHeaderColumns.実能力_kcal_h,
                                        AActualCapacityHeaderColumns.配管相当長による能力補正_補正係数, AActualCapacityHeaderColumns.室内外補正能力比による補正係数,
                                        AActualCapacityHeaderColumns.電気ヒータ
                                    ' Any column not listed keeps its normal content even though
                                    ' actual capacity is cancelled.
                                    Case Else
                                        cancel = False
                                End Select
                            End If

                            ' Number and room/model are not in the cancel list, so in this branch
                            ' the merged case matches only elevation and equivalent length.
                            If cancel Then
                                Select Case header
                                    ' The range is still merged so the cancelled unit keeps the
                                    ' same two-row layout as the other units.
                                    Case AActualCapacityHeaderColumns.番号_図番, AActualCapacityHeaderColumns.室名_品番, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                        _item = .GetCellRange(row, header, row + 1, header)
                                        _item.StyleNew.BackColor = Color.White
                                        borderColor()

                                        'セル結合
                                        .MergedRanges.Add(_item)
                                    ' Cancelled per-row cells: cyan for the cooling row, yellow
                                    ' for the heating row, both empty.
                                    Case Else
                                        _item = .GetCellRange(row, header)
                                        _item.StyleNew.BackColor = Color.LightCyan
                                        borderColor()

                                        _item = .GetCellRange(row + 1, header)
                                        _item.StyleNew.BackColor = Color.LightYellow
                                        borderColor()
                                End Select

                            Else
                                ' Normal indoor layout. Values are looked up in
                                ' calc.IndoorUnitCalcResult by the unit's Key.
                                Select Case header
                                    Case AActualCapacityHeaderColumns.番号_図番, AActualCapacityHeaderColumns.室名_品番, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                        _item = .GetCellRange(row, header, row + 1, header)
                                        _item.StyleNew.BackColor = Color.White
                                        borderColor()
                                        Select Case header
                                            Case AActualCapacityHeaderColumns.番号_図番
                                                _item.Data = "(" + (inU.IndexOf + 1).ToString + ")" & vbCrLf & inU.DrawingNumber
                                            Case AActualCapacityHeaderColumns.室名_品番
                                                _item.Data = inU.RoomName & vbCrLf & inU.Master.ModelName
                                            Case AActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                                                ' Elevation and equivalent length are shown once per
                                                ' unit across both rows. The length shown is the
                                                ' cooling equivalent length.
                                                _item.Data = calc.IndoorUnitCalcResult(inU.Key).Elevation.ToString(ConvertFormat("0.0"))
                                            Case AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                                ' Formats that pass through ConvertFormat, like
                                                ' "0.0" here, can be adjusted elsewhere.
                                                ' Coefficients and kcal/h values below use fixed
                                                ' format strings.
                                                _item.Data = calc.IndoorUnitCalcResult(inU.Key).EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                        End Select

                                        'セル結合
                                        .MergedRanges.Add(_item)
                                    Case Else
                                        ' Each per-row value is read with ch as its index, so the
                                        ' same result field gives the cooling figure in the upper
                                        ' row and the heating figure in the lower one.
                                        For ch = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                            _item = .GetCellRange(row + ch, header)
                                            If ch = CoolHeatKeys.冷房 Then
                                                _item.StyleNew.BackColor = Color.LightCyan
                                            Else
                                                _item.StyleNew.BackColor = Color.LightYellow
                                            End If
                                            borderColor()

                                            Select Case header
                                                Case AActualCapacityHeaderColumns.冷暖房
                                                    ' Same resource label as the cancelled layout,
                                                    ' offset 11 plus ch.
                                                    .Item(row + ch, header) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + ch)
                                                Case AActualCapacityHeaderColumns.定格能力
                                                    ' The rated capacity per mode, with thousands
                                                    ' separators and one decimal, so 12345.67 shows as
                                                    ' "12,345.7".
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).RatedCapacity(ch).ToString(ConvertFormat("#,##0.0"))
                                                Case AActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                    ' Summer dry-bulb and humidity go with cooling,
                                                    ' winter with heating. For example, 27 and 47 give
                                                    ' "27.0" plus the degree text, a space, then "47"
                                                    ' plus the percent text.
                                                    Dim tmp As String = If(ch = CoolHeatKeys.冷房, inU.Temperature.DB.Summer, inU.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                                    tmp = tmp & _root.TextManager.GetText(TextResourceKeys.度) & " "
                                                    tmp = tmp & If(ch = CoolHeatKeys.冷房, inU.Temperature.RH.Summer, inU.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                                    tmp = tmp & _root.TextManager.GetText(TextResourceKeys.Percent)
                                                    .Item(row + ch, header) = tmp
                                                ' There is no branch body for this column, so its
                                                ' cells keep only their colour and border.
                                                Case AActualCapacityHeaderColumns.機種による能力補正係数
                                                    'ラインナップ
                                                Case AActualCapacityHeaderColumns.空気条件による能力補正_補正係数
                                                    ' Coefficients are shown with two decimals, so
                                                    ' 0.9634 becomes "0.96".
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).CapaEstimationByTemp(ch).ToString("0.00")
                                                Case AActualCapacityHeaderColumns.配管相当長による能力補正_補正係数
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).CapaEstimationByLength(ch).ToString("0.00")
                                                Case AActualCapacityHeaderColumns.補正能力_kW
                                                    ' The corrected kW value has two decimals. The
                                                    ' kcal/h figure below is rounded to a whole number
                                                    ' with separators.
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).EstimationCapa_kw(ch).ToString(ConvertFormat("#,##0.00"))
                                                Case AActualCapacityHeaderColumns.補正能力_kcal_h
                                                    ' kcal/h uses a fixed format, unlike kW which goes
                                                    ' through ConvertFormat.
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).EstimationCapa_kcal(ch).ToString("#,##0")
                                                Case AActualCapacityHeaderColumns.室内外補正能力比による補正係数
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).CapaEstimationByInOut(ch).ToString("0.00")
                                                Case AActualCapacityHeaderColumns.実能力_kW
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).ActualCapacity_kw(ch).ToString(ConvertFormat("#,##0.00"))
                                                Case AActualCapacityHeaderColumns.実能力_kcal_h
                                                    .Item(row + ch, header) = calc.IndoorUnitCalcResult(inU.Key).ActualCapacity_kcal(ch).ToString("#,##0")
                                                Case AActualCapacityHeaderColumns.電気ヒータ
                                                    ' The heater value appears only in the heating row
                                                    ' and only when the master heater capacity is
                                                    ' positive. For example, 2.5 shows "2.50" and 0
                                                    ' leaves the cell empty.
                                                    If (ch = CoolHeatKeys.暖房) And inU.Master.HeaterCapacity > 0 Then
                                                        .Item(row + ch, header) = inU.Master.HeaterCapacity.ToString(ConvertFormat("0.00"))
                                                    End If
                                            End Select
                                        Next
                                End Select

                            End If
                        Next

                        'データ設定
                        row += 2
                    Next

                End If

            End With
            ' Turns painting back on so the rebuilt rows are shown. This method never sets Redraw
            ' to False itself.
            Me.actualCapacityOfIndoorUnitC1FlexGrid.Redraw = True
        End Sub

#End Region
    End Class
End Namespace
