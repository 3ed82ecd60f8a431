' Draws one tubing system's block of the actual-capacity calculation table onto a print page and
' reports whether the whole system fit. One calculation result, taken from the system at the
' start, feeds every part of the block. The block has a summary column of indoor, estimated and
' outdoor kW totals with their ratios, then the outdoor unit rows through SetOutdoorUnit_B, then
' two text lines per indoor unit across the B columns. Progress is kept in the class fields
' _OutdoorIndex and _IndoorIndex, which serve as the loop counters themselves, so a call that runs
' out of page leaves them on the unit that did not fit and the next call resumes there. The block
' ends with column rules and a frame around the draw area, and _currentY is left at the frame's
' bottom.
Option Strict On
Option Explicit On
Option Infer Off

Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects

Namespace PrintObjects
    Partial Friend Class PrintCalculationTable
        Inherits Belsara.PrintObjects.PrintDocumentBase


        '印刷データ

        '列情報を追加。(購入品、対比表共通)

        ''' <summary>
        ''' 実能力計算表に要素を配置して印刷用のデータを作成する
        ''' </summary>
        ''' <param name="e">印刷イベント引数</param>
        ''' <param name="ts">印刷対象の系統情報</param>
        ''' <returns>資料を最後まで作成した場合はTrue</returns>
        Private Function SetActualCapacityOfIndoorAndOutdoorUnitsDetails_B(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal ts As Belsara.DocumentObjects.TubingSystem) As Boolean

            '実能力結果の取り出し
            Dim cacr As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
            ' Stays True unless an outdoor or indoor unit is found not to fit in the remaining
            ' page height; it is the return value, so False means this system's rows were cut off
            ' and the index fields point at the unit to resume from.
            Dim bRes As Boolean = True

            Dim strTmp As String = ""

            Dim top As Single
            Dim width As Single
            Dim indoorIndex As Integer
            Dim outdoorIndex As Integer
            Dim displayed As Boolean
            Dim i As Integer

            Dim rc As RectangleF
            Dim tableTop As Single
            Dim sf As StringFormat

            Dim alignment As TextAlignKeys
            Dim blValueSet As Boolean

            ' Sums of per-unit estimated capacities (EstimationCapa_kw) over indoor units that
            ' have a Master; they are the numerators of the two capacity-ratio lines.
            Dim testValKwCool As Decimal
            Dim testValKwWarm As Decimal
            ' Sums of indoor rated capacities, printed in the summary for reference only.
            Dim indoorTotalKwCool As Decimal
            Dim indoorTotalKwWarm As Decimal
            ' Sums of outdoor estimated capacities; they are the denominators of the capacity
            ' ratios, which fall back to zero when a sum is zero.
            Dim outdoorTotalKwCool As Decimal
            Dim outdoorTotalKwWarm As Decimal
            Dim calcKw As Decimal

            Dim blDisplayed As Boolean
            Dim ou As OutdoorUnit

            Dim outUnit As OutdoorUnit
            Dim inUnit As IndoorUnit

            Dim bc As BColKeys
            Dim ch As CoolHeatKeys
            Dim bc2 As BColKeys

            With e.Graphics

                ' tableTop is where the vertical column rules start at the end; _currentY itself
                ' only moves when unit rows or separating rules are drawn, never for the summary
                ' text.
                tableTop = Me._currentY
                width = 0.0F
                indoorIndex = 0
                outdoorIndex = 0
                displayed = False
                blValueSet = False
                top = 0.0F


                ' The summary column takes 14 text lines, or 18 when the four water lines (summer
                ' and winter water temperature, water flows, antifreeze) are added; this count
                ' drives both the page-space check here and the minimum table height at the end.
                Dim section2Lines As Integer = 14
                If ts.OutdoorUnitDivision.WaterHeatSource Then
                    section2Lines += 4
                End If

                ' Nothing is drawn unless the summary lines plus 4 more font heights fit above the
                ' draw area's bottom, e.g. 18 lines at height 12 need 216 units below _currentY;
                ' returning here leaves the index fields untouched so the same call can be
                ' repeated on a fresh page.
                If (Me._currentY + (Me._normalFontHeight * (section2Lines + 4)) > Me._drawArea.Bottom) Then
                    Return False
                End If
                ' Recorded after the space check so the frame and the minimum-height stretch at
                ' the end both measure from where this system's block actually starts.
                Me._currentTableTopLine = Me._currentY

                '1段目
                top = Me._currentY + Me._normalFontTopSpace
                ' The label is the system's 1-based position padded to two digits plus its text,
                ' e.g. IndexOf 2 gives "[03] " followed by the name.
                strTmp = "[" & (ts.IndexOf + 1).ToString("00") & "] " & ts.Text
                '枠線より外側にはみ出さないように文字数を調整
                rc = New RectangleF(Me._colsB(BColKeys.系統名).Left + (Me._normalFontWidth / 2), top, Me._colsB(BColKeys.系統名).Width - (Me._normalFontWidth / 2), Me._normalFontHeight)
                sf = New StringFormat
                sf.Trimming = StringTrimming.Character

                .DrawString(strTmp, Me._normalFont, Brushes.Black, rc, sf)
                sf.Dispose()

                ' The summary column is drawn only while _OutdoorIndex is 0, i.e. on the call that
                ' starts this system; once the outdoor loop has moved the field on, a continuation
                ' call draws just the label and the remaining rows. All summary lines advance the
                ' local top only, so they do not push the unit rows down.
                If Me._OutdoorIndex = 0 Then
                    top += Me._normalFontHeight * 2.0F
                    '見出し
                    strTmp = _root.TextManager.GetFormattedText(CType(50770, TextResourceKeys), ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight
                    '見出し
                    strTmp = Me._root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 71)
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight

                    '値の確認
                    indoorTotalKwCool = Decimal.Zero
                    ' Units without a Master are skipped here, in every other indoor sum and in
                    ' the indoor row loop, so the totals cover exactly the indoor rows that get
                    ' printed.
                    For i = 0 To ts.IndoorUnits.Count - 1
                        If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                        ' Each unit's figures come from cacr keyed by the unit's Key, the same
                        ' result set the row cells read below.
                        indoorTotalKwCool = indoorTotalKwCool + cacr.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).RatedCapacity(CoolHeatKeys.冷房)
                    Next

                    ' Cooling and heating totals share resource keys 50772 and 50773 with the
                    ' estimated and outdoor lines further down, differing only in the value passed
                    ' in.
                    strTmp = _root.TextManager.GetFormattedText(CType(50772, TextResourceKeys), indoorTotalKwCool.ToString(ConvertFormat(_kw_format)))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += _normalFontHeight

                    '値の確認
                    indoorTotalKwWarm = Decimal.Zero
                    For i = 0 To ts.IndoorUnits.Count - 1
                        If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                        indoorTotalKwWarm = indoorTotalKwWarm + cacr.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).RatedCapacity(CoolHeatKeys.暖房)
                    Next

                    '値の表示
                    strTmp = _root.TextManager.GetFormattedText(CType(50773, TextResourceKeys), indoorTotalKwWarm.ToString(ConvertFormat(_kw_format)))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += _normalFontHeight
                    ' Measurement coefficient line, one decimal.
                    .DrawString(_root.TextManager.GetFormattedText(CType(50774, TextResourceKeys), ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))), Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += _normalFontHeight
                    strTmp = Me._root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 83)
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight

                    '値の確認
                    testValKwCool = Decimal.Zero
                    For i = 0 To ts.IndoorUnits.Count - 1
                        If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                        ' Estimated (corrected) cooling capacity sum; with the heating sum below
                        ' it feeds the ratio lines.
                        testValKwCool = testValKwCool + cacr.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).EstimationCapa_kw(CoolHeatKeys.冷房)
                    Next

                    '値の表示
                    strTmp = _root.TextManager.GetFormattedText(CType(50772, TextResourceKeys), testValKwCool.ToString(ConvertFormat(_kw_format)))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight

                    '値の確認
                    testValKwWarm = Decimal.Zero
                    For i = 0 To ts.IndoorUnits.Count - 1
                        If ts.IndoorUnits.ItemAt(i).Master Is Nothing Then Continue For
                        testValKwWarm = testValKwWarm + cacr.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(i).Key).EstimationCapa_kw(CoolHeatKeys.暖房)
                    Next

                    '値の表示
                    strTmp = _root.TextManager.GetFormattedText(CType(50773, TextResourceKeys), testValKwWarm.ToString(ConvertFormat(_kw_format)))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += _normalFontHeight
                    '能力比・室内機冷房(暖房)定格能力
                    strTmp = Me._root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 84)
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight

                    '値の確認
                    outdoorTotalKwCool = Decimal.Zero
                    calcKw = Decimal.Zero
                    ' Unlike the indoor sums, outdoor units are not filtered by Master: each unit
                    ' adds its own result when cacr holds an entry keyed by it, and otherwise the
                    ' system-wide TotalOutdoorUnitResult value is added in its place, once per
                    ' such unit.
                    For i = 0 To ts.OutdoorUnits.Count - 1
                        blDisplayed = cacr.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(i).Key)
                        If blDisplayed Then
                            calcKw = cacr.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(i).Key).EstimationCapa_kw(CoolHeatKeys.冷房)
                        Else
                            calcKw = cacr.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.冷房)
                        End If
                        outdoorTotalKwCool += calcKw
                    Next

                    strTmp = _root.TextManager.GetFormattedText(CType(50772, TextResourceKeys), outdoorTotalKwCool.ToString(ConvertFormat(_kw_format)))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight
                    '値の確認
                    outdoorTotalKwWarm = Decimal.Zero
                    For i = 0 To ts.OutdoorUnits.Count - 1
                        blDisplayed = cacr.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(i).Key)
                        If blDisplayed Then
                            calcKw = cacr.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(i).Key).EstimationCapa_kw(CoolHeatKeys.暖房)
                        Else
                            calcKw = cacr.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.暖房)
                        End If
                        outdoorTotalKwWarm += calcKw
                    Next

                    '値の表示
                    strTmp = _root.TextManager.GetFormattedText(CType(50773, TextResourceKeys), outdoorTotalKwWarm.ToString(ConvertFormat(_kw_format)))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight
                    '能力比・室外機冷房定格能力計
                    strTmp = Me._root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 85)
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight

                    ' Ratio in percent of indoor estimated to outdoor estimated cooling capacity,
                    ' e.g. 22.4 / 28.0 * 100 = 80.00; a zero outdoor total prints 0.00 instead of
                    ' dividing by zero.
                    If outdoorTotalKwCool <> Decimal.Zero Then
                        calcKw = (testValKwCool / outdoorTotalKwCool) * 100
                    Else
                        calcKw = Decimal.Zero
                    End If
                    '値の表示
                    strTmp = _root.TextManager.GetFormattedText(CType(50786, TextResourceKeys), calcKw.ToString(ConvertFormat("0.00")))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    top += Me._normalFontHeight

                    ' Same percentage for heating, guarded against a zero denominator the same
                    ' way.
                    If outdoorTotalKwWarm <> Decimal.Zero Then
                        calcKw = (testValKwWarm / outdoorTotalKwWarm) * 100
                    Else
                        calcKw = Decimal.Zero
                    End If
                    '値の表示
                    strTmp = _root.TextManager.GetFormattedText(CType(50787, TextResourceKeys), calcKw.ToString(ConvertFormat("0.00")))
                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                    ' Water-heat-source systems get the four extra lines already counted in
                    ' section2Lines.
                    If ts.OutdoorUnitDivision.WaterHeatSource Then
                        top += _normalFontHeight
                        '冷房
                        strTmp = _root.TextManager.GetFormattedText(CType(50777, TextResourceKeys), ts.WaterTemp.Summer.ToString(ConvertFormat("0")))
                        .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                        top += _normalFontHeight
                        strTmp = _root.TextManager.GetFormattedText(CType(50778, TextResourceKeys), ts.WaterTemp.Winter.ToString(ConvertFormat("0")))
                        .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                        top += _normalFontHeight
                        strTmp = ""
                        ' Water flows of all outdoor units are joined with "/", e.g. flows 10 and
                        ' 12 give "10/12"; the separator is added only once the string is
                        ' non-empty, and an empty unit list passes an empty string.
                        For Each ou In ts.OutdoorUnits
                            If strTmp.Length > 0 Then
                                strTmp = strTmp & "/"
                            End If
                            strTmp = strTmp & ou.WaterFlow.ToString()
                        Next
                        strTmp = Me._root.TextManager.GetFormattedText(CType(50779, TextResourceKeys), strTmp)
                        '値の表示
                        .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)

                        top += _normalFontHeight
                        '値の表示
                        strTmp = _root.TextManager.GetFormattedText(CType(50780, TextResourceKeys), ts.AntiFreezeSolution.ToString(ConvertFormat("0")))

                        .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(BColKeys.系統名).Left + Me._normalFontWidth, top)
                    End If

                    ' Marks that the summary was drawn, so the table is later stretched to the
                    ' summary's full height.
                    blValueSet = True

                    top += Me._normalFontHeight

                End If

                ' With no outdoor units the outdoor section is skipped and bRes stays True, so
                ' indoor rows follow directly.
                If ts.OutdoorUnits.Count = 0 Then
                    outdoorIndex = 1
                Else
                    blDisplayed = False
                    ' The set (包含マスタ) outdoor unit is printed only on the starting call and before
                    ' the regular outdoor units; it is wrapped in a fresh OutdoorUnit whose only
                    ' assigned member here is Master.
                    If ts.SetOutdoorUnit IsNot Nothing And Me._OutdoorIndex = 0 Then
                        ' Each outdoor or indoor entry needs 8 font heights free below _currentY;
                        ' when they are missing, bRes turns False and nothing further is drawn in
                        ' this call.
                        If (Me._currentY + (Me._normalFontHeight * 8.0F) > Me._drawArea.Bottom) Then
                            bRes = False
                        Else

                            '包含マスタに対する計算は常に1回のみ。
                            outUnit = New OutdoorUnit

                            outUnit.Master = ts.SetOutdoorUnit
                            ' The last argument is True for the first outdoor entry drawn in a
                            ' call and False afterwards, tracked through blDisplayed.
                            SetOutdoorUnit_B(e, cacr, ts, outUnit, True)
                            blDisplayed = True
                            displayed = True
                        End If
                    End If

                    If bRes Then
                        ' _OutdoorIndex is the loop counter itself: on a page break it stays on
                        ' the unit that did not fit, and after a complete pass it equals Count,
                        ' which skips both this loop and the summary on later calls for the same
                        ' system.
                        For Me._OutdoorIndex = Me._OutdoorIndex To ts.OutdoorUnits.Count - 1
                            If ts.OutdoorUnits.ItemAt(Me._OutdoorIndex).Master Is Nothing Then Continue For
                            If (Me._currentY + (Me._normalFontHeight * 8.0F) > Me._drawArea.Bottom) Then
                                bRes = False
                                Exit For
                            End If

                            outUnit = ts.OutdoorUnits.ItemAt(Me._OutdoorIndex)
                            outdoorIndex += 1

                            ' Not blDisplayed is True only when neither the set unit nor an
                            ' earlier outdoor unit was drawn in this call, e.g. the first unit on
                            ' a continuation page.
                            SetOutdoorUnit_B(e, cacr, ts, outUnit, Not blDisplayed)
                            blDisplayed = True
                            displayed = True
                        Next
                    End If
                End If

                If bRes Then
                    ' A full-width separating rule, one top space below the outdoor rows, is drawn
                    ' only if this call drew at least one outdoor entry.
                    If displayed Then
                        Me._currentY += Me._normalFontTopSpace
                        .DrawLine(Me._linePen, Me._colsB(BColKeys.番号_図番).Left, Me._currentY, Me._colsB(BColKeys.電気ヒータ).Right, Me._currentY)
                    End If
                    If ts.IndoorUnits.Count = 0 Then
                        indoorIndex = 1
                    Else
                        ' As with outdoor units, the _IndoorIndex field carries the position
                        ' between calls; because this loop is reached only while bRes is True,
                        ' indoor rows begin only after every outdoor entry has been placed.
                        For Me._IndoorIndex = Me._IndoorIndex To ts.IndoorUnits.Count - 1
                            If ts.IndoorUnits.ItemAt(Me._IndoorIndex).Master Is Nothing Then Continue For

                            If (Me._currentY + (Me._normalFontHeight * 8.0F) > Me._drawArea.Bottom) Then
                                bRes = False
                                Exit For
                            End If

                            inUnit = ts.IndoorUnits.ItemAt(Me._IndoorIndex)
                            indoorIndex += 1

                            ' Each indoor unit fills two text lines: for every column the 冷房 pass
                            ' writes the upper line and the 暖房 pass the lower line, and a pass
                            ' with nothing for a column leaves strTmp empty so nothing is drawn.
                            For bc = BColKeys.番号_図番 To BColKeys.電気ヒータ
                                For ch = Talvato.SpgGlobalModule.CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                    alignment = TextAlignKeys.Center
                                    strTmp = ""
                                    Select Case bc
                                        Case BColKeys.番号_図番
                                            If ch = CoolHeatKeys.冷房 Then
                                                ' 1-based unit number in parentheses, e.g. IndexOf 0
                                                ' prints "(1)".
                                                strTmp = "(" & (inUnit.IndexOf + 1) & ")"
                                            Else
                                                strTmp = inUnit.DrawingNumber
                                                alignment = TextAlignKeys.Left
                                            End If
                                        Case BColKeys.品番_室名
                                            If ch = CoolHeatKeys.冷房 Then
                                                strTmp = inUnit.RoomName
                                            Else
                                                strTmp = inUnit.Master.ModelName
                                            End If
                                            alignment = TextAlignKeys.Left
                                        Case BColKeys.冷暖房
                                            strTmp = Me._root.TextManager.GetText(If(ch = CoolHeatKeys.冷房, TextResourceKeys.冷房, TextResourceKeys.暖房))
                                        Case BColKeys.定格能力
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).RatedCapacity(ch).ToString(ConvertFormat(_kw_format))
                                            alignment = TextAlignKeys.Right
                                        ' This case has no body, so the model correction column
                                        ' stays blank, as does the frost/defrost column below.
                                        Case BColKeys.機種による能力補正係数

                                        Case BColKeys.空気条件_温湿度
                                            ' Dry-bulb temperature with one decimal, the degree
                                            ' text, a space, then relative humidity with no
                                            ' decimals and the percent text; summer values go on
                                            ' the cooling line, winter values on the heating line.
                                            strTmp = (If(ch = CoolHeatKeys.冷房, inUnit.Temperature.DB.Summer, inUnit.Temperature.DB.Winter)).ToString(ConvertFormat("0.0"))
                                            strTmp = strTmp & Me._root.TextManager.GetText(TextResourceKeys.度) & " "
                                            strTmp = strTmp & (If(ch = CoolHeatKeys.冷房, inUnit.Temperature.RH.Summer, inUnit.Temperature.RH.Winter)).ToString(ConvertFormat("0"))
                                            strTmp = strTmp & Me._root.TextManager.GetText(TextResourceKeys.Percent)
                                        Case BColKeys.空気条件_補正係数
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).CapaEstimationByTemp(ch).ToString(ConvertFormat("0.00"))
                                        Case BColKeys.配管相当長_高低差
                                            ' Elevation and equivalent length are single values,
                                            ' so they appear only on the cooling line.
                                            If ch = CoolHeatKeys.冷房 Then
                                                strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).Elevation.ToString(ConvertFormat("0.0"))
                                            End If
                                        Case BColKeys.配管相当長_相当長
                                            If ch = CoolHeatKeys.冷房 Then
                                                strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).EquivalentLen(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                            End If
                                        Case BColKeys.配管相当長_補正係数
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).CapaEstimationByLength(ch).ToString(ConvertFormat("0.00"))
                                        Case BColKeys.着霜除霜_補正係数

                                        Case BColKeys.補正能力_kW
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).EstimationCapa_kw(ch).ToString(ConvertFormat(_kw_format))
                                            alignment = TextAlignKeys.Right
                                        Case BColKeys.補正能力_kcal_h
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).EstimationCapa_kcal(ch).ToString(ConvertFormat(_kcal_format))
                                            alignment = TextAlignKeys.Right
                                        Case BColKeys.室内外補正能力比_補正係数
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).CapaEstimationByInOut(ch).ToString(ConvertFormat("0.00"))
                                        Case BColKeys.実能力_kW
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).ActualCapacity_kw(ch).ToString(ConvertFormat(_kw_format))
                                            alignment = TextAlignKeys.Right
                                        Case BColKeys.実能力_kcal_h
                                            strTmp = cacr.IndoorUnitCalcResult(inUnit.Key).ActualCapacity_kcal(ch).ToString(ConvertFormat(_kcal_format))
                                            alignment = TextAlignKeys.Right
                                        Case BColKeys.電気ヒータ
                                            ' Heater capacity appears only on the heating line and
                                            ' only when positive, so units without a heater leave
                                            ' the cell empty.
                                            If ch = CoolHeatKeys.暖房 And inUnit.Master.HeaterCapacity > 0 Then
                                                strTmp = inUnit.Master.HeaterCapacity.ToString(ConvertFormat("0.00"))
                                            End If
                                    End Select

                                    ' When the system's capacity calculation is cancelled, every
                                    ' calculated column is blanked after formatting; only the
                                    ' number/drawing, model/room and cooling/heating label columns
                                    ' still print.
                                    If ts.IsCancelActualCapacity Then
                                        '能力保証計算限外の場合には、一部の項目を表示しない
                                        Select Case bc
                                            Case BColKeys.定格能力, BColKeys.機種による能力補正係数, BColKeys.空気条件_温湿度, BColKeys.空気条件_補正係数, BColKeys.配管相当長_高低差, BColKeys.配管相当長_相当長, BColKeys.配管相当長_補正係数, BColKeys.着霜除霜_補正係数, BColKeys.補正能力_kW, BColKeys.補正能力_kcal_h, BColKeys.室内外補正能力比_補正係数, BColKeys.実能力_kW, BColKeys.実能力_kcal_h, BColKeys.電気ヒータ
                                                strTmp = ""
                                            Case Else
                                        End Select
                                    End If

                                    ' Empty strings are skipped entirely, which is how blank cells
                                    ' and cancelled values are kept off the page.
                                    If strTmp.Length > 0 Then
                                        ' The measured width is needed to place centred and
                                        ' right-aligned text; left alignment ignores it.
                                        Me._textSize = .MeasureString(strTmp, Me._normalFont)

                                        ' Left text starts half a character inside the column,
                                        ' centred text straddles the column's Center, and right
                                        ' text ends half a character inside its Right edge; the
                                        ' cooling line sits one top space below _currentY and the
                                        ' heating line one font height plus two top spaces below.
                                        Select Case alignment
                                            Case TextAlignKeys.Left
                                                If ch = CoolHeatKeys.冷房 Then
                                                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(bc).Left + (Me._normalFontWidth / 2), Me._currentY + Me._normalFontTopSpace)
                                                Else
                                                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(bc).Left + (Me._normalFontWidth / 2), Me._currentY + Me._normalFontHeight + (Me._normalFontTopSpace * 2.0F))
                                                End If

                                            Case TextAlignKeys.Center
                                                If ch = CoolHeatKeys.冷房 Then
                                                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(bc).Center - (Me._textSize.Width / 2.0F), Me._currentY + Me._normalFontTopSpace)
                                                Else
                                                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(bc).Center - (Me._textSize.Width / 2.0F), Me._currentY + Me._normalFontHeight + (Me._normalFontTopSpace * 2.0F))
                                                End If
                                            Case TextAlignKeys.Right
                                                If ch = CoolHeatKeys.冷房 Then
                                                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(bc).Right - Me._textSize.Width - (Me._normalFontWidth / 2.0F), Me._currentY + Me._normalFontTopSpace)
                                                Else
                                                    .DrawString(strTmp, Me._normalFont, Brushes.Black, Me._colsB(bc).Right - Me._textSize.Width - (Me._normalFontWidth / 2.0F), Me._currentY + Me._normalFontHeight + (Me._normalFontTopSpace * 2.0F))
                                                End If
                                        End Select

                                    End If

                                Next

                            Next

                            ' The divider between the cooling and heating lines runs only across
                            ' the two column ranges named here, one font height plus one top space
                            ' below the row top; the other columns get no divider.
                            .DrawLine(Me._linePen, _colsB(BColKeys.冷暖房).Left, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace, _colsB(BColKeys.空気条件_補正係数).Right, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace)
                            .DrawLine(Me._linePen, _colsB(BColKeys.配管相当長_補正係数).Left, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace, _colsB(BColKeys.電気ヒータ).Right, Me._currentY + Me._normalFontHeight + Me._normalFontTopSpace)
                            ' Each indoor unit occupies two font heights plus two top spaces, e.g.
                            ' 2 * 12 + 2 * 2 = 28 units, and is closed by a full-width rule.
                            Me._currentY += (Me._normalFontHeight * 2.0F) + (Me._normalFontTopSpace * 2.0F)
                            .DrawLine(Me._linePen, _colsB(BColKeys.番号_図番).Left, Me._currentY, _colsB(BColKeys.電気ヒータ).Right, Me._currentY)
                        Next
                    End If
                End If

                ' A vertical rule is drawn at the left edge of every column from tableTop to the
                ' current bottom, including when the call stopped early.
                For bc2 = BColKeys.番号_図番 To BColKeys.電気ヒータ
                    .DrawLine(Me._linePen, Me._colsB(bc2).Left, tableTop, Me._colsB(bc2).Left, Me._currentY)
                Next
                Me._currentTableUnderLine = Me._currentY
                ' When the summary was drawn, the table's bottom is pushed down to at least
                ' section2Lines rows of font height plus top space, e.g. 14 * (12 + 2) = 196 units
                ' below the top line, so the summary text stays inside the frame even when few
                ' unit rows were drawn.
                If blValueSet Then
                    If Me._currentTableUnderLine < Me._currentTableTopLine + (section2Lines * (Me._normalFontHeight + Me._normalFontTopSpace)) Then
                        Me._currentTableUnderLine = Me._currentTableTopLine + (section2Lines * (Me._normalFontHeight + Me._normalFontTopSpace))
                    End If
                End If
                ' _currentY moves to the frame's bottom so whatever is drawn next starts below
                ' this system's block.
                Me._currentY = Me._currentTableUnderLine
                ' The frame spans the full draw-area width, from the top line recorded before
                ' drawing down to the final bottom.
                .DrawRectangle(Me._linePen, Me._drawArea.Left, Me._currentTableTopLine, Me._drawArea.Width, Me._currentTableUnderLine - Me._currentTableTopLine)
                ' True only when every outdoor and indoor entry of the system has been drawn in
                ' this call or an earlier one.
                Return bRes
            End With

        End Function

    End Class

End Namespace
