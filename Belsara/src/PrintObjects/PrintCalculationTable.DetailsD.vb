' Prints one tubing system's block of the actual-capacity calculation table onto a page and
' reports whether all of it fit. The function runs the system calculation once and writes the
' system name. On the first pass for the system, it also writes a column of capacity totals using
' a local Y. It then prints outdoor rows through SetOutdoorUnit_能力計算DLL and two-line indoor rows
' that advance the shared _currentY. The class fields _OutdoorIndex and _IndoorIndex are used as
' loop variables, so when space runs out they hold the first unprinted unit and a later call
' resumes from there. Column lines and the outer frame are drawn on every call that passes the
' first space check, including partial ones.
Option Strict Off
Option Explicit On

Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects

Namespace PrintObjects
    Partial Friend Class PrintCalculationTable
        Inherits PrintDocumentBase

        '印刷指定範囲

        '現在の印刷位置Y
        ' 通常テキスト幅
        ' 通常テキスト高さ
        ' 通常テキスト上部空Ｙ
        ' 表の閉じ位置
        ' 室外機データインデックス
        ' 室内機データインデックス
        '項目種別による全列リストの作成

        ''' <summary>実能力計算表の書式に合わせた室内機のデータを印刷する関数。</summary>
        ''' <param name="e">ページイベント情報。</param>
        ''' <remarks>能力計算DLLで実能力を計算し、印刷します。</remarks>
        Private Function SetActualCapacityOfIndoorAndOutdoorUnitsDetails_能力計算DLL(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal ts As TubingSystem) As Boolean
            ' One calculation result feeds the totals column, the outdoor helper and every indoor
            ' cell, so all printed figures for the system come from the same run.
            Dim cacResult As CalculationActualCapacity

            ' The calculation runs before the space check, so it is repeated on a call that prints
            ' nothing and again on each continuation call.
            cacResult = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)

            Dim retValue As Boolean = True

            Dim g As Graphics = e.Graphics

            ' Local copy of the table's top edge; the vertical column lines at the end are drawn
            ' from here down to the final _currentY.
            Dim currentTableTopLine As Single
            Dim currentTableXsPosition As Single

            Dim stTemp As String = ""
            Dim currentY As Single
            Dim rowIndex As Integer
            Dim rowProcessed As Integer
            ' Despite its name, this flag is set when an outdoor row has been printed, and it
            ' decides whether a separator rule goes between the outdoor and indoor rows.
            Dim oneIndoorProcessed As Boolean
            ' Set only when the totals column was printed; it forces the table to be tall enough
            ' to enclose that column.
            Dim capacitySummaryPrinted As Boolean
            ' Row allowance shared by the entry space check and the minimum table height below.
            Dim areaRowsMax As Integer

            currentTableTopLine = _currentY
            currentTableXsPosition = 0
            rowIndex = 0
            rowProcessed = 0
            oneIndoorProcessed = False
            capacitySummaryPrinted = False
            currentY = 0.0!
            ' With areaRowsMax 16, the entry check below needs 20 font heights; for a font height
            ' of 10, that is 200 units between _currentY and the bottom of the draw area.
            areaRowsMax = 16


            ' Returning False here draws nothing and leaves both unit indices untouched, so the
            ' caller can retry the same system on a fresh page.
            If _currentY + (_normalFontHeight * (areaRowsMax + 4)) > _drawArea.Bottom Then
                Return False
            End If

            '能力相当長早見表のセット
            _currentTableTopLine = _currentY
            ' The local currentY drives only the name and totals column; _currentY stays at the
            ' table top, so the unit rows start level with the system name in other columns.
            currentY = _currentY + _normalFontTopSpace

            '系統名の印刷（ダブル幅でセンタリングはしない）
            stTemp = "[" & (ts.IndexOf + 1).ToString("00") & "] " & ts.Text
            ' The name is indented half a character and clipped to the system-name column with
            ' character trimming, so a long name is cut rather than drawn over neighbouring
            ' columns.
            Dim RCTangle2 As New RectangleF(_colsD(DColKeys.系統名).Left + (_normalFontWidth / 2), currentY, _colsD(DColKeys.系統名).Width - (_normalFontWidth / 2), _normalFontHeight)
            Dim SF As New StringFormat
            SF.Trimming = StringTrimming.Character
            g.DrawString(stTemp, _normalFont, Brushes.Black, RCTangle2, SF)
            SF.Dispose()


            '外部入力が空なら計算表右側に能力・必要能力を計算結果で印字する
            If _OutdoorIndex = 0 Then
                ' Advancing two lines leaves one blank line between the system name and the totals
                ' heading.
                currentY = currentY + (_normalFontHeight * 2)

                stTemp = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 37)
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                ' The system's own cooling figure is read through its default indexer and
                ' formatted with two decimals via ConvertFormat; the heating line below does the
                ' same with the heating key.
                stTemp = _root.TextManager.GetFormattedText(51353, ts(CoolHeatKeys.冷房).ToString(Talvato.SpgGlobalModule.ConvertFormat("0.00")))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                stTemp = _root.TextManager.GetFormattedText(51354, ts(CoolHeatKeys.暖房).ToString(Talvato.SpgGlobalModule.ConvertFormat("0.00")))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                stTemp = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 38)
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                Dim subTotalIndoor_RatedCapacity As Decimal = 0D

                ' With no indoor units the sum stays 0 and prints as 0.00. Units without a model
                ' have no entry in IndoorUnitCalcResult and are skipped.
                For i As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                    subTotalIndoor_RatedCapacity += cacResult.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).RatedCapacity(CoolHeatKeys.冷房)
                Next i
                stTemp = _root.TextManager.GetFormattedText(51339, subTotalIndoor_RatedCapacity.ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format)))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                ' Same summation as the cooling loop above, with the heating key; units without a
                ' model are skipped for the same reason.
                Dim subTotalIndoor_RatedCapacityHeat As Decimal = 0D

                For i As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                    subTotalIndoor_RatedCapacityHeat += cacResult.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).RatedCapacity(CoolHeatKeys.暖房)
                Next i
                stTemp = _root.TextManager.GetFormattedText(51340, subTotalIndoor_RatedCapacityHeat.ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format)))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                ' The system's measure coefficient is printed with one decimal place.
                stTemp = _root.TextManager.GetFormattedText(51341, ts.MeasureCoefficient.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0")))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                stTemp = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 51)
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                Dim subTotalOutdoor_Capacity As Decimal = 0D
                Dim rowValue As Decimal = 0D

                'セットアウトを選択した場合の室外機能力の時に合計
                If Not (ts.SetOutdoorUnit Is Nothing) Then
                    If cacResult.SystemCalcResult(CoolHeatKeys.冷房) > 0D Then
                        subTotalOutdoor_Capacity = cacResult.SystemCalcResult(CoolHeatKeys.冷房) * cacResult.TotalOutdoorUnitResult.CapaEstimationByTemp(CoolHeatKeys.冷房) / 100D * _
                                                        cacResult.TotalOutdoorUnitResult.CapaEstimationByLength(CoolHeatKeys.冷房) / 100D * cacResult.TotalOutdoorUnitResult(CoolHeatKeys.冷房) / 100D
                    Else
                        subTotalOutdoor_Capacity = cacResult.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.冷房)
                    End If
                Else
                    ' Without a set outdoor unit, each outdoor unit contributes its own estimated
                    ' cooling kW. A unit whose key has no entry in OutdoorUnitCalcResults
                    ' contributes the total result's estimate instead, so the lookup never fails
                    ' on a missing key.
                    For i1 As Integer = 0 To ts.OutdoorUnits.Count - 1
                        Dim hasUnitResult As Boolean = cacResult.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(i1).Key)

                        If hasUnitResult Then
                            rowValue = cacResult.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(i1).Key).EstimationCapa_kw(CoolHeatKeys.冷房)
                        Else
                            rowValue = cacResult.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.冷房)
                        End If

                        subTotalOutdoor_Capacity += rowValue
                    Next i1
                End If

                stTemp = _root.TextManager.GetFormattedText(51339, subTotalOutdoor_Capacity.ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format)))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                Dim subTotalOutdoor_CapacityHeat As Decimal = 0D

                ' The heating total follows the cooling pattern but multiplies in a fourth
                ' percentage, the frost/defrost factor. Example: 32 × 100/100 × 90/100 × 100/100 ×
                ' 90/100 = 25.92.
                If Not (ts.SetOutdoorUnit Is Nothing) Then
                    If cacResult.SystemCalcResult(CoolHeatKeys.暖房) > 0D Then
                        subTotalOutdoor_CapacityHeat = cacResult.SystemCalcResult(CoolHeatKeys.暖房) * cacResult.TotalOutdoorUnitResult.CapaEstimationByTemp(CoolHeatKeys.暖房) / 100D * _
                                                            cacResult.TotalOutdoorUnitResult.CapaEstimationByLength(CoolHeatKeys.暖房) / 100D * cacResult.TotalOutdoorUnitResult(CoolHeatKeys.暖房) / 100D * _
                                                            cacResult.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.暖房) / 100D
                    Else
                        subTotalOutdoor_CapacityHeat = cacResult.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.暖房)
                    End If
                Else
                    ' Per-unit heating sum, with the same fallback to the total's estimate for
                    ' units lacking their own result.
                    For i1 As Integer = 0 To ts.OutdoorUnits.Count - 1
                        Dim hasUnitResult As Boolean = cacResult.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(i1).Key)

                        If hasUnitResult Then
                            rowValue = cacResult.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(i1).Key).EstimationCapa_kw(CoolHeatKeys.暖房)
                        Else
                            rowValue = cacResult.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.暖房)
                        End If

                        subTotalOutdoor_CapacityHeat += rowValue
                    Next i1
                End If

                stTemp = _root.TextManager.GetFormattedText(51340, subTotalOutdoor_CapacityHeat.ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format)))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                stTemp = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 50)
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight

                ' The actual-capacity totals add each modelled indoor unit's actual kW; the
                ' heating loop below mirrors this one. As above, units without a model are
                ' skipped.
                Dim subTotal_ActualCapacity_kw As Decimal = 0D

                For i As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                    subTotal_ActualCapacity_kw += cacResult.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).ActualCapacity_kw(CoolHeatKeys.冷房)
                Next i
                stTemp = _root.TextManager.GetFormattedText(51339, subTotal_ActualCapacity_kw.ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format)))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                currentY = currentY + _normalFontHeight


                Dim subTotal_ActualCapacityHeat_kw As Decimal = 0D

                For i As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                    subTotal_ActualCapacityHeat_kw += cacResult.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).ActualCapacity_kw(CoolHeatKeys.暖房)
                Next i
                stTemp = _root.TextManager.GetFormattedText(51340, subTotal_ActualCapacityHeat_kw.ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format)))
                g.DrawString(stTemp, _normalFont, Brushes.Black, _colsD(DColKeys.系統名).Left + _normalFontWidth, currentY)
                capacitySummaryPrinted = True

                ' The local Y is advanced here but not used again, because the table height is
                ' settled from _currentY and the summary flag.
                currentY = currentY + _normalFontHeight
            End If

            '外部入力はない。
            If ts.OutdoorUnits.Count = 0 Then
                rowProcessed = 1
            Else

                Dim headerProcessed As Boolean = False
                Dim fValueInOutdoor911AllSet As Boolean = False

                ' On the first pass with a set outdoor unit, a temporary OutdoorUnit wrapping that
                ' model is printed first with the header flag on. Later per-unit rows therefore
                ' see headerProcessed True and receive fValueInOutdoor911AllSet as True.
                If Not (ts.SetOutdoorUnit Is Nothing) And _OutdoorIndex = 0 Then

                    ' Each outdoor or indoor row reserves 8 font heights. Failing here leaves
                    ' retValue False, so neither unit loop runs, but the column lines and frame
                    ' are still drawn.
                    If _currentY + (_normalFontHeight * 8) > _drawArea.Bottom Then
                        retValue = False
                    Else
                        fValueInOutdoor911AllSet = True
                        Dim tmpOutdoor As New OutdoorUnit
                        tmpOutdoor.Master = ts.SetOutdoorUnit
                        SetOutdoorUnit_能力計算DLL(e, cacResult, ts, tmpOutdoor, True, fValueInOutdoor911AllSet)
                        headerProcessed = True
                        oneIndoorProcessed = True
                    End If

                End If

                If retValue Then

                    ' The field itself is the loop variable. On Exit For it keeps the index of the
                    ' unit that did not fit; after a full run it equals the unit count, which the
                    ' next system's call would see unless reset elsewhere.
                    For _OutdoorIndex = _OutdoorIndex To ts.OutdoorUnits.Count - 1

                        If _currentY + (_normalFontHeight * 8) > _drawArea.Bottom Then
                            retValue = False
                            Exit For
                        End If

                        Dim outdoor As OutdoorUnit = ts.OutdoorUnits.ItemAt(_OutdoorIndex)
                        ' Units without a model are passed over without printing. They do not
                        ' count toward the header, so the next modelled unit still gets the header
                        ' if none was printed yet.
                        If outdoor.Master Is Nothing Then Continue For
                        rowProcessed = rowProcessed + 1

                        '室外機データのセット
                        SetOutdoorUnit_能力計算DLL(e, cacResult, ts, outdoor, Not headerProcessed, fValueInOutdoor911AllSet)

                        headerProcessed = True
                        oneIndoorProcessed = True
                    Next
                End If

            End If

            '室内機データのセット
            If retValue Then

                ' The separator is drawn across the full table width one top-space below the
                ' outdoor rows, before the indoor rows start.
                If oneIndoorProcessed Then

                    _currentY = _currentY + _normalFontTopSpace
                    g.DrawLine(_linePen, _colsD(DColKeys.番号_図番).Left, _currentY, _colsD(DColKeys.実能力_kcal_h).Right, _currentY)
                End If

                ' 行数が０なら空行一つ
                If ts.IndoorUnits.Count = 0 Then
                    rowIndex = 1
                Else

                    ' This loop uses the same resume scheme as the outdoor loop: _IndoorIndex
                    ' keeps the unit that did not fit so the next call starts there. It is not
                    ' reached at all when the outdoor loop ran out of space.
                    For _IndoorIndex = _IndoorIndex To ts.IndoorUnits.Count - 1

                        If _currentY + (_normalFontHeight * 8) > _drawArea.Bottom Then
                            retValue = False
                            Exit For
                        End If

                        Dim indoor As IndoorUnit = ts.IndoorUnits.ItemAt(_IndoorIndex)
                        ' Indoor units without a model are skipped. Every lookup below reads
                        ' indoor.Master or the unit's calculation result, and both exist only for
                        ' modelled units.
                        If indoor.Master Is Nothing Then Continue For

                        rowIndex = rowIndex + 1

                        ' The loops step through every integer value from the first to the last
                        ' enum bound. Each unit therefore gets one cell per column on the cooling
                        ' line and one on the heating line, with columns taken in enum order.
                        For i As DColKeys = DColKeys.番号_図番 To DColKeys.実能力_kcal_h
                            For ico As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                Dim Value As String
                                Dim align As TextAlignKeys
                                align = TextAlignKeys.Center
                                Value = ""

                                Select Case CType(i, DColKeys)

                                    Case DColKeys.番号_図番

                                        ' 図番等は冷房のみ
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                            ' The zero-based unit index is shown one-based in
                                            ' parentheses, so index 0 prints as "(1)"; the heating
                                            ' line of this column carries the drawing number
                                            ' instead.
                                            Value = "(" & CStr(indoor.IndexOf + 1) & ")"
                                        Else
                                            ' 暖房は図番印字
                                            Value = indoor.DrawingNumber
                                            align = TextAlignKeys.Left
                                        End If

                                    ' The room name goes on the cooling line and the model name on
                                    ' the heating line, both left-aligned.
                                    Case DColKeys.品番_室名
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                            Value = indoor.RoomName
                                        Else
                                            Value = indoor.Master.ModelName
                                        End If
                                        align = TextAlignKeys.Left

                                    ' This column labels each line with the cooling or heating
                                    ' text resource, so the two lines of a row can be told apart.
                                    Case DColKeys.冷暖房
                                        Value = _root.TextManager.GetText( _
                                            If(CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房, _
                                            TextResourceKeys.冷房, TextResourceKeys.暖房))

                                    Case DColKeys.定格能力
                                        Value = cacResult.IndoorUnitCalcResult(indoor.Key).RatedCapacity(ico).ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format))
                                        align = TextAlignKeys.Right

                                    ' The dry-bulb temperature uses the summer value on the
                                    ' cooling line and the winter value on the heating line. It is
                                    ' printed with one decimal plus the degree text.
                                    Case DColKeys.空気条件_温度
                                        Dim dbTemperture As Double
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                            'データの取得
                                            dbTemperture = indoor.Temperature.DB.Summer
                                        Else
                                            'データの取得
                                            dbTemperture = indoor.Temperature.DB.Winter
                                        End If
                                        '文字列にして「度」の単位を追加する
                                        Value = dbTemperture.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0"))
                                        Value = Value & _root.TextManager.GetText(TextResourceKeys.度)

                                    ' Relative humidity follows the same summer/winter split,
                                    ' printed as a whole number plus the percent text.
                                    Case DColKeys.空気条件_湿度
                                        Dim dbTemperture As Double
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                            'データの取得
                                            dbTemperture = indoor.Temperature.RH.Summer
                                        Else
                                            'データの取得
                                            dbTemperture = indoor.Temperature.RH.Winter
                                        End If
                                        '文字列にして「%」の単位を追加する
                                        Value = dbTemperture.ToString(Talvato.SpgGlobalModule.ConvertFormat("0"))
                                        Value = Value & _root.TextManager.GetText(TextResourceKeys.Percent)

                                    Case DColKeys.空気条件_補正係数
                                        Value = cacResult.IndoorUnitCalcResult(indoor.Key).CapaEstimationByTemp(ico).ToString(Talvato.SpgGlobalModule.ConvertFormat("0.00"))

                                    Case DColKeys.補正能力
                                        Value = cacResult.IndoorUnitCalcResult(indoor.Key).RevisionCapacity(ico).ToString(_kw_format)
                                        align = TextAlignKeys.Right

                                    ' Elevation and equivalent length have one value per unit, so
                                    ' they appear only on the cooling line and the heating line
                                    ' stays blank.
                                    Case DColKeys.配管相当長_高低差
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                            Value = cacResult.IndoorUnitCalcResult(indoor.Key).Elevation.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0"))
                                        End If

                                    Case DColKeys.配管相当長_相当長
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                            ' The equivalent length is read through the indoor
                                            ' result's default indexer with the cooling key.
                                            Value = cacResult.IndoorUnitCalcResult(indoor.Key)(CoolHeatKeys.冷房).ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0"))
                                        End If

                                    Case DColKeys.配管相当長_補正係数
                                        Value = cacResult.IndoorUnitCalcResult(indoor.Key).CapaEstimationByLength(ico).ToString(Talvato.SpgGlobalModule.ConvertFormat("0.00"))

                                    ' No value is set for indoor units in the frost/defrost
                                    ' column, so it prints blank on both lines.
                                    Case DColKeys.着霜除霜_補正係数

                                    Case DColKeys.電気ヒータ
                                        ' The heater capacity appears only on the heating line and
                                        ' only when it is above zero, so units without a heater
                                        ' leave the cell blank.
                                        If CType(ico, CoolHeatKeys) = CoolHeatKeys.暖房 And indoor.Master.HeaterCapacity > 0D Then
                                            Value = indoor.Master.HeaterCapacity.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.00"))
                                        End If

                                    Case DColKeys.実能力_kW
                                        Value = cacResult.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kw(ico).ToString(Talvato.SpgGlobalModule.ConvertFormat(_kw_format))
                                        align = TextAlignKeys.Right

                                    Case DColKeys.実能力_kcal_h
                                        Value = cacResult.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kcal(ico).ToString(Talvato.SpgGlobalModule.ConvertFormat(_kcal_format))
                                        align = TextAlignKeys.Right
                                End Select

                                ' When actual capacity is cancelled, the numeric columns are
                                ' blanked after their values were already computed. Calculation
                                ' results for each modelled unit must therefore exist even in this
                                ' mode. Identity, label and air-condition columns still print.
                                If ts.IsCancelActualCapacity Then
                                    Select Case CType(i, DColKeys)
                                        Case DColKeys.定格能力, _
                                             DColKeys.空気条件_補正係数, _
                                             DColKeys.補正能力, _
                                             DColKeys.配管相当長_高低差, _
                                             DColKeys.配管相当長_相当長, _
                                             DColKeys.配管相当長_補正係数, _
                                             DColKeys.着霜除霜_補正係数, _
                                             DColKeys.電気ヒータ, _
                                             DColKeys.実能力_kW, _
                                             DColKeys.実能力_kcal_h
                                            Value = ""

                                    End Select
                                End If
                                ' Empty cells are neither measured nor drawn, so blanked and unset
                                ' columns leave no marks.
                                If Value.Length > 0 Then

                                    ' The measured size is kept in the shared _textSize field and
                                    ' used only for the centre and right offsets below.
                                    _textSize = g.MeasureString(Value, _normalFont)

                                    ' The cooling line sits one top-space below the row top, and
                                    ' the heating line sits one font height plus two top-spaces
                                    ' below it. With a height of 10 and a top-space of 2, the
                                    ' lines are at +2 and +14.
                                    Select Case align
                                        Case TextAlignKeys.Left
                                            If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                                '冷房
                                                g.DrawString(Value, _normalFont, Brushes.Black, _
                                                    _colsD(CType(i, DColKeys)).Left + (_normalFontWidth / 2),
                                                    _currentY + _normalFontTopSpace)
                                            Else
                                                '暖房
                                                g.DrawString(Value, _normalFont, Brushes.Black, _
                                                    _colsD(CType(i, DColKeys)).Left + (_normalFontWidth / 2),
                                                    _currentY + _normalFontHeight + (_normalFontTopSpace * 2))
                                            End If

                                        Case TextAlignKeys.Center
                                            If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                                '冷房
                                                g.DrawString(Value, _normalFont, Brushes.Black, _
                                                    _colsD(CType(i, DColKeys)).Center - (_textSize.Width / 2),
                                                    _currentY + _normalFontTopSpace)
                                            Else
                                                '暖房
                                                g.DrawString(Value, _normalFont, Brushes.Black, _
                                                    _colsD(CType(i, DColKeys)).Center - (_textSize.Width / 2),
                                                    _currentY + _normalFontHeight + (_normalFontTopSpace * 2))
                                            End If

                                        ' Right-aligned values end half a character inside the
                                        ' column's right edge. For example, a 30-wide value in a
                                        ' column ending at 500, with a character width of 8,
                                        ' starts at 466.
                                        Case TextAlignKeys.Right
                                            If CType(ico, CoolHeatKeys) = CoolHeatKeys.冷房 Then
                                                '冷房
                                                g.DrawString(Value, _normalFont, Brushes.Black, _
                                                    _colsD(CType(i, DColKeys)).Right - (_textSize.Width) - (_normalFontWidth / 2),
                                                    _currentY + _normalFontTopSpace)
                                            Else
                                                '暖房
                                                g.DrawString(Value, _normalFont, Brushes.Black, _
                                                    _colsD(CType(i, DColKeys)).Right - (_textSize.Width) - (_normalFontWidth / 2),
                                                    _currentY + _normalFontHeight + (_normalFontTopSpace * 2))
                                            End If

                                    End Select

                                End If

                            Next

                        Next
                        ' The divider between the cooling and heating lines covers only these two
                        ' column spans. Columns outside them read as one merged cell for the unit.
                        g.DrawLine(_linePen, _colsD(DColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsD(DColKeys.補正能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                        g.DrawLine(_linePen, _colsD(DColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsD(DColKeys.実能力_kcal_h).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                        ' Each unit row is two font heights plus two top-spaces tall (24 for the
                        ' example above), followed by a full-width bottom rule.
                        _currentY = _currentY + (_normalFontHeight * 2) + (_normalFontTopSpace * 2)
                        g.DrawLine(_linePen, _colsD(DColKeys.番号_図番).Left, _currentY, _colsD(DColKeys.実能力_kcal_h).Right, _currentY)
                    Next
                End If

            End If

            ' Vertical lines are drawn at each column's left edge from the local top to the
            ' current Y. They are drawn even after a space failure, so a partial table is still
            ' ruled.
            For i As DColKeys = DColKeys.番号_図番 To DColKeys.実能力_kcal_h
                g.DrawLine(_linePen, _colsD(i).Left, currentTableTopLine, _colsD(i).Left, _currentY)
            Next i


            '補正能力と実能力が1ページ印字のデフォルト行数より多い場合は補正能力と実能力の行数に大きい方を入れる
            _currentTableUnderLine = _currentY
            ' When the totals column was printed, the table is stretched to at least areaRowsMax
            ' rows of height plus top-space. For example, 16 × (10 + 2) = 192 below the top line,
            ' which keeps the taller totals column inside the frame.
            If capacitySummaryPrinted And (_currentTableUnderLine < _currentTableTopLine + (areaRowsMax * (_normalFontHeight + _normalFontTopSpace))) Then
                _currentTableUnderLine = _currentTableTopLine + (areaRowsMax * (_normalFontHeight + _normalFontTopSpace))
            End If
            '表の下辺以降のYの位置決め
            _currentY = _currentTableUnderLine

            '外枠の四辺を描画する
            g.DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)

            ' The graphics object belongs to the event arguments, so only the local reference is
            ' cleared here and the object itself is not disposed.
            g = Nothing
            ' True means every outdoor and indoor row of the system was printed. False means the
            ' caller must continue on another page from the saved indices.
            Return retValue

        End Function

    End Class ' PrintCalculationTable

End Namespace ' Belsara.PrintObjects
