Imports Belsara.DrawingObjects, Belsara.DrawingObjects.DrawingTools
Imports Belsara.DocumentObjects
Imports Talvato

Namespace TextExportObjects
    ''' <summary>
    ''' Writes one actual-capacity sheet covering every tubing system of the active document. Each
    ''' system gets a system-information block and a unit table in layout A, B, C or D. _row is the
    ''' next free row and only ever moves forward, so the blocks follow each other in document
    ''' order.
    ''' </summary>
    Friend Class TextExportActualCapacity
        Inherits TextExportObjectBase

        '実能力計算書出力時の各列の位置（区分Ａ）
        Public Enum ASystemInformationColumnKeys
            冷暖房 = 1
            室内外能力比
            室外温湿度条件
            相当長
            合計室内機補正能力
            合計室外機補正能力
            室内外補正能力比
        End Enum

        ''' <summary>
        ''' Column numbers for layout A's unit table, starting at column 1. Some headings are
        ''' written over two rows, and the column order here is the print order.
        ''' </summary>
        Public Enum AActualCapacityColumnKeys
            番号_図番 = 1
            室名_品番
            冷暖房
            定格能力
            機種による能力補正係数
            空気条件による能力補正_空気条件
            空気条件による能力補正_補正係数
            配管相当長による能力補正_高低差
            配管相当長による能力補正_相当長
            配管相当長による能力補正_補正係数
            除霜による能力補正係数
            補正能力_kW
            補正能力_kcal_h
            室内外補正能力比による補正係数
            実能力_kW
            実能力_kcal_h
            電気ヒータ
        End Enum

        '実能力計算書出力時の各列の位置（区分Ｂ）
        Public Enum BSystemInformationColumnKeys
            室外機 = 1
            室内外能力比
            冷暖房
            室外温湿度条件
            相当長
        End Enum

        Public Enum BActualCapacityColumnKeys
            番号_図番 = 1
            室名_品番
            冷暖房
            定格能力
            室内ユニットの補正能力
            室内温湿度条件
            温度条件による能力補正係数
            配管相当長による能力補正係数_高低差
            配管相当長による能力補正係数_相当長
            配管相当長による能力補正係数_補正係数
            実能力_kW
            実能力_kcal_h
            電気ヒータ
        End Enum

        '実能力計算書出力時の各列の位置（区分Ｃ）
        Public Enum CSystemInformationColumnKeys
            冷暖房 = 1
            室内外能力比
            室外温湿度条件
            相当長
        End Enum

        Public Enum CActualCapacityColumnKeys
            番号_図番 = 1
            室名_品番
            冷暖房
            定格能力
            室内外接続容量比
            空気条件による能力補正_空気条件
            空気条件による能力補正_補正比
            補正能力
            配管相当長による補正_高低差
            配管相当長による補正_相当長
            配管相当長による補正_補正係数
            室内機配分比率
            室内機補正能力
            実能力
        End Enum

        '実能力計算書出力時の各列の位置（区分Ｄ）
        Public Enum DSystemInformationColumnKeys
            冷暖房 = 1
            室内外能力比
            相当長
            室内機定格能力合計
            室外機補正能力合計
            室内機補正能力合計
            ''' <summary>
            ''' max aliases the last column. It must be moved if a column is added after 室内機補正能力合計.
            ''' </summary>
            max = 室内機補正能力合計
        End Enum

        Public Enum DActualCapacityColumnKeys
            番号_図番 = 1
            室名_品番
            冷暖房
            定格能力
            空気条件による能力補正_空気条件
            空気条件による能力補正_補正係数
            空気条件による能力補正_補正能力
            配管相当長による能力補正_高低差
            配管相当長による能力補正_相当長
            配管相当長による能力補正_補正係数
            除霜による能力補正係数
            電気ヒータ
            実能力_kW
            実能力_kcal_h
            ''' <summary>
            ''' max aliases the last column. It must be moved if a column is added after 実能力_kcal_h.
            ''' </summary>
            max = 実能力_kcal_h
        End Enum

        '現在の行
        Protected _row As Integer = 1

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="root"></param>
        ''' <param name="fileName"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal root As Root, ByVal fileName As String)
            ' The constructor only forwards root and fileName to the base. _root and Save, used by
            ' every method below, come from there. _row is set to 1 by its field initializer, so
            ' each new instance starts writing at the top of the sheet.
            MyBase.New(root, fileName)
        End Sub

        ''' <summary>
        ''' エクスポート
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Export() As Boolean

            ' Stays False unless every system was written and Save reported success.
            Dim ret As Boolean = False

            ' One Try covers the title, every system and the Save call. An exception in any system
            ' stops the loop at that point, so the systems after it are not written and the file
            ' is not saved.
            Try
                '対象帳票
                MyBase.SetData(_row, 1, _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新))
                ' The title row uses columns 1, 3 and 4 and leaves column 2 empty. The following
                ' += 2 leaves one blank row before the first system.
                MyBase.SetData(_row, 3, _root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, 2))
                ' Column 4 of the title row carries the active document's SubjectName. Column 2 is
                ' left empty, and the title texts sit in columns 1 and 3.
                MyBase.SetData(_row, 4, _root.ActiveDocument.Properties.SubjectName)
                ' With _row starting at 1, the title lands on row 1 and the first system name line
                ' lands on row 3.
                _row += 2


                ' Systems are written in the order the collection enumerates them. Each layout
                ' method reads _row on entry and leaves it on the row where the next system's name
                ' line goes. A method that advanced _row by the wrong amount would shift every
                ' later system.
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems

                    '系統名称
                    MyBase.SetData(_row, 1, _root.TextManager.GetText(TextResourceKeys._General))
                    ' The system number is the zero-based IndexOf plus one, padded to two digits.
                    ' IndexOf 0 gives "[01] name", and 99 gives "[100] name".
                    MyBase.SetData(_row, 2, "[" & (ts.IndexOf + 1).ToString("00") & "] " & ts.Text)
                    ' After this step the layout block starts two rows below the name line, so one
                    ' row between them stays blank. For example a name line on row 3 puts the
                    ' layout headings on row 5.
                    _row += 2

                    If Not ts.OutdoorUnitDivision Is Nothing Then
                        ' Layout choice goes in this order. The 能力計算DLL pattern wins over the
                        ' energy type, GHP wins over the new-layout flag, and everything else uses
                        ' A or B. A system with no OutdoorUnitDivision gets only its name line.
                        If ts.OutdoorUnitDivision.CalcPatternKey = CalcPatternKeys.能力計算DLL Then
                            ' Layout D is chosen only by the calculation pattern. A system with
                            ' the 能力計算DLL pattern goes here even when its energy type is GHP.
                            ExportDtypeActualCapacity(ts)
                        Else
                            If ts.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                                ' GHP systems that do not use the 能力計算DLL pattern all get layout
                                ' C. The new-layout flag is not consulted for them.
                                ExportCtypeActualCapacity(ts)
                            Else
                                If ts.IsActualCapacityNewLayout Then
                                    ' IsActualCapacityNewLayout is checked only for non-GHP,
                                    ' non-DLL systems. True selects layout A and False selects
                                    ' layout B.
                                    ExportAtypeActualCapacity(ts)
                                Else
                                    ExportBtypeActualCapacity(ts)
                                End If
                            End If
                        End If
                    End If
                Next

                ' Save is reached only if no system throws. Any exception skips it, shows its
                ' message and returns False.
                If Save() Then ret = True

            Catch ex As Exception

                ' The exception is reported here and not rethrown, so callers see only the False
                ' return.
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            ' Returns True only when Save reported success. If Save returns False and nothing
            ' threw, no message is shown and the caller still gets False.
            Return ret
        End Function

        ''' <summary>
        ''' 実能力計算書（区分Ａ）を出力
        ''' </summary>
        ''' <param name="ts">系統</param>
        ''' <remarks></remarks>
        Protected Sub ExportAtypeActualCapacity(ByVal ts As TubingSystem)

            'テキストキー
            Dim resourceKey1 As TextResourceKeys = TextResourceKeys.実能力計算結果確認
            ' The offset set selects which block of the 実能力計算結果確認 texts the numeric indexes below
            ' refer to. Every heading in layout A is read through this pair of keys.
            Dim resourceKey2 As TestResourceOffsetKeys

            Dim str As String
            resourceKey2 = TestResourceOffsetKeys.Spread
            str = ""

            ''系統ごとの実能力計算を行う
            Dim r As CalculationActualCapacity = Nothing
            ' When ts is Nothing, r stays Nothing. Each later read of r sits in a branch that
            ' needs a non-Nothing ts.
            If Not ts Is Nothing Then
                ' The calculation runs even when the division cancels actual-capacity output. The
                ' cancel branches below never read r.
                r = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
            End If

            ' Headings are stored with "|" separators. Each one is turned into a space so the
            ' heading stays on one cell line.
            SetData(_row, ASystemInformationColumnKeys.室内外能力比, _root.TextManager.GetText(resourceKey1, resourceKey2, 35).Replace("|", " "))
            SetData(_row, ASystemInformationColumnKeys.室外温湿度条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 34).Replace("|", " "))
            ' The headings of the system block all go on the row held by _row. Their values go on
            ' the two rows below it, once _row has been advanced by one.
            SetData(_row, ASystemInformationColumnKeys.相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 24))
            SetData(_row, ASystemInformationColumnKeys.合計室内機補正能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 37))
            SetData(_row, ASystemInformationColumnKeys.合計室外機補正能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 38))
            SetData(_row, ASystemInformationColumnKeys.室内外補正能力比, _root.TextManager.GetText(resourceKey1, resourceKey2, 39))
            ' _row now points at the cooling data row. The heating data row is _row + 1, and the
            ' loops reach it as _row + chr.
            _row += 1

            ' A Nothing system still gets its headings and row spacing, just without values.
            If ts Is Nothing Then

            ElseIf ts.OutdoorUnitDivision.ActualCapacityCancel Then

                '実能力計算結果を行わない
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                    ' 11 + chr reads the label for the current mode. The cooling and heating
                    ' labels therefore sit at consecutive offsets starting at 11 of the Spread
                    ' set.
                    SetData(_row + chr, ASystemInformationColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))
                    ' With actual capacity cancelled, the temperature/humidity cell gets only the
                    ' degree and percent units with blank space for the numbers. No calculated
                    ' value is written in this branch.
                    str = "         " & _root.TextManager.GetText(TextResourceKeys.度) & "         " & _root.TextManager.GetText(TextResourceKeys.Percent)
                    ' Nine spaces pad each unit here. The unit-table cancel rows further down use
                    ' four spaces.
                    SetData(_row + chr, ASystemInformationColumnKeys.室外温湿度条件, str)
                Next

            Else

                'メジャー係数
                SetData(_row + 0, ASystemInformationColumnKeys.室内外能力比, ts.ContainingCapacityRatio(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")))

                '冷暖房
                '室外機の温湿度条件は読み込み時の空気条件を使用する
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                    SetData(_row + chr, ASystemInformationColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))
                    ' Cooling uses the system's summer dry-bulb temperature and heating its winter
                    ' one, formatted to one decimal. In this block the humidity is appended with
                    ' no format pattern. The unit rows below format it with "0".
                    str = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                    str &= If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString() & _root.TextManager.GetText(TextResourceKeys.Percent)
                    SetData(_row + chr, ASystemInformationColumnKeys.室外温湿度条件, str)
                Next

                ' The equivalent-length cell is a formatted resource text holding the measure
                ' coefficient to one decimal.
                SetData(_row + 0, ASystemInformationColumnKeys.相当長, _root.TextManager.GetFormattedText(70314, New String() {ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))}))

                '合計室内機補正能力
                Dim total_indoor_unit_capacityCool As Decimal = 0
                ' Units without a Master are skipped before IndoorUnitCalcResult is indexed. Such
                ' units add nothing to the total. For example, units of 2.80 and 3.60 kW plus one
                ' unit with no model give "6.40".
                For index As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(index).Master Is Nothing Then Continue For
                    total_indoor_unit_capacityCool += r.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(index).Key).EstimationCapa_kw(CoolHeatKeys.冷房)
                Next
                str = total_indoor_unit_capacityCool.ToString(ConvertFormat("0.00"))
                ' The cooling indoor total goes on the first data row of the block. The heating
                ' total below goes on the second data row in the same column.
                SetData(_row + 0, ASystemInformationColumnKeys.合計室内機補正能力, str)

                ' The loop repeats the cooling one with the heating mode. Both totals are kept,
                ' because the ratio at the end divides each of them by the outdoor total of the
                ' same mode.
                Dim total_indoor_unit_capacityHeat As Decimal = 0
                For index As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(index).Master Is Nothing Then Continue For
                    total_indoor_unit_capacityHeat += r.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(index).Key).EstimationCapa_kw(CoolHeatKeys.暖房)
                Next
                str = total_indoor_unit_capacityHeat.ToString(ConvertFormat("0.00"))
                ' Written to _row + 1, the heating row of the system block.
                SetData(_row + 1, ASystemInformationColumnKeys.合計室内機補正能力, str)

                '合計室外機補正能力
                Dim total_outdoor_unit_capacityCool As Decimal = 0
                Dim total_outdoor_unit_capacityHeat As Decimal = 0
                ' result is shared by the outdoor loops and then reused for the two ratios, so its
                ' value is overwritten at each step.
                Dim result As Decimal = 0

                ' Each outdoor unit adds its own estimated cooling capacity. A unit with no entry
                ' in OutdoorUnitCalcResults adds the system-wide total result instead, so this sum
                ' depends on which units the calculation keyed.
                For index As Integer = 0 To ts.OutdoorUnits.Count - 1
                    ' ContainsKey is checked before OutdoorUnitCalcResult is indexed by the unit's
                    ' key. That check decides between the unit's own figure and the total result.
                    ' Unlike the indoor loop, no Master check is made here.
                    Dim containKey As Boolean = r.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(index).Key)
                    If containKey Then
                        result = r.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(index).Key).EstimationCapa_kw(CoolHeatKeys.冷房)
                    Else
                        result = r.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.冷房)
                    End If
                    ' With two outdoor units where only the first has its own result, the sum is
                    ' that unit's capacity plus TotalOutdoorUnitResult's capacity. For example
                    ' 14.00 + 28.00 gives "42.00".
                    total_outdoor_unit_capacityCool = total_outdoor_unit_capacityCool + result
                Next
                str = total_outdoor_unit_capacityCool.ToString(ConvertFormat("0.00"))
                SetData(_row + 0, ASystemInformationColumnKeys.合計室外機補正能力, str)

                ' The heating outdoor total repeats the cooling loop, with the same fallback to
                ' TotalOutdoorUnitResult when the key is absent.
                For index As Integer = 0 To ts.OutdoorUnits.Count - 1
                    Dim containKey As Boolean = r.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(index).Key)
                    If containKey Then
                        result = r.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(index).Key).EstimationCapa_kw(CoolHeatKeys.暖房)
                    Else
                        result = r.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.暖房)
                    End If
                    total_outdoor_unit_capacityHeat = total_outdoor_unit_capacityHeat + result
                Next
                str = total_outdoor_unit_capacityHeat.ToString(ConvertFormat("0.00"))
                ' The heating outdoor total also goes to _row + 1, next to the heating indoor
                ' total.
                SetData(_row + 1, ASystemInformationColumnKeys.合計室外機補正能力, str)


                '室内外能力比
                ' A zero outdoor total (no outdoor unit with a model) gives 0.00, as Decimal
                ' division by zero throws.
                result = If(total_outdoor_unit_capacityCool = 0, 0D, total_indoor_unit_capacityCool / total_outdoor_unit_capacityCool * 100)
                ' The ratio is the indoor total as a percentage of the outdoor total. For example
                ' 6.40 / 8.00 × 100 gives 80, written as "80.00".
                str = result.ToString(ConvertFormat("0.00"))
                SetData(_row + 0, ASystemInformationColumnKeys.室内外補正能力比, str)

                ' The heating ratio uses the heating totals only, with the same zero guard as the
                ' cooling one.
                result = If(total_outdoor_unit_capacityHeat = 0, 0D, total_indoor_unit_capacityHeat / total_outdoor_unit_capacityHeat * 100)
                str = result.ToString(ConvertFormat("0.00"))
                SetData(_row + 1, ASystemInformationColumnKeys.室内外補正能力比, str)

            End If
            ' The system block spans the heading row plus two data rows. This leaves one blank row
            ' before the unit-table headings.
            _row += 3

            ' The unit-table headings start here, on the row after the blank row. Texts that are
            ' stored with "|" are flattened with Replace, the same way as in the system block.
            SetData(_row, AActualCapacityColumnKeys.番号_図番, _root.TextManager.GetText(resourceKey1, resourceKey2, 70).Replace("|", " "))
            SetData(_row, AActualCapacityColumnKeys.室名_品番, _root.TextManager.GetText(resourceKey1, resourceKey2, 41).Replace("|", " "))
            ' Here a second text, read from a different offset, is appended directly after the
            ' heading with no separator, and it is not passed through Replace.
            SetData(_row, AActualCapacityColumnKeys.定格能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 42).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            ' This heading is built from three texts in a row: two heading parts, each with "|"
            ' replaced, then a suffix.
            SetData(_row, AActualCapacityColumnKeys.機種による能力補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 43).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 44).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 80))
            SetData(_row, AActualCapacityColumnKeys.空気条件による能力補正_空気条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 96).Replace("|", " "))
            ' The air-condition group has its group title on the first heading row and its two
            ' sub-headings on the second row.
            SetData(_row + 1, AActualCapacityColumnKeys.空気条件による能力補正_空気条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 75).Replace("|", " "))
            SetData(_row + 1, AActualCapacityColumnKeys.空気条件による能力補正_補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 76).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 80))
            ' The elevation column carries a first-row heading with its own suffix, and a
            ' second-row sub-heading with the suffix read from offset 83. The length and
            ' coefficient columns next to it have only second-row headings.
            SetData(_row, AActualCapacityColumnKeys.配管相当長による能力補正_高低差, _root.TextManager.GetText(resourceKey1, resourceKey2, 51).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 64))
            SetData(_row + 1, AActualCapacityColumnKeys.配管相当長による能力補正_高低差, _root.TextManager.GetText(resourceKey1, resourceKey2, 71).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 83))
            SetData(_row + 1, AActualCapacityColumnKeys.配管相当長による能力補正_相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 72).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 83))
            SetData(_row + 1, AActualCapacityColumnKeys.配管相当長による能力補正_補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 76).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 80))
            SetData(_row, AActualCapacityColumnKeys.除霜による能力補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 53).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 55).Replace("|", " "))
            ' The kW column's first-row heading names the corrected capacity. The second heading
            ' row carries separate unit texts for the kW and kcal/h columns, read from offsets 84
            ' and 82.
            SetData(_row, AActualCapacityColumnKeys.補正能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 59).Replace("|", " "))
            SetData(_row + 1, AActualCapacityColumnKeys.補正能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 84))
            SetData(_row + 1, AActualCapacityColumnKeys.補正能力_kcal_h, _root.TextManager.GetText(resourceKey1, resourceKey2, 82))
            SetData(_row, AActualCapacityColumnKeys.室内外補正能力比による補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 61).Replace("|", " "))
            ' The actual-capacity kW and kcal/h columns use the same pattern as the
            ' corrected-capacity pair: one name on the first row, and unit texts at offsets 84 and
            ' 82 on the second.
            SetData(_row, AActualCapacityColumnKeys.実能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 62).Replace("|", " "))
            SetData(_row + 1, AActualCapacityColumnKeys.実能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 84))
            SetData(_row + 1, AActualCapacityColumnKeys.実能力_kcal_h, _root.TextManager.GetText(resourceKey1, resourceKey2, 82))
            ' The heater heading closes the heading rows. Its column is filled only for indoor
            ' units with a heater.
            SetData(_row, AActualCapacityColumnKeys.電気ヒータ, _root.TextManager.GetText(resourceKey1, resourceKey2, 63).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            ' The unit-table headings take two rows: units on the second row under the names on
            ' the first.
            _row += 2

            ' With no system, only the headings are written. _row still moves on by the final two
            ' rows.
            If ts Is Nothing Then

            ElseIf ts.OutdoorUnitDivision.ActualCapacityCancel Then

                '室外機のみデータを入れる
                For Each unit As OutdoorUnit In ts.OutdoorUnits
                    ' Outdoor units without a Master are skipped, so they take no rows in the
                    ' table.
                    If unit.Master Is Nothing Then Continue For
                    ' An outdoor unit puts its drawing number and model name on its second row
                    ' only. The first row of those columns stays empty.
                    SetData(_row + 1, AActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row + 1, AActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, AActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))
                        ' The cancel rows get only the unit markers in the air-condition column.
                        ' No capacity or coefficient columns are written for any unit in this
                        ' branch.
                        str = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                        SetData(_row + chr, AActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)
                    Next
                    ' Each unit takes two rows whatever was written. For example, two outdoor
                    ' units starting at row 20 leave _row at 24.
                    _row += 2
                Next
                ' Indoor units follow all outdoor units. They are listed in collection order, and
                ' their numbers come from IndexOf and not from their position in this loop.
                For Each unit As IndoorUnit In ts.IndoorUnits
                    If unit.Master Is Nothing Then Continue For
                    ' The leading apostrophe is the spreadsheet text marker. Without it "(3)" can
                    ' be read as the number -3. The number is the unit's IndexOf plus one, so
                    ' IndexOf 2 gives "'(3)".
                    SetData(_row, AActualCapacityColumnKeys.番号_図番, "'" & "(" & (unit.IndexOf + 1).ToString & ")")
                    SetData(_row + 1, AActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    ' Indoor units put the room name on the first row and the model name on the
                    ' second row, under the number and the drawing number.
                    SetData(_row, AActualCapacityColumnKeys.室名_品番, unit.RoomName)
                    SetData(_row + 1, AActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, AActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))
                        str = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                        SetData(_row + chr, AActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)
                    Next
                    _row += 2
                Next
            Else

                ' The outdoor units come first in the calculated table, then the indoor units, in
                ' the same order as the cancel branch.
                For Each unit As OutdoorUnit In ts.OutdoorUnits
                    If unit.Master Is Nothing Then Continue For
                    ' r1 holds each figure just before it is formatted. It is declared once per
                    ' outdoor unit and reused for every column.
                    Dim r1 As Decimal
                    SetData(_row + 1, AActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row + 1, AActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)

                    ' Elevation and equivalent length come from the system-wide result, so every
                    ' outdoor unit shows the same two values. The equivalent-length cell shows the
                    ' cooling value only.
                    r1 = r.SystemCalcResult.Elevation
                    ' The outdoor elevation is formatted to one decimal on the unit's first row
                    ' only. It is not repeated on the heating row.
                    SetData(_row, AActualCapacityColumnKeys.配管相当長による能力補正_高低差, r1.ToString(ConvertFormat("0.0")))

                    r1 = r.SystemCalcResult.CalcLength(CoolHeatKeys.冷房)
                    SetData(_row, AActualCapacityColumnKeys.配管相当長による能力補正_相当長, r1.ToString(ConvertFormat("0.0")))

                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, AActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))

                        ' The rated capacity is read from this unit's own result for each mode,
                        ' looked up directly by unit.Key.
                        r1 = r.OutdoorUnitCalcResult(unit.Key).RatedCapacity(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.定格能力, r1.ToString(ConvertFormat("0.0")))

                        ' The model correction coefficient and the air and length coefficients
                        ' come from the total outdoor result and are shared by all outdoor units.
                        ' Rated and corrected capacities are per unit and looked up by unit.Key.
                        r1 = r.TotalOutdoorUnitResult.ContainingCapacityRatio(chr)
                        ' Although the column is named for the model correction coefficient, the
                        ' value written is TotalOutdoorUnitResult.ContainingCapacityRatio for the
                        ' current mode, to two decimals.
                        SetData(_row + chr, AActualCapacityColumnKeys.機種による能力補正係数, r1.ToString(ConvertFormat("0.00")))

                        str = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        ' In the unit table the humidity is formatted with "0", so it appears as a
                        ' whole number, for example "45%".
                        str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        SetData(_row + chr, AActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        r1 = r.TotalOutdoorUnitResult.CapaEstimationByTemp(chr)
                        ' The air and length coefficients are read for the current mode, so the
                        ' cooling and heating rows can differ.
                        SetData(_row + chr, AActualCapacityColumnKeys.空気条件による能力補正_補正係数, r1.ToString(ConvertFormat("0.00")))

                        r1 = r.TotalOutdoorUnitResult.CapaEstimationByLength(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.配管相当長による能力補正_補正係数, r1.ToString(ConvertFormat("0.00")))

                        ' The defrost coefficient is always shown for heating. For cooling it is
                        ' shown only for the PAC_B water-source 2WAY and 3WAY multi groups; every
                        ' other group leaves the cooling cell empty.
                        If chr = CoolHeatKeys.暖房 Then
                            ' The heating defrost coefficient is read from the total result, like
                            ' the other shared coefficients.
                            r1 = r.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(chr)
                            SetData(_row + chr, AActualCapacityColumnKeys.除霜による能力補正係数, r1.ToString(ConvertFormat("0.00")))
                        ElseIf ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ _
                            Or ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ Then
                            r1 = r.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(chr)
                            SetData(_row + chr, AActualCapacityColumnKeys.除霜による能力補正係数, r1.ToString(ConvertFormat("0.00")))
                        Else
                            '処理なし
                        End If

                        ' The corrected capacity is per unit and shown in kW to two decimals. The
                        ' kcal/h figure next to it is read separately from the result and not
                        ' converted here.
                        r1 = r.OutdoorUnitCalcResult(unit.Key).EstimationCapa_kw(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.補正能力_kW, r1.ToString(ConvertFormat("0.00")))

                        r1 = r.OutdoorUnitCalcResult(unit.Key).EstimationCapa_kcal(chr)
                        ' Kilocalories per hour are formatted as whole numbers with "0".
                        SetData(_row + chr, AActualCapacityColumnKeys.補正能力_kcal_h, r1.ToString(ConvertFormat("0")))

                    Next
                    ' Each unit occupies exactly two rows. The loop body must not write beyond
                    ' _row + 1.
                    _row += 2
                Next

                ' Indoor units read everything from IndoorUnitCalcResult by unit.Key. Only units
                ' with a Master reach the lookup.
                For Each unit As IndoorUnit In ts.IndoorUnits
                    If unit.Master Is Nothing Then Continue For
                    Dim r1 As Decimal 'Result1
                    SetData(_row, AActualCapacityColumnKeys.番号_図番, "'" & "(" & (unit.IndexOf + 1).ToString & ")")
                    SetData(_row + 1, AActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row, AActualCapacityColumnKeys.室名_品番, unit.RoomName)
                    SetData(_row + 1, AActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)

                    ' The indoor elevation and cooling equivalent length go on the first row only.
                    r1 = r.IndoorUnitCalcResult(unit.Key).Elevation
                    ' Each indoor unit shows its own elevation, unlike outdoor units, which all
                    ' share the system value.
                    SetData(_row, AActualCapacityColumnKeys.配管相当長による能力補正_高低差, r1.ToString(ConvertFormat("0.0")))

                    r1 = r.IndoorUnitCalcResult(unit.Key).CalcLength(CoolHeatKeys.冷房)
                    SetData(_row, AActualCapacityColumnKeys.配管相当長による能力補正_相当長, r1.ToString(ConvertFormat("0.0")))

                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, AActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))

                        ' The rated capacity comes from the calculation result for this unit and
                        ' mode, not straight from the model data.
                        r1 = r.IndoorUnitCalcResult(unit.Key).RatedCapacity(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.定格能力, r1.ToString(ConvertFormat("0.0")))

                        ' Indoor rows use the unit's own temperature conditions. Outdoor rows use
                        ' the system's.
                        str = If(chr = CoolHeatKeys.冷房, unit.Temperature.DB.Summer, unit.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, unit.Temperature.RH.Summer, unit.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        SetData(_row + chr, AActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        r1 = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByTemp(chr)
                        ' This and several later values are formatted with a plain pattern and not
                        ' through ConvertFormat. Keep the pattern in mind when the output format
                        ' is changed.
                        SetData(_row + chr, AActualCapacityColumnKeys.空気条件による能力補正_補正係数, r1.ToString("0.00"))

                        r1 = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByLength(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.配管相当長による能力補正_補正係数, r1.ToString("0.00"))

                        r1 = r.IndoorUnitCalcResult(unit.Key).EstimationCapa_kw(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.補正能力_kW, r1.ToString(ConvertFormat("0.00")))

                        r1 = r.IndoorUnitCalcResult(unit.Key).EstimationCapa_kcal(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.補正能力_kcal_h, r1.ToString("0"))

                        ' Only layout A shows the coefficient taken from the indoor/outdoor
                        ' corrected-capacity ratio. The other layouts have no column for it.
                        r1 = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByInOut(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.室内外補正能力比による補正係数, r1.ToString("0.00"))

                        ' The actual capacity is the last figure of the chain, written in kW and
                        ' kcal/h to the two rightmost value columns before the heater column.
                        r1 = r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.実能力_kW, r1.ToString(ConvertFormat("0.00")))

                        r1 = r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kcal(chr)
                        SetData(_row + chr, AActualCapacityColumnKeys.実能力_kcal_h, r1.ToString("0"))

                        ' The heater capacity is written only on the heating row, and only when it
                        ' is positive.
                        If chr = CoolHeatKeys.暖房 And unit.Master.HeaterCapacity > 0 Then
                            ' The heater value comes from the model data, not from the calculation
                            ' result, and is formatted to two decimals.
                            SetData(_row + chr, AActualCapacityColumnKeys.電気ヒータ, unit.Master.HeaterCapacity.ToString(ConvertFormat("0.00")))
                        End If

                    Next

                    ' This closes the indoor unit's two rows. For example, one outdoor and two
                    ' indoor units starting at row 6 end at row 12, and the final += 2 below puts
                    ' the next name line on row 14.
                    _row += 2
                Next

            End If

            ' Leaves blank rows after the table so the next system's name line starts clear of it.
            _row += 2

        End Sub

        ''' <summary>
        ''' 実能力計算書（区分Ｂ）を出力
        ''' </summary>
        ''' <param name="ts">系統</param>
        ''' <remarks></remarks>
        Protected Sub ExportBtypeActualCapacity(ByVal ts As TubingSystem)

            'テキストキー
            Dim resourceKey1 As TextResourceKeys = TextResourceKeys.実能力計算結果確認
            ' Layout B reads all of its headings from the same 実能力計算結果確認 Spread set as layout A.
            ' The one exception is the rated-capacity heading when cancelHeater is set.
            Dim resourceKey2 As TestResourceOffsetKeys
            ' cancelHeater starts False and can only become True. It is computed once, before any
            ' heading is written, so the heading choice below covers the whole table.
            Dim cancelHeater As Boolean

            Dim str As String 'temporary setting
            resourceKey2 = TestResourceOffsetKeys.Spread
            cancelHeater = False

            ''系統ごとの実能力計算を行う
            Dim r As CalculationActualCapacity = Nothing
            If Not ts Is Nothing Then
                ' Layout B calls the same calculation as the other layouts and reads only indoor
                ' results from it.
                r = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
                ' cancelHeater is True as soon as any indoor unit has a positive CoolMax or
                ' CoolMax2. It only switches the rated-capacity heading to the text from the
                ' 印刷_実能力計算表_旧 set. The heater column is still filled below.
                For Each unit As IndoorUnit In ts.IndoorUnits
                    ' Units without a Master are skipped before their CoolMax values are read.
                    If unit.Master Is Nothing Then Continue For
                    ' Or evaluates both sides. A unit with CoolMax 0 and CoolMax2 2.5 still sets
                    ' the flag. Exit For stops at the first match.
                    If unit.Master.CoolMax > 0 Or unit.Master.CoolMax2 > 0 Then
                        cancelHeater = True
                        Exit For
                    End If
                Next
            End If

            ' Layout B's system block adds the typical outdoor unit's model name. Its
            ' capacity-ratio heading uses a different text index from layouts A and C.
            SetData(_row, BSystemInformationColumnKeys.室外機, _root.TextManager.GetText(resourceKey1, resourceKey2, 20))
            SetData(_row, BSystemInformationColumnKeys.室内外能力比, _root.TextManager.GetText(resourceKey1, resourceKey2, 35).Replace("|", " "))
            SetData(_row, BSystemInformationColumnKeys.室外温湿度条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 36).Replace("|", " "))
            ' The equivalent-length heading sits in the fifth and last system-block column of
            ' layout B.
            SetData(_row, BSystemInformationColumnKeys.相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 24))
            ' As in layout A, the values go on the two rows below the headings.
            _row += 1

            ' Layout B has no actual-capacity cancel branch. It always writes values when ts is
            ' present.
            If ts Is Nothing Then

            Else

                '室外機
                If Not ts.OutdoorUnits.Typical Is Nothing AndAlso Not ts.OutdoorUnits.Typical.Master Is Nothing Then
                    ' Without a typical outdoor unit, or without its Master, the model cell stays
                    ' empty and the other values are still written.
                    SetData(_row, BSystemInformationColumnKeys.室外機, ts.OutdoorUnits.Typical.Master.ModelName)
                End If

                '冷暖房
                SetData(_row + 0, BSystemInformationColumnKeys.室内外能力比, ts.ContainingCapacityRatio(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")))

                '室外機の温湿度条件は読み込み時の空気条件を使用する
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                    SetData(_row + chr, BSystemInformationColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))
                    str = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                    ' As in the other system blocks, the humidity is appended with no format
                    ' pattern.
                    str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString() & _root.TextManager.GetText(TextResourceKeys.Percent)
                    SetData(_row + chr, BSystemInformationColumnKeys.室外温湿度条件, str)
                Next

                ' The formatted text receives a single argument: the measure coefficient to one
                ' decimal.
                SetData(_row + 0, BSystemInformationColumnKeys.相当長, _root.TextManager.GetFormattedText(70314, New String() {ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))}))

            End If
            ' The block takes the heading row plus two data rows, then one blank row, before the
            ' unit headings.
            _row += 3

            ' The number/drawing heading here is read from offset 65. Layouts A and C use other
            ' offsets for the same column.
            SetData(_row, BActualCapacityColumnKeys.番号_図番, _root.TextManager.GetText(resourceKey1, resourceKey2, 65).Replace("|", " "))
            SetData(_row, BActualCapacityColumnKeys.室名_品番, _root.TextManager.GetText(resourceKey1, resourceKey2, 41).Replace("|", " "))
            If cancelHeater Then
                ' This branch takes offset 11 of the Base set of the 印刷_実能力計算表_旧 texts. It then
                ' appends the same unit suffix from offset 81 as the other branch.
                SetData(_row, BActualCapacityColumnKeys.定格能力, _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 11).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            Else
                SetData(_row, BActualCapacityColumnKeys.定格能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 42).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            End If
            ' Layout B shows the indoor corrected capacity directly after the rated capacity, with
            ' the same unit suffix from offset 81.
            SetData(_row, BActualCapacityColumnKeys.室内ユニットの補正能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 90).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            SetData(_row, BActualCapacityColumnKeys.室内温湿度条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 56).Replace("|", " "))
            ' The temperature-coefficient heading joins two flattened parts and a suffix read from
            ' offset 66.
            SetData(_row, BActualCapacityColumnKeys.温度条件による能力補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 48).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 49).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 66))
            SetData(_row, BActualCapacityColumnKeys.配管相当長による能力補正係数_高低差, _root.TextManager.GetText(resourceKey1, resourceKey2, 97).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 80))
            SetData(_row + 1, BActualCapacityColumnKeys.配管相当長による能力補正係数_高低差, _root.TextManager.GetText(resourceKey1, resourceKey2, 71).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 83))
            SetData(_row + 1, BActualCapacityColumnKeys.配管相当長による能力補正係数_相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 72).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 83))
            SetData(_row + 1, BActualCapacityColumnKeys.配管相当長による能力補正係数_補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 76).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 80))
            ' The actual-capacity heading takes the kW column's first row. The unit texts for kW
            ' and kcal/h go on the second row.
            SetData(_row, BActualCapacityColumnKeys.実能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 94).Replace("|", " "))
            SetData(_row + 1, BActualCapacityColumnKeys.実能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 84))
            SetData(_row + 1, BActualCapacityColumnKeys.実能力_kcal_h, _root.TextManager.GetText(resourceKey1, resourceKey2, 82))
            SetData(_row, BActualCapacityColumnKeys.電気ヒータ, _root.TextManager.GetText(resourceKey1, resourceKey2, 95).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            ' The table headings take two rows, and the first unit starts directly under them.
            _row += 2

            If ts Is Nothing Then

            Else
                ' Layout B lists only indoor units. Outdoor units appear only through the model
                ' name in the system block.
                For Each unit As IndoorUnit In ts.IndoorUnits
                    ' A unit without a Master gets no rows and is not looked up in the results.
                    If unit.Master Is Nothing Then Continue For
                    SetData(_row, BActualCapacityColumnKeys.番号_図番, "'" & "(" & (unit.IndexOf + 1).ToString & ")")
                    SetData(_row + 1, BActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row, BActualCapacityColumnKeys.室名_品番, unit.RoomName)
                    SetData(_row + 1, BActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    ' Elevation and the cooling equivalent length go on the first row only,
                    ' formatted to one decimal.
                    SetData(_row, BActualCapacityColumnKeys.配管相当長による能力補正係数_高低差, r.IndoorUnitCalcResult(unit.Key).Elevation.ToString(ConvertFormat("0.0")))
                    SetData(_row, BActualCapacityColumnKeys.配管相当長による能力補正係数_相当長, r.IndoorUnitCalcResult(unit.Key).CalcLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0")))

                    ' In this layout the heater capacity goes on the unit's first (cooling) row.
                    ' Layouts A and D put it on the heating row. It is left empty when the
                    ' capacity is 0 or less.
                    If unit.Master.HeaterCapacity > 0 Then
                        ' Layout B writes the heater value before the mode loop, independent of
                        ' cancelHeater.
                        SetData(_row, BActualCapacityColumnKeys.電気ヒータ, unit.Master.HeaterCapacity.ToString(ConvertFormat("0.00")))
                    End If

                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, BActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, resourceKey2, 11 + chr))
                        ' Rated capacity is formatted to one decimal and the corrected capacity in
                        ' the next column to two decimals, for the current mode's row.
                        SetData(_row + chr, BActualCapacityColumnKeys.定格能力, r.IndoorUnitCalcResult(unit.Key).RatedCapacity(chr).ToString(ConvertFormat("0.0")))
                        SetData(_row + chr, BActualCapacityColumnKeys.室内ユニットの補正能力, r.IndoorUnitCalcResult(unit.Key).EstimationCapa_kw(chr).ToString(ConvertFormat("0.00")))

                        str = If(chr = CoolHeatKeys.冷房, unit.Temperature.DB.Summer, unit.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, unit.Temperature.RH.Summer, unit.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)

                        SetData(_row + chr, BActualCapacityColumnKeys.室内温湿度条件, str)
                        ' Layout B shows the temperature coefficient and the length coefficient
                        ' for each mode. Unlike layout A, it has no defrost or in/out ratio
                        ' column.
                        SetData(_row + chr, BActualCapacityColumnKeys.温度条件による能力補正係数, r.IndoorUnitCalcResult(unit.Key).CapaEstimationByTemp(chr).ToString(ConvertFormat("0.00")))
                        SetData(_row + chr, BActualCapacityColumnKeys.配管相当長による能力補正係数_補正係数, r.IndoorUnitCalcResult(unit.Key).CapaEstimationByLength(chr).ToString(ConvertFormat("0.00")))
                        SetData(_row + chr, BActualCapacityColumnKeys.実能力_kW, r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(chr).ToString(ConvertFormat("0.00")))
                        ' The kW and kcal/h actual capacities end the mode row. kcal/h is
                        ' formatted with "0", so it has no decimals.
                        SetData(_row + chr, BActualCapacityColumnKeys.実能力_kcal_h, r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kcal(chr).ToString(ConvertFormat("0")))
                    Next
                    ' Each indoor unit takes exactly two rows.
                    _row += 2
                Next
            End If
            ' After the table two rows are skipped. With three indoor units starting on row 8, the
            ' last unit ends on row 13 and the next name line starts on row 16.
            _row += 2

        End Sub


        ''' <summary>
        ''' 実能力計算書（区分Ｃ）を出力
        ''' </summary>
        ''' <param name="ts">系統</param>
        ''' <remarks></remarks>
        Protected Sub ExportCtypeActualCapacity(ByVal ts As TubingSystem)

            'テキストキー
            Dim resourceKey1 As TextResourceKeys = TextResourceKeys.実能力計算結果確認
            ' resourceKey2 supplies labels and unit suffixes, and resourceKey3 supplies the
            ' unit-table headings.
            Dim resourceKey2 As TestResourceOffsetKeys
            Dim resourceKey3 As TestResourceOffsetKeys

            resourceKey2 = TestResourceOffsetKeys.Spread
            ' Layout C takes its unit-table headings from the Message offsets 0 to 15 of the same
            ' text set. Unit suffixes still come from the Spread offsets.
            resourceKey3 = TestResourceOffsetKeys.Message

            ' Layout C's capacity-ratio heading is read from offset 21. Layout A reads the same
            ' column's heading from offset 35.
            SetData(_row, CSystemInformationColumnKeys.室内外能力比, _root.TextManager.GetText(resourceKey1, resourceKey2, 21).Replace("|", " "))
            SetData(_row, CSystemInformationColumnKeys.室外温湿度条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 34).Replace("|", " "))
            SetData(_row, CSystemInformationColumnKeys.相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 24))
            ' The system block of layout C has four columns and no totals.
            _row += 1

            ' With no system, only the system headings are written here.
            If ts Is Nothing Then

            Else
                'メジャー係数
                SetData(_row + 0, CSystemInformationColumnKeys.室内外能力比, ts.ContainingCapacityRatio(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")))

                '冷暖房
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                    ' The label uses the Spread set written out by name, which here is the same
                    ' set as resourceKey2.
                    SetData(_row + chr, CSystemInformationColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 11 + chr))
                    Dim str As String = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                    str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString() & _root.TextManager.GetText(TextResourceKeys.Percent)
                    SetData(_row + chr, CSystemInformationColumnKeys.室外温湿度条件, str)
                Next

                ' The equivalent-length cell takes the measure coefficient through the formatted
                ' text, as in layouts A and B.
                SetData(_row + 0, CSystemInformationColumnKeys.相当長, _root.TextManager.GetFormattedText(70314, New String() {ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))}))

            End If
            ' After the heading row, the two data rows and a blank row, _row points at the first
            ' unit-table heading row.
            _row += 3

            ' Message offsets 0 to 14 hold the column headings, in the same order as
            ' CActualCapacityColumnKeys. Offset 15 labels the totals row at the end.
            SetData(_row, CActualCapacityColumnKeys.番号_図番, _root.TextManager.GetText(resourceKey1, resourceKey3, 0).Replace("|", " "))
            SetData(_row, CActualCapacityColumnKeys.室名_品番, _root.TextManager.GetText(resourceKey1, resourceKey3, 1).Replace("|", " "))
            ' The unit suffixes for capacity columns come from Spread offset 81, the same text
            ' that layouts A and B use.
            SetData(_row, CActualCapacityColumnKeys.定格能力, _root.TextManager.GetText(resourceKey1, resourceKey3, 2).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            SetData(_row, CActualCapacityColumnKeys.室内外接続容量比, _root.TextManager.GetText(resourceKey1, resourceKey3, 3).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 80))
            SetData(_row, CActualCapacityColumnKeys.空気条件による能力補正_空気条件, _root.TextManager.GetText(resourceKey1, resourceKey3, 4).Replace("|", " "))
            ' Only the air-condition group uses a second heading row for its sub-headings. The
            ' correction-ratio column has only that second-row heading.
            SetData(_row + 1, CActualCapacityColumnKeys.空気条件による能力補正_空気条件, _root.TextManager.GetText(resourceKey1, resourceKey3, 5).Replace("|", " "))
            SetData(_row + 1, CActualCapacityColumnKeys.空気条件による能力補正_補正比, _root.TextManager.GetText(resourceKey1, resourceKey3, 6).Replace("|", " ") + _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 80))
            SetData(_row, CActualCapacityColumnKeys.補正能力, _root.TextManager.GetText(resourceKey1, resourceKey3, 7).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            ' The elevation, length and coefficient headings are not passed through Replace,
            ' unlike most other headings.
            SetData(_row, CActualCapacityColumnKeys.配管相当長による補正_高低差, _root.TextManager.GetText(resourceKey1, resourceKey3, 8))
            ' The length-group sub-headings on the second row get suffixes read from Spread
            ' offsets 83 and 80.
            SetData(_row + 1, CActualCapacityColumnKeys.配管相当長による補正_高低差, _root.TextManager.GetText(resourceKey1, resourceKey3, 9) & _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 83))
            SetData(_row + 1, CActualCapacityColumnKeys.配管相当長による補正_相当長, _root.TextManager.GetText(resourceKey1, resourceKey3, 10) & _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 83))
            SetData(_row + 1, CActualCapacityColumnKeys.配管相当長による補正_補正係数, _root.TextManager.GetText(resourceKey1, resourceKey3, 11) & _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 80))
            ' The distribution-ratio heading gets the Spread offset 80 suffix, and the values
            ' below are shown as percentages.
            SetData(_row, CActualCapacityColumnKeys.室内機配分比率, _root.TextManager.GetText(resourceKey1, resourceKey3, 12).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 80))
            SetData(_row, CActualCapacityColumnKeys.室内機補正能力, _root.TextManager.GetText(resourceKey1, resourceKey3, 13).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            ' The actual-capacity column is the last one in layout C. It also receives the indoor
            ' totals at the end of the table.
            SetData(_row, CActualCapacityColumnKeys.実能力, _root.TextManager.GetText(resourceKey1, resourceKey3, 14).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            ' The table headings take two rows.
            _row += 2

            '系統ごとの実能力計算を行う
            Dim r As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)

            ' Everything from here down needs both ts and r.
            If ts Is Nothing Then

            Else
                '室外機
                If Not ts.SetOutdoorUnit Is Nothing Then
                    ' A temporary OutdoorUnit is built only to obtain a key for the set outdoor
                    ' unit's master. If that key has no per-unit result, the system-wide total
                    ' result supplies the rated and corrected capacities.
                    Dim st As New OutdoorUnit
                    Dim hasUnitResult As Boolean
                    ' Master is set before Key is read, and nothing else is assigned to st.
                    st.Master = ts.SetOutdoorUnit
                    ' hasUnitResult decides per unit whether values come from the unit's own result or
                    ' from TotalOutdoorUnitResult. The cooling and heating rows of one unit always
                    ' use the same source.
                    hasUnitResult = r.OutdoorUnitCalcResults.ContainsKey(st.Key)
                    '定格
                    SetData(_row, CActualCapacityColumnKeys.室名_品番, st.Master.ModelName)
                    ' Only the set outdoor unit's row shows the capacity ratio. It has no drawing
                    ' number, and it takes two rows like every other unit.
                    SetData(_row, CActualCapacityColumnKeys.室内外接続容量比, ts.ContainingCapacityRatio(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0")))

                    ' The set outdoor unit's row shows the rated capacity, the air condition and
                    ' the corrected capacity for each mode. It has no length values.
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, CActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 11 + chr))
                        Dim result As Decimal
                        If hasUnitResult Then
                            ' For a unit with its own result, the rated capacity is read by st.Key
                            ' and formatted to one decimal.
                            result = r.OutdoorUnitCalcResult(st.Key).RatedCapacity(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.定格能力, result.ToString(ConvertFormat("0.0")))
                        Else
                            ' Without a matching entry, TotalOutdoorUnitResult supplies the rated
                            ' capacity, so the row shows the system-wide figure.
                            result = r.TotalOutdoorUnitResult.RatedCapacity(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.定格能力, result.ToString(ConvertFormat("0.0")))
                        End If

                        Dim str As String = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        ' The set outdoor unit shows the system's temperature conditions, with
                        ' humidity as a whole number.
                        SetData(_row + chr, CActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        '環境条件
                        If hasUnitResult Then
                            ' TempCapacity2 is the capacity after the air-condition correction. It
                            ' is written to the corrected-capacity column to two decimals.
                            result = r.OutdoorUnitCalcResult(st.Key).TempCapacity2(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.補正能力, result.ToString(ConvertFormat("0.00")))
                        Else
                            result = r.TotalOutdoorUnitResult.TempCapacity2(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.補正能力, result.ToString(ConvertFormat("0.00")))
                        End If

                    Next
                    ' The set outdoor unit takes two rows like any other unit. If there is none,
                    ' the individual outdoor units start directly under the headings.
                    _row += 2
                End If

                ' Individual outdoor units follow the set unit. Each chooses its own result or the
                ' total result through ContainsKey, just as the set unit did.
                For Each unit As OutdoorUnit In ts.OutdoorUnits
                    If unit.Master Is Nothing Then Continue For
                    Dim hasUnitResult As Boolean
                    hasUnitResult = r.OutdoorUnitCalcResults.ContainsKey(unit.Key)
                    ' The drawing number goes on the unit's second row. Unlike layouts A and D,
                    ' the model name goes on the first row.
                    SetData(_row + 1, CActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row, CActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, CActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 11 + chr))
                        Dim result As Decimal
                        If hasUnitResult Then
                            ' When the unit has its own entry, the rated capacity for each mode is
                            ' read from it.
                            result = r.OutdoorUnitCalcResult(unit.Key).RatedCapacity(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.定格能力, result.ToString(ConvertFormat("0.0")))
                        Else
                            ' With no entry for this unit, the rated capacity falls back to
                            ' TotalOutdoorUnitResult, as for the set unit.
                            result = r.TotalOutdoorUnitResult.RatedCapacity(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.定格能力, result.ToString(ConvertFormat("0.0")))
                        End If

                        Dim str As String = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        ' Outdoor rows use the system's temperature conditions, not the unit's.
                        SetData(_row + chr, CActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        '空気条件による補正_補正能力
                        If hasUnitResult Then
                            ' The corrected capacity uses the same source as the rated capacity
                            ' above, chosen once per unit.
                            result = r.OutdoorUnitCalcResult(unit.Key).TempCapacity2(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.補正能力, result.ToString(ConvertFormat("0.00")))
                        Else
                            result = r.TotalOutdoorUnitResult.TempCapacity2(chr)
                            SetData(_row + chr, CActualCapacityColumnKeys.補正能力, result.ToString(ConvertFormat("0.00")))
                        End If
                    Next
                    ' Each outdoor unit takes two rows. For example, a set unit plus two outdoor
                    ' units starting at row 10 leave _row at 16.
                    _row += 2
                Next

                ' Indoor units come after every outdoor row, and their numbers come from IndexOf
                ' plus one, as in the other layouts.
                For Each unit As IndoorUnit In ts.IndoorUnits
                    If unit.Master Is Nothing Then Continue For
                    SetData(_row, CActualCapacityColumnKeys.番号_図番, "'" & "(" & (unit.IndexOf + 1).ToString & ")")
                    SetData(_row + 1, CActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    ' In this layout the model name is on the first row and the room name on the
                    ' second, the reverse of the other three layouts.
                    SetData(_row, CActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    SetData(_row + 1, CActualCapacityColumnKeys.室名_品番, unit.RoomName)
                    Dim result As Decimal 'Result1
                    ' The elevation and cooling length are written once per unit, on its first
                    ' row, to one decimal.
                    result = r.IndoorUnitCalcResult(unit.Key).Elevation
                    SetData(_row, CActualCapacityColumnKeys.配管相当長による補正_高低差, result.ToString(ConvertFormat("0.0")))

                    result = r.IndoorUnitCalcResult(unit.Key).CalcLength(CoolHeatKeys.冷房)
                    SetData(_row, CActualCapacityColumnKeys.配管相当長による補正_相当長, result.ToString(ConvertFormat("0.0")))

                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                        SetData(_row + chr, CActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 11 + chr))
                        ' For each mode the indoor row runs from rated capacity through the
                        ' corrections to the actual capacity, left to right.
                        result = r.IndoorUnitCalcResult(unit.Key).RatedCapacity(chr)
                        SetData(_row + chr, CActualCapacityColumnKeys.定格能力, result.ToString(ConvertFormat("0.0")))

                        Dim str As String = If(chr = CoolHeatKeys.冷房, unit.Temperature.DB.Summer, unit.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, unit.Temperature.RH.Summer, unit.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        ' Indoor rows use the unit's own summer or winter conditions.
                        SetData(_row + chr, CActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        '空気条件による補正能力をセット
                        result = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByTemp(chr)
                        ' Here the temperature coefficient goes in the correction-ratio column,
                        ' next to the air condition.
                        SetData(_row + chr, CActualCapacityColumnKeys.空気条件による能力補正_補正比, result.ToString(ConvertFormat("0.00")))

                        ' Three capacities are shown per mode: TempNouryoku after the air
                        ' correction, TempNouryoku3 for the indoor unit after distribution, and
                        ' the final actual capacity.
                        SetData(_row + chr, CActualCapacityColumnKeys.補正能力, r.IndoorUnitCalcResult(unit.Key).TempNouryoku(chr).ToString(ConvertFormat("0.00")))

                        result = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByLength(chr)
                        ' The length coefficient sits between the corrected capacity and the
                        ' distribution ratio.
                        SetData(_row + chr, CActualCapacityColumnKeys.配管相当長による補正_補正係数, result.ToString(ConvertFormat("0.00")))

                        ' The distribution ratio is held as a fraction and shown as a percentage,
                        ' converted to Double first. For example 0.4 becomes "40.00".
                        Dim str1 As Double = CType(r.IndoorUnitCalcResult(unit.Key).Haibunritu(chr), Double) * 100

                        ' The Double is formatted to two decimals. A ratio of 0.25 gives "25.00".
                        SetData(_row + chr, CActualCapacityColumnKeys.室内機配分比率, str1.ToString(ConvertFormat("0.00")))

                        ' TempNouryoku3 is the indoor corrected capacity after distribution,
                        ' written to two decimals.
                        SetData(_row + chr, CActualCapacityColumnKeys.室内機補正能力, r.IndoorUnitCalcResult(unit.Key).TempNouryoku3(chr).ToString(ConvertFormat("0.00")))

                        result = r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(chr)
                        ' The actual capacity in kW is the last value on the unit's row for each
                        ' mode.
                        SetData(_row + chr, CActualCapacityColumnKeys.実能力, result.ToString(ConvertFormat("0.00")))

                    Next

                    ' Each indoor unit takes two rows before the totals row.
                    _row += 2
                Next

                '室内機
                SetData(_row, CActualCapacityColumnKeys.番号_図番, _root.TextManager.GetText(resourceKey1, resourceKey3, 15))
                ' The closing row gives, for cooling and for heating, the sum of every indoor
                ' unit's actual capacity in kW. For example 3.60 + 2.80 gives "6.40". With no
                ' indoor units the sum is "0.00".
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                    ' The totals row repeats the mode labels, so cooling and heating totals sit on
                    ' the same rows as the label texts.
                    SetData(_row + chr, CActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(resourceKey1, TestResourceOffsetKeys.Spread, 11 + chr))
                    Dim total As Decimal = 0
                    For Each unit As IndoorUnit In ts.IndoorUnits
                        ' The total skips units without a Master, just as the listing does, so it
                        ' matches the units shown above.
                        If unit.Master Is Nothing Then Continue For
                        total += r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(chr)
                    Next
                    ' Only the actual-capacity column is filled on the totals row. The other
                    ' columns stay empty.
                    SetData(_row + chr, CActualCapacityColumnKeys.実能力, total.ToString(ConvertFormat("0.00")))
                Next

                ' The totals take two rows. The final += 2 below then leaves blank rows before the
                ' next system.
                _row += 2

            End If

            ' For a Nothing system this is the only step after the headings, so _row still
            ' advances by four past the table heading row.
            _row += 2

        End Sub

        ''' <summary>
        ''' 実能力計算書（区分Ｄ）を出力
        ''' </summary>
        ''' <param name="ts">系統</param>
        ''' <remarks></remarks>
        Protected Sub ExportDtypeActualCapacity(ByVal ts As TubingSystem)

            'テキストキー
            Dim resourceKey1 As TextResourceKeys = TextResourceKeys.実能力計算結果確認_計算DLL
            ' Layout D reads most headings from the 実能力計算結果確認_計算DLL texts. The cooling and heating
            ' labels further down name the 実能力計算結果確認 set directly.
            Dim resourceKey2 As TestResourceOffsetKeys
            Dim str As String
            resourceKey2 = TestResourceOffsetKeys.Spread
            ' str is reused for every formatted value written below.
            str = ""

            ''系統ごとの実能力計算を行う
            Dim r As CalculationActualCapacity = Nothing
            If Not ts Is Nothing Then
                ' The calculation runs once per system. Every figure below comes from this r,
                ' apart from the indoor rated totals, which use GetCapacity.
                r = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
            End If
            ' The system headings of layout D are read from offsets 0 to 5 of the 計算DLL set.
            ' Offset 2 is not used, and no outdoor temperature column exists here.
            SetData(_row, DSystemInformationColumnKeys.室内外能力比, _root.TextManager.GetText(resourceKey1, resourceKey2, 0).Replace("|", " "))
            SetData(_row, DSystemInformationColumnKeys.相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 1))
            SetData(_row, DSystemInformationColumnKeys.室内機定格能力合計, _root.TextManager.GetText(resourceKey1, resourceKey2, 3).Replace("|", " "))
            SetData(_row, DSystemInformationColumnKeys.室外機補正能力合計, _root.TextManager.GetText(resourceKey1, resourceKey2, 4).Replace("|", " "))
            SetData(_row, DSystemInformationColumnKeys.室内機補正能力合計, _root.TextManager.GetText(resourceKey1, resourceKey2, 5).Replace("|", " "))

            ' Values go on the two rows that follow.
            _row += 1


            ' With no system, only headings are written.
            If ts Is Nothing Then

            ElseIf ts.OutdoorUnitDivision.ActualCapacityCancel Then

                '実能力計算結果を行わない
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                    ' Cooling/heating labels here come from the 実能力計算結果確認 text set, not from
                    ' resourceKey1. In the 計算DLL set, offset 11 is the room-name/model column
                    ' heading written below.
                    SetData(_row + chr, DSystemInformationColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))
                Next

            Else

                ' Unlike layouts A, B and C, layout D shows the capacity ratio for both cooling
                ' and heating.
                SetData(_row + 0, DSystemInformationColumnKeys.室内外能力比, ts.ContainingCapacityRatio(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")))
                ' The heating ratio uses the same ContainingCapacityRatio call with the heating
                ' key.
                SetData(_row + 1, DSystemInformationColumnKeys.室内外能力比, ts.ContainingCapacityRatio(CoolHeatKeys.暖房).ToString(ConvertFormat("0.00")))

                ''冷暖房
                For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                    ' Only the labels go in the 冷暖房 column. Layout D's system block has no outdoor
                    ' temperature column.
                    SetData(_row + chr, DSystemInformationColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))
                Next

                ' The equivalent-length value is written on the cooling row only.
                SetData(_row + 0, DSystemInformationColumnKeys.相当長, _root.TextManager.GetFormattedText(70314, New String() {ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))}))

                Dim total_indoor_unit_capacityCool As Decimal = 0
                For index As Integer = 0 To ts.IndoorUnits.Count - 1
                    ' The indoor rated total is summed from each unit's own GetCapacity, not from
                    ' the calculation results.
                    total_indoor_unit_capacityCool = total_indoor_unit_capacityCool + ts.IndoorUnits.ItemAt(index).GetCapacity(CoolHeatKeys.冷房)
                Next
                ' The rated totals are formatted to two decimals. Two units of 2.8 and 3.6 give
                ' "6.40".
                str = total_indoor_unit_capacityCool.ToString(ConvertFormat("0.00"))

                ' The cooling rated total goes to the first data row.
                SetData(_row + 0, DSystemInformationColumnKeys.室内機定格能力合計, str)

                ' Like the cooling loop above, this one has no Master check, so every indoor unit
                ' in the collection is passed to GetCapacity.
                Dim total_indoor_unit_capacityHeat As Decimal = 0
                For index As Integer = 0 To ts.IndoorUnits.Count - 1
                    total_indoor_unit_capacityHeat = total_indoor_unit_capacityHeat + ts.IndoorUnits.ItemAt(index).GetCapacity(CoolHeatKeys.暖房)
                Next
                str = total_indoor_unit_capacityHeat.ToString(ConvertFormat("0.00"))

                ' The heating rated total goes to the second data row, _row + 1.
                SetData(_row + 1, DSystemInformationColumnKeys.室内機定格能力合計, str)

                ''合計室外機補正能力

                Dim total_outdoor_unit_capacityCool As Decimal = 0
                Dim total_outdoor_unit_capacityHeat As Decimal = 0
                ' result holds each outdoor unit's contribution before it is added to the total
                ' for the current mode.
                Dim result As Decimal = 0

                ' The outdoor total is derived in one of two ways, depending on whether the system
                ' has a set outdoor unit. Both branches end in a kW figure.
                If ts.SetOutdoorUnit Is Nothing Then
                    ' With no set outdoor unit, the outdoor total is the sum of each unit's actual
                    ' capacity. Each unit missing from the per-unit results adds the system-wide
                    ' total's actual capacity in its place.
                    For index As Integer = 0 To ts.OutdoorUnits.Count - 1
                        ' ContainsKey is checked before OutdoorUnitCalcResult is indexed, and
                        ' there is no Master check. Each outdoor unit contributes either its own
                        ' figure or the total's.
                        Dim containKey As Boolean = r.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(index).Key)
                        If containKey Then
                            result = r.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(index).Key).ActualCapacity_kw(CoolHeatKeys.冷房)
                        Else
                            result = r.TotalOutdoorUnitResult.ActualCapacity_kw(CoolHeatKeys.冷房)
                        End If
                        ' Example: two units, only the first with its own result of 14.00, while
                        ' the total's actual capacity is 26.00. The sum is 40.00.
                        total_outdoor_unit_capacityCool = total_outdoor_unit_capacityCool + result
                    Next
                Else
                    ' SystemCalcResult is indexed by mode here. Further down, its Elevation and
                    ' CalcLength members are read.
                    If r.SystemCalcResult(CoolHeatKeys.冷房) > 0 Then
                        ' The combined figure multiplies SystemCalcResult(冷房) by three percentage
                        ' factors, dividing each by 100. For example 28.0 × 95 / 100 × 98 / 100 ×
                        ' 100 / 100 gives 26.068, written as "26.07". It is used only when
                        ' SystemCalcResult is positive; otherwise the estimated capacity from the
                        ' total result is used.
                        total_outdoor_unit_capacityCool = ((((r.SystemCalcResult(CoolHeatKeys.冷房) * r.TotalOutdoorUnitResult.CapaEstimationByTemp(CoolHeatKeys.冷房)) / 100) * r.TotalOutdoorUnitResult.CapaEstimationByLength(CoolHeatKeys.冷房)) / 100) * r.TotalOutdoorUnitResult.ContainingCapacityRatio(CoolHeatKeys.冷房) / 100
                    Else
                        ' When SystemCalcResult for cooling is 0 or less, the total's estimated
                        ' capacity is shown instead of the product.
                        total_outdoor_unit_capacityCool = r.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.冷房)
                    End If
                End If

                str = total_outdoor_unit_capacityCool.ToString(ConvertFormat("0.00"))

                ' The cooling outdoor total goes to the first data row.
                SetData(_row + 0, DSystemInformationColumnKeys.室外機補正能力合計, str)

                ' The heating total repeats the same choice between per-unit sums and the set-unit
                ' formula.
                If ts.SetOutdoorUnit Is Nothing Then
                    For index As Integer = 0 To ts.OutdoorUnits.Count - 1
                        Dim containKey As Boolean = r.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(index).Key)
                        If containKey Then
                            result = r.OutdoorUnitCalcResult(ts.OutdoorUnits.ItemAt(index).Key).ActualCapacity_kw(CoolHeatKeys.暖房)
                        Else
                            result = r.TotalOutdoorUnitResult.ActualCapacity_kw(CoolHeatKeys.暖房)
                        End If
                        total_outdoor_unit_capacityHeat = total_outdoor_unit_capacityHeat + result
                    Next

                Else
                    If r.SystemCalcResult(CoolHeatKeys.暖房) > 0 Then
                        ' The heating total has one more factor than the cooling total: the
                        ' defrost coefficient, also a percentage. For example 28.0 × 95 / 100 × 98
                        ' / 100 × 100 / 100 × 90 / 100 gives about 23.46. Keep the two formulas in
                        ' step if a factor is added to one of them.
                        total_outdoor_unit_capacityHeat = (((((r.SystemCalcResult(CoolHeatKeys.暖房) * r.TotalOutdoorUnitResult.CapaEstimationByTemp(CoolHeatKeys.暖房)) / 100) * r.TotalOutdoorUnitResult.CapaEstimationByLength(CoolHeatKeys.暖房)) / 100) * r.TotalOutdoorUnitResult.ContainingCapacityRatio(CoolHeatKeys.暖房) / 100) * r.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.暖房) / 100
                    Else
                        ' If SystemCalcResult for heating is 0 or less, the heating estimated
                        ' capacity from the total result is used.
                        total_outdoor_unit_capacityHeat = r.TotalOutdoorUnitResult.EstimationCapa_kw(CoolHeatKeys.暖房)
                    End If
                End If

                str = total_outdoor_unit_capacityHeat.ToString(ConvertFormat("0.00"))
                ' The heating outdoor total goes to _row + 1.
                SetData(_row + 1, DSystemInformationColumnKeys.室外機補正能力合計, str)

                ''合計室内機補正能力
                Dim total_indoor_unit_capacityCoolcal As Decimal = 0
                For index As Integer = 0 To ts.IndoorUnits.Count - 1
                    ' Units without a Master are skipped before IndoorUnitCalcResult is indexed.
                    If ts.IndoorUnits.ItemAt(index).Master Is Nothing Then Continue For
                    ' The indoor total sums each unit's actual capacity, so it can be compared
                    ' with the outdoor total above for the same mode.
                    total_indoor_unit_capacityCoolcal = total_indoor_unit_capacityCoolcal + r.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(index).Key).ActualCapacity_kw(CoolHeatKeys.冷房)
                Next
                ' For example, indoor actual capacities of 2.50 and 3.20 give "5.70".
                str = total_indoor_unit_capacityCoolcal.ToString(ConvertFormat("0.00"))

                SetData(_row + 0, DSystemInformationColumnKeys.室内機補正能力合計, str)

                ' The heating indoor total follows the same pattern.
                Dim total_indoor_unit_capacityHeatcal As Decimal = 0
                For index As Integer = 0 To ts.IndoorUnits.Count - 1
                    If ts.IndoorUnits.ItemAt(index).Master Is Nothing Then Continue For
                    total_indoor_unit_capacityHeatcal = total_indoor_unit_capacityHeatcal + r.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(index).Key).ActualCapacity_kw(CoolHeatKeys.暖房)
                Next
                str = total_indoor_unit_capacityHeatcal.ToString(ConvertFormat("0.00"))

                SetData(_row + 1, DSystemInformationColumnKeys.室内機補正能力合計, str)
            End If
            ' After the heading row, the two data rows and a blank row, _row reaches the
            ' unit-table heading row.
            _row += 3

            ' The unit-table headings come from offsets 10 to 30 of the 計算DLL set. Offset 11 is
            ' the room-name/model heading.
            SetData(_row, DActualCapacityColumnKeys.番号_図番, _root.TextManager.GetText(resourceKey1, resourceKey2, 10).Replace("|", " "))
            SetData(_row, DActualCapacityColumnKeys.室名_品番, _root.TextManager.GetText(resourceKey1, resourceKey2, 11).Replace("|", " "))
            SetData(_row, DActualCapacityColumnKeys.定格能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 12).Replace("|", " ") & _root.TextManager.GetText(resourceKey1, resourceKey2, 81))
            SetData(_row, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 13).Replace("|", " "))
            ' The second heading row holds the sub-headings of the air and length groups, read
            ' from offsets 21 to 26.
            SetData(_row + 1, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, _root.TextManager.GetText(resourceKey1, resourceKey2, 21).Replace("|", " "))
            SetData(_row + 1, DActualCapacityColumnKeys.空気条件による能力補正_補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 22).Replace("|", " "))
            SetData(_row + 1, DActualCapacityColumnKeys.空気条件による能力補正_補正能力, _root.TextManager.GetText(resourceKey1, resourceKey2, 23).Replace("|", " "))
            SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_高低差, _root.TextManager.GetText(resourceKey1, resourceKey2, 14).Replace("|", " "))
            SetData(_row + 1, DActualCapacityColumnKeys.配管相当長による能力補正_高低差, _root.TextManager.GetText(resourceKey1, resourceKey2, 24).Replace("|", " "))
            SetData(_row + 1, DActualCapacityColumnKeys.配管相当長による能力補正_相当長, _root.TextManager.GetText(resourceKey1, resourceKey2, 25).Replace("|", " "))
            SetData(_row + 1, DActualCapacityColumnKeys.配管相当長による能力補正_補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 26).Replace("|", " "))
            ' In layout D the defrost and heater columns come before the actual capacities. In
            ' layout A the heater is the last column.
            SetData(_row, DActualCapacityColumnKeys.除霜による能力補正係数, _root.TextManager.GetText(resourceKey1, resourceKey2, 15).Replace("|", " "))
            SetData(_row, DActualCapacityColumnKeys.電気ヒータ, _root.TextManager.GetText(resourceKey1, resourceKey2, 16).Replace("|", " "))
            SetData(_row, DActualCapacityColumnKeys.実能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 17).Replace("|", " "))
            ' The unit texts for the kW and kcal/h columns are read from offsets 29 and 30 of the
            ' 計算DLL set and written without Replace.
            SetData(_row + 1, DActualCapacityColumnKeys.実能力_kW, _root.TextManager.GetText(resourceKey1, resourceKey2, 29))
            SetData(_row + 1, DActualCapacityColumnKeys.実能力_kcal_h, _root.TextManager.GetText(resourceKey1, resourceKey2, 30))
            ' The table headings take two rows.
            _row += 2

            ' With no system, the table stays empty.
            If ts Is Nothing Then

            ElseIf ts.OutdoorUnitDivision.ActualCapacityCancel Then

                '実能力計算結果を行わない場合室外機のみデータを入れる
                For Each unit As OutdoorUnit In ts.OutdoorUnits
                    If unit.Master Is Nothing Then Continue For
                    ' Outdoor units show the drawing number and model name on their second row
                    ' only.
                    SetData(_row + 1, DActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row + 1, DActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, DActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))
                        ' Only the degree and percent markers are written, padded with four spaces
                        ' each, with no numbers.
                        str = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)
                    Next
                    ' Each skipped unit takes no rows. Each written unit takes two.
                    _row += 2
                Next
                For Each unit As IndoorUnit In ts.IndoorUnits
                    If unit.Master Is Nothing Then Continue For
                    ' Indoor cancel rows still carry the number, drawing number, room name and
                    ' model, so the list stays complete without capacities.
                    SetData(_row, DActualCapacityColumnKeys.番号_図番, "'" & "(" & (unit.IndexOf + 1).ToString & ")")
                    SetData(_row + 1, DActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row, DActualCapacityColumnKeys.室名_品番, unit.RoomName)
                    SetData(_row + 1, DActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        SetData(_row + chr, DActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))
                        str = "    " & _root.TextManager.GetText(TextResourceKeys.度) & "    " & _root.TextManager.GetText(TextResourceKeys.Percent)
                        ' No capacity or coefficient is written for indoor units in this branch.
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)
                    Next
                    ' Each indoor unit takes two rows, as in every layout.
                    _row += 2
                Next

            Else

                Dim hasSetOutdoorUnit As Boolean = False
                ' r1 is declared once for the whole branch and reused by the set-unit row, the
                ' outdoor units and the indoor units.
                Dim r1 As Decimal 'Result1
                ' When a set outdoor unit exists, hasSetOutdoorUnit becomes True. That unit's row then carries
                ' the system-level values: elevation, equivalent length, air condition, the
                ' temperature, length and defrost coefficients, and the corrected capacity. The
                ' individual outdoor units that follow show only their rated capacity, so those
                ' values are not repeated.
                If Not ts.SetOutdoorUnit Is Nothing Then
                    Dim coolCapacity As Decimal
                    Dim heatCapacity As Decimal
                    ' The rated capacity follows the document's power frequency. The 50 Hz values
                    ' are used only for CycleKeys.Hz50; any other cycle uses the 60 Hz values.
                    coolCapacity = If(ts.Document.Properties.Cycle = CycleKeys.Hz50, ts.SetOutdoorUnit.Cool50Hz, ts.SetOutdoorUnit.Cool60Hz)
                    heatCapacity = If(ts.Document.Properties.Cycle = CycleKeys.Hz50, ts.SetOutdoorUnit.Hot50Hz, ts.SetOutdoorUnit.Hot60Hz)
                    hasSetOutdoorUnit = True
                    ' The set outdoor unit has no drawing number. Its model name goes on the
                    ' second row.
                    SetData(_row + 1, DActualCapacityColumnKeys.室名_品番, ts.SetOutdoorUnit.ModelName)

                    ' The elevation and cooling length come from the system result. They are
                    ' written on the set unit's first row only.
                    r1 = r.SystemCalcResult.Elevation
                    SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_高低差, r1.ToString(ConvertFormat("0.0")))

                    r1 = r.SystemCalcResult.CalcLength(CoolHeatKeys.冷房)
                    SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_相当長, r1.ToString(ConvertFormat("0.0")))

                    'コア能力
                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        ' As in the cancel branch, the labels come from the 実能力計算結果確認 set.
                        SetData(_row + chr, DActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))

                        ' For example, a 60 Hz document shows Cool60Hz on the cooling row and
                        ' Hot60Hz on the heating row.
                        r1 = If(chr = CoolHeatKeys.冷房, coolCapacity, heatCapacity)
                        SetData(_row + chr, DActualCapacityColumnKeys.定格能力, r1.ToString(ConvertFormat("0.0")))

                        str = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        ' The air coefficient comes from the total result. The individual outdoor
                        ' units below repeat it only when no set unit exists.
                        r1 = r.TotalOutdoorUnitResult.CapaEstimationByTemp(chr)
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_補正係数, r1.ToString(ConvertFormat("0.00")))

                        ' Corrected capacity is rated capacity times the temperature coefficient
                        ' as a percentage. For example 28.0 × 95 / 100 gives "26.60".
                        r1 = (If(chr = CoolHeatKeys.冷房, coolCapacity, heatCapacity) * r.TotalOutdoorUnitResult.CapaEstimationByTemp(chr)) / 100
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_補正能力, r1.ToString(ConvertFormat("0.00")))

                        ' The length coefficient also comes from the total result.
                        r1 = r.TotalOutdoorUnitResult.CapaEstimationByLength(chr)
                        SetData(_row + chr, DActualCapacityColumnKeys.配管相当長による能力補正_補正係数, r1.ToString(ConvertFormat("0.00")))

                        ' In this layout the defrost coefficient appears only on the heating row,
                        ' with no group exception.
                        If chr = CoolHeatKeys.暖房 Then
                            r1 = r.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(chr)
                            SetData(_row + chr, DActualCapacityColumnKeys.除霜による能力補正係数, r1.ToString(ConvertFormat("0.00")))
                        End If
                    Next
                    ' The set unit's two rows are followed by the individual outdoor units.
                    _row += 2
                End If

                ' Individual outdoor units always show their own rated capacity. The other columns
                ' depend on hasSetOutdoorUnit.
                For Each unit As OutdoorUnit In ts.OutdoorUnits
                    If unit.Master Is Nothing Then Continue For
                    SetData(_row + 1, DActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    ' Model name and drawing number go on the second row, as for outdoor units in
                    ' the other layouts.
                    SetData(_row + 1, DActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)

                    ' Elevation and equivalent length are system-wide values. They are written on
                    ' each outdoor unit's row only when no set outdoor unit row already carries
                    ' them.
                    If Not hasSetOutdoorUnit Then
                        r1 = r.SystemCalcResult.Elevation
                        SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_高低差, r1.ToString(ConvertFormat("0.0")))

                        r1 = r.SystemCalcResult.CalcLength(CoolHeatKeys.冷房)
                        SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_相当長, r1.ToString(ConvertFormat("0.0")))
                    End If

                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        Dim result As Decimal
                        SetData(_row + chr, DActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))

                        ' The rated capacity is read from the unit's own result by unit.Key, with
                        ' no ContainsKey check.
                        result = r.OutdoorUnitCalcResult(unit.Key).RatedCapacity(chr)
                        SetData(_row + chr, DActualCapacityColumnKeys.定格能力, result.ToString(ConvertFormat("0.0")))

                        ' Without a set outdoor unit, every outdoor unit row carries the
                        ' system-wide air condition and coefficients. With one, these columns stay
                        ' empty on the individual units.
                        If Not hasSetOutdoorUnit Then
                            str = If(chr = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                            str = str & If(chr = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                            ' The system's conditions are shown on every outdoor unit when no set
                            ' unit exists.
                            SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                            result = r.TotalOutdoorUnitResult.CapaEstimationByTemp(chr)
                            SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_補正係数, result.ToString(ConvertFormat("0.00")))

                            ' Same derivation as the set-unit row, but from each unit's own rated
                            ' capacity and the system-wide temperature coefficient. For example
                            ' 14.0 × 95 / 100 gives "13.30".
                            result = r.OutdoorUnitCalcResult(unit.Key).RatedCapacity(chr) * r.TotalOutdoorUnitResult.CapaEstimationByTemp(chr) / 100
                            SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_補正能力, result.ToString(ConvertFormat("0.00")))

                            result = r.TotalOutdoorUnitResult.CapaEstimationByLength(chr)
                            ' The length coefficient comes from the total result, so it is the
                            ' same for every outdoor unit.
                            SetData(_row + chr, DActualCapacityColumnKeys.配管相当長による能力補正_補正係数, result.ToString(ConvertFormat("0.00")))

                            If chr = CoolHeatKeys.暖房 Then
                                result = r.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(chr)
                                ' The defrost coefficient is written on the heating row only.
                                SetData(_row + chr, DActualCapacityColumnKeys.除霜による能力補正係数, result.ToString(ConvertFormat("0.00")))
                            End If

                        End If
                    Next
                    ' Two rows per outdoor unit, whichever branch was taken.
                    _row += 2
                Next

                ' Indoor units come last and read everything from IndoorUnitCalcResult by
                ' unit.Key.
                For Each unit As IndoorUnit In ts.IndoorUnits
                    If unit.Master Is Nothing Then Continue For
                    SetData(_row, DActualCapacityColumnKeys.番号_図番, "'" & "(" & (unit.IndexOf + 1).ToString & ")")
                    SetData(_row + 1, DActualCapacityColumnKeys.番号_図番, unit.DrawingNumber)
                    SetData(_row, DActualCapacityColumnKeys.室名_品番, unit.RoomName)
                    SetData(_row + 1, DActualCapacityColumnKeys.室名_品番, unit.Master.ModelName)

                    r1 = r.IndoorUnitCalcResult(unit.Key).Elevation
                    ' Each indoor unit shows its own elevation and cooling length, on its first
                    ' row.
                    SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_高低差, r1.ToString(ConvertFormat("0.0")))

                    r1 = r.IndoorUnitCalcResult(unit.Key).CalcLength(CoolHeatKeys.冷房)
                    SetData(_row, DActualCapacityColumnKeys.配管相当長による能力補正_相当長, r1.ToString(ConvertFormat("0.0")))

                    For chr As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                        SetData(_row + chr, DActualCapacityColumnKeys.冷暖房, _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, resourceKey2, 11 + chr))

                        r1 = r.IndoorUnitCalcResult(unit.Key).RatedCapacity(chr)
                        ' Rated capacity is formatted to one decimal.
                        SetData(_row + chr, DActualCapacityColumnKeys.定格能力, r1.ToString(ConvertFormat("0.0")))

                        str = If(chr = CoolHeatKeys.冷房, unit.Temperature.DB.Summer, unit.Temperature.DB.Winter).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str = str & If(chr = CoolHeatKeys.冷房, unit.Temperature.RH.Summer, unit.Temperature.RH.Winter).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        ' Indoor rows use the unit's own summer or winter conditions.
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_空気条件, str)

                        r1 = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByTemp(chr)
                        ' The temperature coefficient uses the plain "0.00" pattern, not
                        ' ConvertFormat.
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_補正係数, r1.ToString("0.00"))

                        ' RevisionCapacity is the indoor corrected capacity after the
                        ' air-condition correction, shown in the same column as the outdoor
                        ' corrected capacity.
                        r1 = r.IndoorUnitCalcResult(unit.Key).RevisionCapacity(chr)
                        SetData(_row + chr, DActualCapacityColumnKeys.空気条件による能力補正_補正能力, r1.ToString("0.00"))

                        r1 = r.IndoorUnitCalcResult(unit.Key).CapaEstimationByLength(chr)
                        ' The length coefficient for the current mode goes in the third column of
                        ' the length group.
                        SetData(_row + chr, DActualCapacityColumnKeys.配管相当長による能力補正_補正係数, r1.ToString("0.00"))

                        If chr = CoolHeatKeys.暖房 And unit.Master.HeaterCapacity > 0 Then
                            ' The heater value comes from the model data and appears only on the
                            ' heating row when it is positive.
                            SetData(_row + chr, DActualCapacityColumnKeys.電気ヒータ, unit.Master.HeaterCapacity.ToString(ConvertFormat("0.00")))
                        End If

                        r1 = r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(chr)
                        ' The kW actual capacity uses ConvertFormat. The kcal/h value below uses
                        ' the plain "0" pattern.
                        SetData(_row + chr, DActualCapacityColumnKeys.実能力_kW, r1.ToString(ConvertFormat("0.00")))

                        r1 = r.IndoorUnitCalcResult(unit.Key).ActualCapacity_kcal(chr)
                        SetData(_row + chr, DActualCapacityColumnKeys.実能力_kcal_h, r1.ToString("0"))
                    Next
                    ' Each indoor unit takes two rows.
                    _row += 2
                Next

            End If

            ' Two rows are skipped after the table, so the next system's name line starts clear of
            ' it.
            _row += 2

        End Sub

        ''' <summary>
        ''' Each overload takes its layout's enum and hands its numeric value to the base as the
        ''' column number. Passing a plain Integer would skip the typed column names.
        ''' </summary>
        Public Sub SetData(ByVal row As Integer, ByVal col As ASystemInformationColumnKeys, ByVal data As String)
            ' Enum to Integer is a widening conversion in VB, so the enum value is passed to the
            ' base unchanged. For example, ASystemInformationColumnKeys.相当長 writes to column 4.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As BSystemInformationColumnKeys, ByVal data As String)
            ' Layout B's system columns run from 1 to 5.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As CSystemInformationColumnKeys, ByVal data As String)
            ' Layout C's system columns run from 1 to 4.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As DSystemInformationColumnKeys, ByVal data As String)
            ' Layout D's max member shares the value of 室内機補正能力合計, so passing max writes to column
            ' 6.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As AActualCapacityColumnKeys, ByVal data As String)
            ' Layout A's unit table runs from column 1 to 17.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As BActualCapacityColumnKeys, ByVal data As String)
            ' Layout B's unit table runs from column 1 to 13.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As CActualCapacityColumnKeys, ByVal data As String)
            ' Layout C's unit table runs from column 1 to 14.
            MyBase.SetData(row, col, data)
        End Sub

        Public Sub SetData(ByVal row As Integer, ByVal col As DActualCapacityColumnKeys, ByVal data As String)
            ' Layout D's unit table runs from column 1 to 14. max aliases 14.
            MyBase.SetData(row, col, data)
        End Sub

    End Class

End Namespace
