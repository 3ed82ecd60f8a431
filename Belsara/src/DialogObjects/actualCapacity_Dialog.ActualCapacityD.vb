' Fills the indoor-unit actual-capacity grid for one tubing system, laying every unit out as a
' pair of rows: the first for cooling and the second for heating, under four fixed header rows.
' Three layouts are chosen by the input: one blank placeholder pair when there is no tubing
' system; captions only when the system's actual-capacity calculation is cancelled; and otherwise
' full results. In the full layout, outdoor-unit rows are delegated to SetDtype_OutdoorUnit, and
' indoor-unit rows are read from the calculation result keyed by each indoor unit's Key. The row
' cursor advances by two per listed unit in every branch, so the listing order must match the row
' count set at the top.
Imports Talvato

Namespace DialogObjects
Partial Class actualCapacity_Dialog
    Inherits Belsara.DialogObjects.DialogBase

    ''' <summary>
    ''' Writes straight into actualCapacityOfIndoorUnitC1FlexGrid and the shared _item/_item2
    ''' cell-range fields, so it must run on the UI thread that owns the grid; calc is read only in
    ''' the full-results branch.
    ''' </summary>
    Private Sub SetDtypeActualCapacity(ByVal ts As DocumentObjects.TubingSystem, ByVal calc As DocumentObjects.CalculationActualCapacity)
        With actualCapacityOfIndoorUnitC1FlexGrid
            ' Fourteen columns; every column loop below runs from the first header column up to 13
            ' to cover them all.
            .Cols.Count = 14
            ' Two rows per unit after the four header rows, plus a pair for the set outdoor unit
            ' when one exists; e.g. a set unit, 2 outdoor and 3 indoor units give 4 + (2 + 3) * 2
            ' + 2 = 16 rows, with data in rows 4 to 15.
            .Rows.Count = If(ts Is Nothing, 4 + 2, 4 + (ts.OutdoorUnits.Count + ts.IndoorUnits.Count) * 2 + If(ts.SetOutdoorUnit Is Nothing, 0, 2))
            ' Rows 0 to 3 stay as frozen headers, which is why every branch starts writing at row
            ' 4.
            .Rows.Fixed = 4
            ' With Custom merging only the ranges explicitly added to MergedRanges are merged, so
            ' each two-row cell below must be registered by hand.
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom


            ' No tubing system: one empty pair in rows 4 and 5 shows the row styling without data.
            If ts Is Nothing Then
                For column As DActualCapacityHeaderColumns = DActualCapacityHeaderColumns.番号_図番 To 13
                    Select Case column
                        ' Identification and the two piping-length columns hold one value per
                        ' unit, so they span both rows of the pair and stay white.
                        Case DActualCapacityHeaderColumns.番号_図番, DActualCapacityHeaderColumns.室名_品番, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                            _item = .GetCellRange(4, column, 5, column)
                            _item.Data = ""
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                            .MergedRanges.Add(_item)
                        ' Every other column is split into a cooling cell (light cyan) over a
                        ' heating cell (light yellow).
                        Case Else
                            _item = .GetCellRange(4, column)
                            _item.Data = ""
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            ' The heating cell gets its border set inline on _item2 instead of
                            ' through borderColor.
                            _item2 = .GetCellRange(5, column)
                            _item2.Data = ""
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Both
                    End Select
                Next

            ElseIf ts.IsCancelActualCapacity Then


                ' Cancelled calculation: units are listed with their identification and row
                ' captions only, without any computed figures.
                Dim rowIndex As Integer = 4
                ' Collects the outdoor rows in display order so that the set unit, when present,
                ' always takes the first pair.
                Dim listedOutdoorUnits As New System.Collections.Generic.List(Of DocumentObjects.OutdoorUnit)
                If ts.SetOutdoorUnit IsNot Nothing Then
                    ' The set unit exists only as a master record, so it is wrapped in a new
                    ' OutdoorUnit to be handled like the other outdoor units.
                    Dim setUnit As New DocumentObjects.OutdoorUnit
                    setUnit.Master = ts.SetOutdoorUnit
                    listedOutdoorUnits.Add(setUnit)
                End If
                For Each outdoorUnit As DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                    ' Units without a master record are skipped and consume no row pair.
                    If outdoorUnit.Master Is Nothing Then Continue For
                    listedOutdoorUnits.Add(outdoorUnit)
                Next
                For Each outdoorUnit As DocumentObjects.OutdoorUnit In listedOutdoorUnits
                    ' Column data type and alignment are applied for every unit, though they only
                    ' depend on the column, so repeating them is harmless.
                    For column As DActualCapacityHeaderColumns = DActualCapacityHeaderColumns.番号_図番 To 13
                        Select Case column
                            Case DActualCapacityHeaderColumns.室名_品番
                                .Cols(column).DataType = GetType(String)
                                .Cols(column).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                            Case DActualCapacityHeaderColumns.番号_図番
                                .Cols(column).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
                            Case DActualCapacityHeaderColumns.冷暖房, DActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                .Cols(column).DataType = GetType(String)
                                .Cols(column).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                        End Select

                        ' Second pass over the same column: builds the cells and fills in the
                        ' identification text for the unit.
                        Select Case column
                            Case DActualCapacityHeaderColumns.番号_図番, DActualCapacityHeaderColumns.室名_品番, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                                _item = .GetCellRange(rowIndex, column, rowIndex + 1, column)
                                _item.StyleNew.BackColor = Color.White
                                borderColor()
                                If column = DActualCapacityHeaderColumns.番号_図番 Then
                                    _item.Data = outdoorUnit.DrawingNumber
                                ElseIf column = DActualCapacityHeaderColumns.室名_品番 Then
                                    _item.Data = outdoorUnit.Master.ModelName
                                End If
                                .MergedRanges.Add(_item)
                            Case Else
                                ' y walks the two rows of the pair; the row whose key equals 冷房 is
                                ' coloured cyan and the other yellow.
                                For y As CoolHeatKeys = 0 To 1
                                    _item = .GetCellRange(rowIndex + y, column)
                                    If y = CoolHeatKeys.冷房 Then
                                        _item.StyleNew.BackColor = Color.LightCyan
                                    Else
                                        _item.StyleNew.BackColor = Color.LightYellow
                                    End If

                                    borderColor()
                                    If column = DActualCapacityHeaderColumns.冷暖房 Then
                                        ' Row captions come from the Spread text resources at
                                        ' offsets 11 and 12, one per row of the pair.
                                        .Item(rowIndex + y, column) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + y)
                                    ElseIf column = DActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Then
                                        ' With no calculated temperature or humidity, only the
                                        ' degree and percent units are shown, padded with spaces
                                        ' where the figures would sit.
                                        Dim str As String = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                                        .Item(rowIndex + y, column) = str
                                    End If
                                Next
                        End Select
                    Next
                    ' Moves to the next pair; skipping this would overwrite the unit just drawn.
                    rowIndex = rowIndex + 2
                Next

                ' Indoor units follow every outdoor row, using the same two-row layout as the
                ' outdoor units.
                For Each indoorUnit As DocumentObjects.IndoorUnit In ts.IndoorUnits
                    If indoorUnit.Master Is Nothing Then Continue For
                    For column As DActualCapacityHeaderColumns = DActualCapacityHeaderColumns.番号_図番 To 13
                        Select Case column
                            Case DActualCapacityHeaderColumns.番号_図番, DActualCapacityHeaderColumns.室名_品番, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                                _item = .GetCellRange(rowIndex, column, rowIndex + 1, column)
                                _item.StyleNew.BackColor = Color.White
                                borderColor()
                                If column = DActualCapacityHeaderColumns.番号_図番 Then
                                    ' Numbering is one-based from the unit's IndexOf, e.g. IndexOf
                                    ' 0 gives "(1)" above the drawing number.
                                    _item.Data = "(" & (indoorUnit.IndexOf + 1).ToString & ")" & vbCrLf & indoorUnit.DrawingNumber
                                ElseIf column = DActualCapacityHeaderColumns.室名_品番 Then
                                    _item.Data = indoorUnit.RoomName & vbCrLf & indoorUnit.Master.ModelName
                                End If
                                .MergedRanges.Add(_item)
                            Case Else
                                For y As CoolHeatKeys = 0 To 1
                                    _item = .GetCellRange(rowIndex + y, column)
                                    If y = CoolHeatKeys.冷房 Then
                                        _item.StyleNew.BackColor = Color.LightCyan
                                    Else
                                        _item.StyleNew.BackColor = Color.LightYellow
                                    End If

                                    borderColor()
                                    If column = DActualCapacityHeaderColumns.冷暖房 Then
                                        .Item(rowIndex + y, column) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + y)
                                    ElseIf column = DActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Then
                                        Dim str As String = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                                        .Item(rowIndex + y, column) = str
                                    End If
                                Next
                        End Select
                    Next
                    rowIndex = rowIndex + 2
                Next
            Else
                ' Full results: outdoor pairs are drawn by SetDtype_OutdoorUnit, and indoor pairs
                ' are filled from calc here.
                Dim rowIndex As Integer = 4
                ' One-based count of outdoor units drawn, passed on to SetDtype_OutdoorUnit; e.g.
                ' a set unit is 1 and the next outdoor unit is 2.
                Dim indexCounter As Integer = 0
                ' Passed to the ordinary outdoor units: it stays True when there is no set unit
                ' and becomes False once a set unit has been drawn.
                Dim isSetUnit As Boolean = True
                If ts.SetOutdoorUnit IsNot Nothing Then
                    indexCounter = indexCounter + 1
                    Dim outdoorUnit As New DocumentObjects.OutdoorUnit
                    outdoorUnit.Master = ts.SetOutdoorUnit
                    ' The set unit is always drawn first, in rows 4 and 5, and always with True.
                    Call SetDtype_OutdoorUnit(calc, ts, outdoorUnit, rowIndex, True, indexCounter)
                    isSetUnit = False
                    rowIndex = rowIndex + 2
                End If

                ' Outdoor units without a master record are skipped without taking a number or a
                ' row pair.
                For Each outdoorUnit As DocumentObjects.OutdoorUnit In ts.OutdoorUnits
                    If outdoorUnit.Master Is Nothing Then Continue For
                    indexCounter = indexCounter + 1
                    ' rowIndex is passed by value here, so the caller still advances it by two
                    ' afterwards.
                    SetDtype_OutdoorUnit(calc, ts, outdoorUnit, rowIndex, isSetUnit, indexCounter)
                    rowIndex = rowIndex + 2
                Next

                For Each indoorUnit As DocumentObjects.IndoorUnit In ts.IndoorUnits
                    If indoorUnit.Master Is Nothing Then Continue For
                    For column As DActualCapacityHeaderColumns = DActualCapacityHeaderColumns.番号_図番 To 13
                        ' cancelFlg decides per column whether the cell is only styled or also
                        ' filled.
                        Dim cancelFlg As Boolean = False
                        ' While the system is marked cancelled, the listed calculated columns are
                        ' flagged, and the identification, caption and outdoor-temperature columns
                        ' fall through to Case Else and are filled as usual.
                        If ts.IsCancelActualCapacity Then
                            cancelFlg = True
                            Select Case column
                                Case DActualCapacityHeaderColumns.定格能力, DActualCapacityHeaderColumns.空気条件による能力補正_空気条件, DActualCapacityHeaderColumns.空気条件による能力補正_補正係数, DActualCapacityHeaderColumns.空気条件による能力補正_補正能力, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, DActualCapacityHeaderColumns.配管相当長による能力補正_補正係数, DActualCapacityHeaderColumns.配管相当長による能力補正_補正能力, DActualCapacityHeaderColumns.実能力_kW, DActualCapacityHeaderColumns.実能力_kcal_h, DActualCapacityHeaderColumns.電気ヒータ
                                Case Else
                                    cancelFlg = False
                            End Select
                        End If
                        ' Flagged columns get the same colours and merges as filled ones, but no
                        ' data.
                        If cancelFlg Then
                            Select Case column
                                Case DActualCapacityHeaderColumns.番号_図番, DActualCapacityHeaderColumns.室名_品番, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                    _item = .GetCellRange(rowIndex, column, rowIndex + 1, column)
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                                    .MergedRanges.Add(_item)
                                Case Else
                                    _item = .GetCellRange(rowIndex, column)
                                    _item.StyleNew.BackColor = Color.LightCyan
                                    borderColor()
                                    _item = .GetCellRange(rowIndex + 1, column)
                                    _item.StyleNew.BackColor = Color.LightYellow
                                    borderColor()
                            End Select
                        Else
                            Select Case column
                                Case DActualCapacityHeaderColumns.番号_図番, DActualCapacityHeaderColumns.室名_品番, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                    _item = .GetCellRange(rowIndex, column, rowIndex + 1, column)
                                    _item.StyleNew.BackColor = Color.White
                                    borderColor()
                                    Select Case column
                                        Case DActualCapacityHeaderColumns.番号_図番
                                            ' Same "(n)" plus drawing-number format as in the
                                            ' cancelled layout, so numbering matches between the
                                            ' two views.
                                            _item.Data = "(" & (indoorUnit.IndexOf + 1).ToString & ")" & vbCrLf & indoorUnit.DrawingNumber
                                        Case DActualCapacityHeaderColumns.室名_品番
                                            _item.Data = indoorUnit.RoomName & vbCrLf & indoorUnit.Master.ModelName
                                        Case DActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                                            ' Elevation is one value per indoor unit, shown with
                                            ' one decimal in the merged cell.
                                            _item.Data = calc.IndoorUnitCalcResult(indoorUnit.Key).Elevation.ToString(ConvertFormat("0.0"))
                                        Case DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                                            ' The equivalent length shown in the merged cell is
                                            ' the cooling entry of the result's default indexer;
                                            ' no separate heating length is displayed.
                                            Dim resultText As String = calc.IndoorUnitCalcResult(indoorUnit.Key)(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                            _item.Data = resultText
                                    End Select
                                    .MergedRanges.Add(_item)
                                Case Else
                                    ' Per-row values below are indexed by y, so the cooling and
                                    ' heating figures come from the same result arrays.
                                    For y As CoolHeatKeys = 0 To 1
                                        _item = .GetCellRange(rowIndex + y, column)
                                        If y = CoolHeatKeys.冷房 Then
                                            _item.StyleNew.BackColor = Color.LightCyan
                                        Else
                                            _item.StyleNew.BackColor = Color.LightYellow
                                        End If

                                        borderColor()
                                        Select Case column
                                            Case DActualCapacityHeaderColumns.冷暖房
                                                .Item(rowIndex + y, column) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + y)
                                            Case DActualCapacityHeaderColumns.定格能力
                                                ' The rated capacity keeps a thousands separator and
                                                ' one decimal, e.g. 12345.67 becomes "12,345.7".
                                                .Item(rowIndex + y, column) = calc.IndoorUnitCalcResult(indoorUnit.Key).RatedCapacity(y).ToString(ConvertFormat("#,##0.0"))
                                            Case DActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                                                Dim str As String
                                                ' Shows the indoor dry-bulb temperature as summer on
                                                ' the cooling row and winter on the heating row,
                                                ' followed by the relative humidity as a whole
                                                ' number, e.g. "27.0°C 47%" with the unit texts from
                                                ' resources.
                                                str = If(y = CoolHeatKeys.冷房, indoorUnit.Temperature.DB.Summer.ToString(ConvertFormat("0.0")), indoorUnit.Temperature.DB.Winter.ToString(ConvertFormat("0.0")))
                                                str = str & _root.TextManager.GetText(TextResourceKeys.度) & " "
                                                str = str & If(y = CoolHeatKeys.冷房, indoorUnit.Temperature.RH.Summer.ToString(ConvertFormat("0")), indoorUnit.Temperature.RH.Winter.ToString(ConvertFormat("0")))
                                                str = str & _root.TextManager.GetText(TextResourceKeys.Percent)
                                                .Item(rowIndex + y, column) = str
                                            Case DActualCapacityHeaderColumns.空気条件による能力補正_補正係数
                                                ' Correction factors and the corrected capacity are
                                                ' shown with two decimals without passing through
                                                ' ConvertFormat.
                                                .Item(rowIndex + y, column) = calc.IndoorUnitCalcResult(indoorUnit.Key).CapaEstimationByTemp(y).ToString("0.00")
                                            Case DActualCapacityHeaderColumns.空気条件による能力補正_補正能力
                                                .Item(rowIndex + y, column) = calc.IndoorUnitCalcResult(indoorUnit.Key).RevisionCapacity(y).ToString("0.00")
                                            Case DActualCapacityHeaderColumns.配管相当長による能力補正_補正係数
                                                .Item(rowIndex + y, column) = calc.IndoorUnitCalcResult(indoorUnit.Key).CapaEstimationByLength(y).ToString("0.00")
                                            Case DActualCapacityHeaderColumns.配管相当長による能力補正_補正能力
                                            Case DActualCapacityHeaderColumns.電気ヒータ
                                                ' The electric heater value appears only on the
                                                ' heating row and only for a positive
                                                ' HeaterCapacity; otherwise the cell stays empty.
                                                If y = CoolHeatKeys.暖房 And indoorUnit.Master.HeaterCapacity > 0 Then
                                                    .Item(rowIndex + y, column) = indoorUnit.Master.HeaterCapacity.ToString(ConvertFormat("0.00"))
                                                End If

                                            Case DActualCapacityHeaderColumns.実能力_kW
                                                ' Actual capacity is shown in kW with two decimals,
                                                ' and in kcal/h in the next column as a whole number
                                                ' with thousands separators.
                                                .Item(rowIndex + y, column) = calc.IndoorUnitCalcResult(indoorUnit.Key).ActualCapacity_kw(y).ToString(ConvertFormat("#,##0.00"))
                                            Case DActualCapacityHeaderColumns.実能力_kcal_h
                                                .Item(rowIndex + y, column) = calc.IndoorUnitCalcResult(indoorUnit.Key).ActualCapacity_kcal(y).ToString("#,##0")
                                        End Select
                                    Next
                            End Select
                        End If
                    Next
                    ' Advances past this indoor unit's pair so the next unit starts on a fresh
                    ' pair of rows.
                    rowIndex = rowIndex + 2
                Next

            End If


        End With
        ' Re-enables drawing once all styles, values and merges are in place, so the grid repaints
        ' in one pass.
        actualCapacityOfIndoorUnitC1FlexGrid.Redraw = True
    End Sub

End Class
End Namespace
