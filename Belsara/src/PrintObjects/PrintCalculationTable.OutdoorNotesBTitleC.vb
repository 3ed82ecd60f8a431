' Draws three pieces of the actual capacity calculation table onto a print page with GDI+: the
' outdoor unit rows of section B, the notes under section B, and the column title block of section
' C. Each routine draws through the PrintPageEventArgs graphics. Text is placed using state shared
' across the partial class: the column maps _colsB and _colsC, the fonts and their measured
' heights, _linePen and the running vertical cursor _currentY. The section B header routine and
' the section C title routine each move _currentY down by the height they used. The notes routine
' reads _currentY but leaves it where it is. _textSize is shared scratch space, and each
' measurement overwrites it.
Imports System.Drawing.Printing
Imports Talvato.SpgGlobalModule
Imports Talvato.SPGDS.DocumentObjects
Imports Belsara.DocumentObjects

Namespace PrintObjects
    Partial Friend Class PrintCalculationTable
        Inherits PrintDocumentBase

#Region "メンバー変数"

#Region "定数"

#End Region

#Region "イメージサイズ"

#End Region

#Region "有効データポジション、サイズ"

#End Region

#Region "列情報"

#End Region

#End Region

#Region "1-1.(B)ヘッダ部印刷"

        ''' <summary>
        ''' ヘッダ部の屋外機に関する各項目を印刷する。
        ''' </summary>
        ''' <param name="e"></param>
        ''' <param name="calc"></param>
        ''' <param name="ts"></param>
        ''' <param name="ou"></param>
        ''' <param name="resultOutput"></param>
        ''' <remarks></remarks>
        Private Sub SetOutdoorUnit_B(ByVal e As PrintPageEventArgs,
                                 ByVal calc As CalculationActualCapacity,
                                 ByVal ts As TubingSystem,
                                 ByVal ou As OutdoorUnit,
                                 ByVal resultOutput As Boolean)

            ' An empty value means "draw nothing" for that cell. The drawing step below tests only
            ' the length, so any case that leaves value empty produces a blank cell.
            Dim value As String = ""                    '印刷する値
            Dim align As TextAlignKeys = TextAlignKeys.Center   '値と列幅を基にした印刷位置　　
            ' Decides whether the per-unit result for this outdoor unit is used or the total
            ' result. It is looked up once by ou.Key before the loops.
            Dim isExistResult As Boolean

            ' The Graphics object belongs to the print event, and this method only borrows it for
            ' the drawing calls below.
            Dim g As Graphics = e.Graphics

            '計算結果の存在チェック
            isExistResult = calc.OutdoorUnitCalcResults.ContainsKey(ou.Key)

            '印刷項目
            For columnKey As BColKeys = BColKeys.番号_図番 To BColKeys.電気ヒータ

                '冷房、暖房
                For cool_heat As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

                    ' The outer loop visits each integer key from 番号_図番 to 電気ヒータ, and the inner
                    ' loop makes cooling the first printed row and heating the second. Both
                    ' variables are reset for every cell, so a case that sets nothing stays blank
                    ' and a case that sets no alignment is centred.
                    align = TextAlignKeys.Center '印刷位置初期化（中央）
                    value = ""

                    '値の設定
                    Select Case columnKey
                        ' The drawing number appears only in the second (heating) row. Continue
                        ' For exits the Select and jumps to the next pass of the inner
                        ' cooling/heating loop, so the first row of this column stays empty.
                        Case BColKeys.番号_図番

                            If cool_heat = CoolHeatKeys.冷房 Then

                                '1行目を対象外とする
                                Continue For

                            Else

                                '図番
                                value = ou.DrawingNumber
                                align = TextAlignKeys.Left

                            End If

                        ' This mirrors the drawing number column: the model name is placed only in
                        ' the second row, and the first row is skipped through Continue For.
                        Case BColKeys.品番_室名

                            If cool_heat = CoolHeatKeys.暖房 Then

                                '機種記号
                                value = ou.Master.ModelName
                                align = TextAlignKeys.Left

                            Else

                                '1行目を対象外とする
                                Continue For

                            End If

                        Case BColKeys.冷暖房

                            ' The row label comes from the text manager, so its wording follows
                            ' the loaded text resources rather than being fixed in code.
                            value = _root.TextManager.GetText(If(cool_heat = CoolHeatKeys.冷房, TextResourceKeys.Cooling, TextResourceKeys.Heating))

                        Case BColKeys.定格能力

                            ' If calc holds a result for this unit's key, that per-unit rated
                            ' capacity is printed. Otherwise the total result's value is used, and
                            ' either way it is formatted with _kw_format.
                            If isExistResult Then

                                value = calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(cool_heat).ToString(ConvertFormat(_kw_format))

                            Else

                                value = calc.TotalOutdoorUnitResult.RatedCapacity(cool_heat).ToString(ConvertFormat(_kw_format))

                            End If

                            ' Numeric capacity values are right-aligned so that figures of
                            ' different widths end at the same edge of the column.
                            align = TextAlignKeys.Right

                        Case BColKeys.機種による能力補正係数

                            ' The model correction coefficient is printed only when result output
                            ' is requested and the tubing system's calculation pattern is not
                            ' 能力計算DLL. It always comes from the total result, even when a per-unit
                            ' result exists.
                            If resultOutput And ts.OutdoorUnitDivision.CalcPatternKey <> CalcPatternKeys.能力計算DLL Then

                                value = calc.TotalOutdoorUnitResult.CapaEstimationByModel(cool_heat).ToString(ConvertFormat("0.00"))

                            End If

                        Case BColKeys.空気条件_温湿度

                            If resultOutput Then

                                ' The cell text is built from dry-bulb temperature (summer for
                                ' cooling, winter for heating), the degree text, a space, relative
                                ' humidity and the percent text. For example, 35 and 40 give
                                ' "35.0", the degree text, " 40" and the percent text.
                                value = (If(cool_heat = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter)).ToString(ConvertFormat("0.0"))
                                value &= _root.TextManager.GetText(TextResourceKeys.Degree) & " "
                                value &= (If(cool_heat = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter)).ToString(ConvertFormat("0"))
                                value &= _root.TextManager.GetText(TextResourceKeys.Percent)

                            End If

                        Case BColKeys.空気条件_補正係数

                            If resultOutput Then

                                ' The temperature correction coefficient is printed in both rows
                                ' with two decimals, but only when result output is requested.
                                value = calc.TotalOutdoorUnitResult.CapaEstimationByTemp(cool_heat).ToString(ConvertFormat("0.00"))

                            End If

                        Case BColKeys.配管相当長_高低差

                            ' Elevation and equivalent length are single values, so they fill only
                            ' the cooling row and the heating row of these columns stays blank.
                            If resultOutput And cool_heat = CoolHeatKeys.冷房 Then

                                value = calc.SystemCalcResult.Elevation.ToString(ConvertFormat("0.0"))

                            End If

                        Case BColKeys.配管相当長_相当長

                            If resultOutput And cool_heat = CoolHeatKeys.冷房 Then

                                value = calc.SystemCalcResult.EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))

                            End If
                        Case BColKeys.配管相当長_補正係数

                            If resultOutput Then

                                ' The pipe length correction coefficient is printed in both rows,
                                ' taken from the total result.
                                value = calc.TotalOutdoorUnitResult.CapaEstimationByLength(cool_heat).ToString(ConvertFormat("0.00"))
                            End If

                        Case BColKeys.着霜除霜_補正係数

                            If resultOutput Then

                                ' With result output on, the frost/defrost coefficient is always
                                ' printed for heating. For cooling it is printed only when the
                                ' outdoor unit group is one of the two water-source multi groups
                                ' checked below.
                                If cool_heat = CoolHeatKeys.暖房 Then

                                    value = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(cool_heat).ToString(ConvertFormat("0.00"))

                                ElseIf ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ Or
                                ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ Then
                                    'PACの水熱源タイプは冷房(水)時も着霜・除霜補正値ありSPGC-771

                                    value = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(cool_heat).ToString(ConvertFormat("0.00"))

                                End If

                            End If

                        Case BColKeys.補正能力_kW

                            If isExistResult Then

                                ' This uses the same per-unit-or-total choice as the rated
                                ' capacity column, formatted with _kw_format.
                                value = calc.OutdoorUnitCalcResult(ou.Key).EstimationCapa_kw(cool_heat).ToString(ConvertFormat(_kw_format))

                            Else

                                value = calc.TotalOutdoorUnitResult.EstimationCapa_kw(cool_heat).ToString(ConvertFormat(_kw_format))

                            End If

                            align = TextAlignKeys.Right

                        Case BColKeys.補正能力_kcal_h

                            If isExistResult Then

                                ' This also uses the per-unit-or-total choice, but formats with
                                ' _kcal_format.
                                value = calc.OutdoorUnitCalcResult(ou.Key).EstimationCapa_kcal(cool_heat).ToString(ConvertFormat(_kcal_format))

                            Else

                                value = calc.TotalOutdoorUnitResult.EstimationCapa_kcal(cool_heat).ToString(ConvertFormat(_kcal_format))

                            End If

                            align = TextAlignKeys.Right

                        ' The four columns from here on get no value in this routine, so both of
                        ' their rows are left blank.
                        Case BColKeys.室内外補正能力比_補正係数

                            '設定しない。

                        Case BColKeys.実能力_kW

                            '設定しない。

                        Case BColKeys.実能力_kcal_h

                            '設定しない。

                        Case BColKeys.電気ヒータ

                            '設定しない。

                    End Select

                    '印刷
                    If value.Length > 0 Then

                        ' The measured width is used only by the centre and right branches. Left
                        ' alignment needs only the column's left edge.
                        _textSize = g.MeasureString(value, _normalFont)

                        Select Case align
                            Case TextAlignKeys.Left
                                If cool_heat = CoolHeatKeys.冷房 Then
                                    ' Left alignment adds half a character width of padding inside
                                    ' the column. The cooling row is drawn at _currentY + top
                                    ' space, and the heating row one font height and another top
                                    ' space lower. For example, with height 12, space 2 and
                                    ' _currentY 100, the rows are drawn at y 102 and 116.
                                    g.DrawString(value, _normalFont, Brushes.Black, _colsB(columnKey).Left + (_normalFontWidth / 2), _currentY + _normalFontTopSpace)
                                Else
                                    g.DrawString(value, _normalFont, Brushes.Black, _colsB(columnKey).Left + (_normalFontWidth / 2), _currentY + _normalFontHeight + (_normalFontTopSpace * 2))
                                End If
                            Case TextAlignKeys.Center
                                If cool_heat = CoolHeatKeys.冷房 Then
                                    ' The text is centred on the column's midpoint by subtracting
                                    ' half its measured width. The vertical placement is the same
                                    ' as for left alignment.
                                    g.DrawString(value, _normalFont, Brushes.Black, _colsB(columnKey).Center - (_textSize.Width / 2), _currentY + _normalFontTopSpace)
                                Else
                                    g.DrawString(value, _normalFont, Brushes.Black, _colsB(columnKey).Center - (_textSize.Width / 2), _currentY + _normalFontHeight + (_normalFontTopSpace * 2))
                                End If
                            Case TextAlignKeys.Right
                                If cool_heat = CoolHeatKeys.冷房 Then
                                    ' For right alignment, the text ends half a character width
                                    ' inside the column's right edge: x = Right − text width −
                                    ' fontWidth/2.
                                    g.DrawString(value, _normalFont, Brushes.Black, _colsB(columnKey).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                                Else
                                    g.DrawString(value, _normalFont, Brushes.Black, _colsB(columnKey).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontHeight + (_normalFontTopSpace * 2))
                                End If
                        End Select

                    End If

                Next

            Next

            '罫線
            g.DrawLine(_linePen, _
                      _colsB(BColKeys.冷暖房).Left, _
                      _currentY + _normalFontHeight + _normalFontTopSpace, _
                      _colsB(BColKeys.空気条件_補正係数).Right, _
                      _currentY + _normalFontHeight + _normalFontTopSpace)

            ' The row divider is drawn as two spans instead of one full line. No divider appears
            ' between the right edge of 空気条件_補正係数 and the left edge of 配管相当長_補正係数, where cells
            ' such as elevation and equivalent length hold only a cooling value. Both spans sit at
            ' _currentY + font height + top space, between the two text rows.
            g.DrawLine(_linePen, _
                      _colsB(BColKeys.配管相当長_補正係数).Left, _
                      _currentY + _normalFontHeight + _normalFontTopSpace, _
                      _colsB(BColKeys.電気ヒータ).Right, _
                      _currentY + _normalFontHeight + _normalFontTopSpace)

            ' The cursor moves past both rows. With height 12 and space 2, _currentY goes from 100
            ' to 128, and the closing line is drawn there.
            _currentY += (_normalFontHeight * 2) + (_normalFontTopSpace * 2) '冷房、暖房行の高さ分

            ' This closing line spans from the first to the last B column at the new cursor, and
            ' it separates this block from whatever is drawn next.
            g.DrawLine(_linePen, _colsB(BColKeys.番号_図番).Left, _currentY, _colsB(BColKeys.電気ヒータ).Right, _currentY)

            ' This only drops the local reference. The Graphics is owned by the print event and is
            ' not disposed here.
            g = Nothing

        End Sub

#End Region

#Region "1-2.(B)注釈"

        ''' <summary>
        ''' 注釈を印刷する。
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub SetNotes_B(ByVal e As PrintPageEventArgs)

            Dim value As String = ""            '印刷する値
            ' word stays empty, so concatenating it in front of the note texts adds nothing to
            ' them.
            Dim word As String = ""
            Dim textSize As SizeF           'テキストサイズ
            Dim x As Single                     'X座標
            Dim y As Single                     'Y座標

            Dim g As Graphics = e.Graphics

            word = ""
            textSize = g.MeasureString(word, _normalFont)

            ' Six note lines are laid out in two columns. Entries 0–1 start at the left edge of
            ' 配管相当長_高低差, and entries 2–5 start two character widths inside the left edge of
            ' 補正能力_kcal_h.
            For i As Integer = 0 To 5

                If i = 0 Then
                    value = word + _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 91)
                    ' _textSize is measured only for the first line, and every later line reuses
                    ' that height for spacing, so index 0 must be drawn first. Each line sits at
                    ' (its row + 0.5) heights below _currentY. With height 14 and _currentY 300,
                    ' the rows are at 307, 321, 335 and 349.
                    _textSize = g.MeasureString(value, _normalFont)
                    x = _colsB(BColKeys.配管相当長_高低差).Left
                    y = _currentY + (_textSize.Height * 0.5)
                ElseIf i = 1 Then
                    value = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 92)
                    x = _colsB(BColKeys.配管相当長_高低差).Left
                    y = _currentY + (_textSize.Height * 1.5)
                ElseIf i = 2 Then
                    value = word + _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 93)
                    x = _colsB(BColKeys.補正能力_kcal_h).Left + (_normalFontWidth * 2)
                    y = _currentY + (_textSize.Height * 0.5)
                ElseIf i = 3 Then
                    value = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 94)
                    x = _colsB(BColKeys.補正能力_kcal_h).Left + (_normalFontWidth * 2)
                    y = _currentY + (_textSize.Height * 1.5)
                ElseIf i = 4 Then
                    value = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 95)
                    x = _colsB(BColKeys.補正能力_kcal_h).Left + (_normalFontWidth * 2)
                    y = _currentY + (_textSize.Height * 2.5)
                ElseIf i = 5 Then
                    value = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 96)
                    x = _colsB(BColKeys.補正能力_kcal_h).Left + (_normalFontWidth * 2)
                    y = _currentY + (_textSize.Height * 3.5)
                End If

                ' _currentY is not moved here, even though the right column reaches 3.5 line
                ' heights below it.
                g.DrawString(value, _normalFont, Brushes.Black, x, y)

            Next

            g = Nothing

        End Sub

#End Region

#Region "1-1. 室内外補正能力計算結果のタイトルを設定する。"

        ''' <summary>
        ''' Draws the page title, the page index and the header cells of table C. It then frames the
        ''' header with a rectangle and leaves _currentY just below it.
        ''' </summary>
        Private Sub SetActualCapacityOfIndoorAndOutdoorUnitsTitle_C(ByVal e As PrintPageEventArgs)

            Dim value As String = ""            '印刷する値
            Dim colsKey As CColKeys
            Dim cellStringList As ArrayList
            Dim typeRowMax As Integer
            Dim lastCellY As Single
            Dim cellY As Single
            Dim beforCellY As Single
            Dim rowSpace As Single
            Dim rowCount As Integer
            Dim row As Integer
            Dim col As Integer
            Dim lastString As String

            Dim g As Graphics = e.Graphics

            value = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 1)
            _textSize = g.MeasureString(value, _titleFont)
            ' The title is centred horizontally in the drawing area and placed at its top, using
            ' the title font.
            g.DrawString(value, _titleFont, Brushes.Black, _drawArea.Left + (_drawArea.Width * 0.5) - (_textSize.Width * 0.5), _drawArea.Top)

            value = _root.TextManager.GetFormattedText(TextResourceKeys.印刷_ページインデックス, _root.ActiveDocument.Properties.SubjectName, _pageHeader & _pageNumber.ToString)
            _textSize = g.MeasureString(value, _normalFont)
            ' The page index is right-aligned to the drawing area. Its y is top + title font
            ' height − normal font height, so its bottom lines up with the bottom of the title
            ' line.
            g.DrawString(value, _normalFont, Brushes.Black, _drawArea.Right - _textSize.Width, _drawArea.Top + _titleFont.Height - _normalFontHeight)

            _currentY = _drawArea.Top + _titleFont.Height + _normalFontTopSpace
            ' The table's top edge is saved so the rectangle drawn at the end can run from here to
            ' the final cursor.
            _currentTableTopLine = _currentY

            ' 印刷する列から文字列一覧を設定し、
            ' 最大行数から印刷後行の高さを算出する。
            cellStringList = New ArrayList
            typeRowMax = 1
            ' This is the fixed header height of four text lines plus one top space. The cursor
            ' advance at the end is derived from it, regardless of how many lines any column
            ' prints.
            lastCellY = (_normalFontHeight * 4) + _normalFontTopSpace

            For colsKey = CColKeys.系統名 To CColKeys.実能力_kW

                ' typeRowMax acts as a layout selector for each column. The values 1, 4 and 5
                ' stack the strings centred in the column from different start heights. The values
                ' 2 and 3 mean a group title spanning that many columns, starting at this one.
                typeRowMax = 1
                cellStringList.Clear()

                Select Case colsKey
                    Case CColKeys.系統名

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 2))
                        typeRowMax = 4

                    Case CColKeys.番号_図番

                        ' The optional first line is added only when its text is non-empty, so
                        ' this column prints one or two lines starting one line down.
                        value = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 3)
                        If value.Length > 0 Then
                            cellStringList.Add(value)
                        End If
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 4))
                        typeRowMax = 4

                    Case CColKeys.室名_品番

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 9))
                        typeRowMax = 4

                    Case CColKeys.定格能力

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 6))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 7))
                        typeRowMax = 5

                    Case CColKeys.室内外接続容量比

                        ' No typeRowMax is set in this case, so it keeps 1 and the three lines
                        ' stack from near the top of the header.
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 8))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 9))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 10))

                    Case CColKeys.空気条件_温湿度

                        ' 空気条件_温湿度 leads a two-column group. Its first two strings form the group
                        ' title over both columns, and the third is its own subtitle.
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 11))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 12))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 13))
                        typeRowMax = 2

                    Case CColKeys.空気条件_補正係数
                        'SPGC-1038:フォントは記載しないがスペースは記載する
                        cellStringList.Add("")
                        ' The two empty entries keep the subtitle at index 2 and make the
                        ' non-empty count zero. As a result, the group title is drawn only by the
                        ' leading column.
                        cellStringList.Add("")
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 14))
                        typeRowMax = 2

                    Case CColKeys.補正能力_kW

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 15))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 16))
                        typeRowMax = 5

                    Case CColKeys.配管相当長_高低差

                        ' 配管相当長_高低差 leads a three-column group. Its first two strings form a title
                        ' centred over the three columns, and the third is its own subtitle.
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 17))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 18))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 19))
                        typeRowMax = 3

                    Case CColKeys.配管相当長_相当長
                        'SPGC-1038:フォントは記載しないがスペースは記載する
                        cellStringList.Add("")
                        cellStringList.Add("")
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 20))
                        typeRowMax = 3

                    Case CColKeys.配管相当長_補正係数
                        'SPGC-1038:フォントは記載しないがスペースは記載する
                        cellStringList.Add("")
                        cellStringList.Add("")
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 21))
                        typeRowMax = 3

                    Case CColKeys.室内機配分比率

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 22))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 23))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 24))

                    Case CColKeys.室内機補正能力

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 25))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 26))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 27))

                    Case CColKeys.実能力_kW

                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 28))
                        cellStringList.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 29))
                        typeRowMax = 5

                End Select

                ' 印刷行数別のセルの出力を行う。
                If typeRowMax = 1 Then

                    ' 1行(中央の行のみ一列印字)。
                    cellY = _currentY + (_normalFontTopSpace * 1.5)

                    ' In the one-row layout, lines start one and a half top spaces below _currentY
                    ' and step down by one font height each.
                    For Each cellString As String In cellStringList

                        _textSize = g.MeasureString(cellString, _normalFont)
                        g.DrawString(cellString, _normalFont, Brushes.Black, _colsC(colsKey).Center - (_textSize.Width / 2), cellY)
                        cellY += _normalFontHeight

                    Next

                ElseIf typeRowMax = 4 Then
                    ' 4行(４行目のみ一列印字)。

                    cellY = _currentY + _normalFontHeight + (_normalFontTopSpace * 1.5)

                    ' In the four-row layout, the lines start one font height lower than in the
                    ' one-row layout, so a single line lands in the lower part of the header.
                    For Each cellString As String In cellStringList

                        _textSize = g.MeasureString(cellString, _normalFont)
                        g.DrawString(cellString, _normalFont, Brushes.Black, _colsC(colsKey).Center - (_textSize.Width / 2), cellY)
                        cellY += _normalFontHeight

                    Next

                ElseIf typeRowMax = 5 Then
                    ' 実能力kw用

                    cellY = _currentY + (_normalFontHeight * 0.8)

                    ' In the five-row layout, the lines start at 0.8 of a font height below
                    ' _currentY.
                    For Each cellString As String In cellStringList

                        _textSize = g.MeasureString(cellString, _normalFont)
                        g.DrawString(cellString, _normalFont, Brushes.Black, _colsC(colsKey).Center - (_textSize.Width / 2), cellY)
                        cellY += _normalFontHeight

                    Next

                Else


                    ' The group branch reads indexes 0 and 1 and then index 2 onward, so every
                    ' case that sets typeRowMax to 2 or 3 must add at least three strings.
                    cellY = _currentY + _normalFontTopSpace
                    rowSpace = _normalFontHeight + _normalFontTopSpace
                    rowCount = 0
                    ' Counts the non-empty strings among the first two, which sets how many
                    ' group-title lines are vertically centred.
                    For row = 0 To 1

                        If cellStringList(row).ToString.Length > 0 Then
                            rowCount += 1
                        End If

                    Next
                    'セルの上に行を積む合計の印字高さからのスタートポイントの再計算
                    cellY = _currentY + _normalFontHeight + _normalFontTopSpace - (_normalFontHeight * rowCount / 2)

                    ' The title lines are centred around _currentY + font height + top space. With
                    ' two lines, height 12, space 2 and _currentY 50, cellY starts at 52 and the
                    ' lines fall at 52 and 64.
                    For row = 0 To rowCount - 1

                        If cellStringList(row).ToString.Length > 0 Then

                            beforCellY = 0
                            For col = 0 To typeRowMax - 1

                                ' Adding half the width of each column in the group gives half the
                                ' span's total width. Text centred at Left + that offset sits
                                ' mid-span. For widths 60 and 40, the offset is 50. This relies on
                                ' the grouped columns being the next consecutive keys and lying
                                ' side by side.
                                beforCellY = beforCellY + (_colsC(CType(colsKey + col, CColKeys)).Width / 2)

                            Next

                            _textSize = g.MeasureString(cellStringList(row).ToString, _normalFont)
                            g.DrawString(cellStringList(row).ToString, _normalFont, Brushes.Black, _colsC(colsKey).Left + beforCellY - (_textSize.Width / 2), cellY)
                            cellY += _normalFontHeight
                        End If
                    Next

                    ' Subtitles start one top space below the group divider. The divider is drawn
                    ' at 2 heights + 1.5 spaces, and the text at 2 heights + 2.5 spaces.
                    cellY = _currentY + (_normalFontHeight * 2) + (_normalFontTopSpace * 2.5)

                    For row = 2 To cellStringList.Count - 1

                        lastString = cellStringList(row).ToString
                        _textSize = g.MeasureString(lastString, _normalFont)
                        g.DrawString(lastString, _normalFont, Brushes.Black, _colsC(colsKey).Center - (_textSize.Width / 2), cellY)
                        cellY += _normalFontHeight

                    Next

                End If

            Next

            ' 横線を出力する。
            g.DrawLine(_linePen, _
                    _colsC(CColKeys.空気条件_温湿度).Left, _
                    _currentY + (_normalFontHeight * 2) + (_normalFontTopSpace * 1.5F), _
                    _colsC(CColKeys.空気条件_補正係数).Right, _
                    _currentY + (_normalFontHeight * 2) + (_normalFontTopSpace * 1.5F))

            ' Together with the previous line, this draws a divider under each group title,
            ' spanning only that group's columns, at the same height used to place the subtitles.
            g.DrawLine(_linePen, _
                    _colsC(CColKeys.配管相当長_高低差).Left, _
                    _currentY + (_normalFontHeight * 2) + (_normalFontTopSpace * 1.5F), _
                    _colsC(CColKeys.配管相当長_補正係数).Right, _
                    _currentY + (_normalFontHeight * 2) + (_normalFontTopSpace * 1.5F))

            ' This adds 4 heights + 1 space − 1 height + 2 spaces, which is 3 heights + 3 spaces.
            ' With height 12 and space 2, the cursor moves down 42. The border rectangle then
            ' spans the drawing area's width from the saved top line to this new cursor.
            _currentY += lastCellY - _normalFontHeight + (_normalFontTopSpace * 2)

            ' 罫線を出力する。
            g.DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentY - _currentTableTopLine)

            ' This drops the local reference to the print event's Graphics without disposing it.
            g = Nothing

        End Sub

#End Region

    End Class
End Namespace
