' Draws one tubing system's block of the C-layout capacity table onto the current print page and
' reports whether the whole block fit. SetActualCapacityOfIndoorAndOutdoorUnitsDetails_C writes
' the system label, then an optional master outdoor row. It hands each outdoor row to
' SetOutdoorUnit_C, then draws the two-line indoor rows and a totals row, and finally the table
' border and column lines. Both methods draw at the shared _currentY and push it down past each
' row. _OutdoorIndex and _IndoorIndex serve as the loop variables, so after a False return they
' still hold the first row not drawn and a later call resumes from there.
Imports System.Drawing.Printing
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects

Namespace PrintObjects
Partial Friend Class PrintCalculationTable
    Inherits PrintDocumentBase

    '=========================================================================
    ' 機能　：　ヘッダー後のシステムの室内外機情報を追加する
    '           (1)設定できれば　Trueを返す
    '-------------------------------------------------------------------------
    ' 引数　：　e    ：PrintPageEventArgs
    '           ts　 ：TubingSystem
    '-------------------------------------------------------------------------
    ' 戻り値：Boolean
    '	(定型)
    '処理概要
    '     (1)室外機が設定されている場合は、室外機をセットする
    '       IF 各室外ユニットの最大高さ > (印刷可能な高さ - 現在のY座標) THEN
    '       ＊各室外ユニットが表示できる事を判定
    '           Return (False)   '改ページ
    '           終了
    '       END IF
    '
    '		・室外機をセットする
    '		・現在のY座標を進める
    '     (2)各室外機を設定（繰り返し）
    '       IF 各室外ユニットの最大高さ > (印刷可能な高さ - 現在のY座標) THEN
    '       ＊各室外ユニットが表示できる事を判定
    '           Return (False)   '改ページ
    '           終了
    '       END IF
    '		・室外機をセットする
    '		・現在のY座標を進める
    '		・処理中の室外機のインデックスを進める
    '     (3)線を描き、各室内機を設定（繰り返し）
    '       IF 室内機の最大高さ > (印刷可能な高さ - 現在のY座標) THEN
    '       ＊各室内機が表示できる事を判定
    '           Return (False)   '改ページ
    '           終了
    '       END IF
    '       ・線を描く
    '		・室内機をセットする
    '       ・現在のY座標を進める
    '		・処理中の室内機のインデックスを進める
    '       線を描く
    '-------------------------------------------------------------------------
    Private Function SetActualCapacityOfIndoorAndOutdoorUnitsDetails_C(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
                                                                         ByVal ts As Belsara.DocumentObjects.TubingSystem) As Boolean
        ' The Graphics belongs to the PrintPageEventArgs; every drawing call in this method and in
        ' SetOutdoorUnit_C goes through it.
        Dim g As Graphics = e.Graphics
        ' The calculation is run once here and passed to SetOutdoorUnit_C, so outdoor, indoor and
        ' total rows all read the same result set.
        Dim calc = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
        ' Stays True only while everything fits; the first row that does not fit sets it False,
        ' and every later section is skipped for this page.
        Dim rtnForNewPage As Boolean = True
        Dim sType As String = "" 'テキスト
        Dim iDashPos As Single  'すべての室内機表示後の次に表示する位置
        Dim nUCount As Integer  '室内機の表示数
        Dim nGmCount As Integer  '室外機の表示数
        Dim bDispGm As Boolean   '室外機の表示をしたか？
        Dim sY As Single
        sY = _currentY   '現在のY座標保持
        Dim iStart As Single = 0     '各室内機の表示前の開始位置
        Dim iMaxCount As Integer
        Dim rect As RectangleF
        Dim distributionRatio As Double
        Dim sf As StringFormat
        Dim Align As PrintDocumentBase.TextAlignKeys
        Dim resultOutput As Boolean
        Dim ou, ouMaster As OutdoorUnit
        Dim unit As IndoorUnit
        Dim ch As CoolHeatKeys
        Dim lType As Integer

        nUCount = 0
        nGmCount = 0
        bDispGm = False
        iDashPos = 0

        iMaxCount = 4

        ' Fewer than 4 font heights left means nothing is drawn, the row indexes stay unchanged
        ' and the call reports a page break at once.
        If _currentY + (_normalFontHeight * iMaxCount) > _drawArea.Bottom Then
            Return False
        End If

        ' The two label lines are drawn from here in the 系統名 column without moving _currentY, so
        ' the unit rows start at the same Y as the label.
        iDashPos = _currentY + _normalFontTopSpace

        ' The system number is one-based and padded to two digits, e.g. IndexOf 2 gives "[03] "
        ' followed by the system text.
        sType = "[" & (ts.IndexOf + 1).ToString("00") & "] " & ts.Text
        ' The rectangle is inset half a font width from the column's left edge and is one font
        ' height tall, so a long name is cut off rather than wrapped.
        rect = New RectangleF( _
        _colsC(CColKeys.系統名).Left + (_normalFontWidth / 2), _
        iDashPos, _
            _colsC(CColKeys.系統名).Width - (_normalFontWidth / 2), _
            _normalFontHeight)

        sf = New StringFormat
        With sf
            ' EllipsisWord trims at a word boundary and appends an ellipsis when the text is wider
            ' than the rectangle.
            .Trimming = StringTrimming.EllipsisWord
        End With

        g.DrawString(sType, _normalFont, Brushes.Black, rect, sf)
        ' The StringFormat is used only for the label above, so it is released right after
        ' drawing.
        sf.Dispose()
        iDashPos += _normalFontHeight
        '-----------------------------
        sType = _root.TextManager.GetFormattedText(TextResourceKeys.媒体で_0_室内外機情報, ts.MeasureCoefficient.ToString(ConvertFormat("0.0")))
        g.DrawString(sType, _normalFont, Brushes.Black, _colsC(CColKeys.系統名).Left + _normalFontWidth, iDashPos)

        ' With no outdoor units, no outdoor row is drawn and bDispGm stays False, so the separator
        ' line below is not drawn either.
        If ts.OutdoorUnits.Count = 0 Then
            nGmCount = 1
            '-------------------------------------------------
        Else
            ' Becomes True once the master row is drawn; unit rows get the negation, so the
            ' connection-ratio cell appears either on the master row only or, when no master row
            ' was drawn on this call, on every unit row.
            resultOutput = False
            ' The master row prints only while no outdoor unit has been passed, so it goes on a
            ' page only with room for unit 0 under it; left alone at the page end it would be
            ' printed again on the next page, as the index is still 0 there.
            If Not ts.SetOutdoorUnit Is Nothing And Me._OutdoorIndex = 0 Then
                ' The master row (two font heights and two top spaces) plus the 8 font heights the
                ' first unit needs. If it does not fit, no outdoor, indoor or total rows are drawn
                ' on this page.
                If _currentY + (_normalFontHeight * (2 + 8)) + _normalFontTopSpace * 2 > _drawArea.Bottom Then
                    rtnForNewPage = False
                Else
                    'インクリメント済であればもう一度作成する
                    ouMaster = New OutdoorUnit
                    ' The wrapper carries the system's outdoor unit as Master so that
                    ' SetOutdoorUnit_C can read its model name. If the calculation holds no result
                    ' under the wrapper's Key, SetOutdoorUnit_C uses TotalOutdoorUnitResult
                    ' instead.
                    ouMaster.Master = ts.SetOutdoorUnit
                    Me.SetOutdoorUnit_C(e, calc, ts, ouMaster, True)
                    resultOutput = True
                    bDispGm = True
                End If
            End If
            ' When the master row itself did not fit, the outdoor loop is skipped and the page
            ' break is reported.
            If rtnForNewPage Then
                ' The field is the loop variable: Exit For leaves it at the unit that did not fit,
                ' and a finished loop leaves it at Count, so a resumed call skips outdoor rows
                ' that were already printed.
                For _OutdoorIndex = Me._OutdoorIndex To ts.OutdoorUnits.Count - 1
                    ' Each outdoor row demands 8 free font heights; e.g. with a font height of 10
                    ' and a bottom of 500, a row at Y 425 breaks the page because 425 + 80 = 505 >
                    ' 500.
                    If _currentY + (_normalFontHeight * 8) > _drawArea.Bottom Then
                        rtnForNewPage = False
                        Exit For
                    End If
                    ou = ts.OutdoorUnits.ItemAt(Me._OutdoorIndex)
                    ' Units without Master are passed over by index but are neither drawn nor
                    ' counted.
                    If ou.Master Is Nothing Then Continue For
                    nGmCount += 1
                    Me.SetOutdoorUnit_C(e, calc, ts, ou, Not (resultOutput))
                    bDispGm = True
                Next
            End If
        End If
        '-------------------------------------------------------------------------
        If rtnForNewPage Then
            ' The separator gets an extra top space and spans from the first to the last table
            ' column, but only when an outdoor row was drawn on this call.
            If bDispGm Then
                Me._currentY += _normalFontTopSpace
                g.DrawLine(_linePen, _colsC(CColKeys.番号_図番).Left, _currentY, _colsC(CColKeys.実能力_kW).Right, _currentY)
            End If
            If ts.IndoorUnits.Count = 0 Then
                nUCount = 1
            Else
                ' As with the outdoor loop, the stored index lets indoor rows continue on the next
                ' page from the first unit that was not drawn.
                For _IndoorIndex = Me._IndoorIndex To ts.IndoorUnits.Count - 1
                    'インクリメントされているのでもう一度作る
                    lType = 4
                    If _IndoorIndex = ts.IndoorUnits.Count - 1 Then
                        lType += 4
                    End If
                    If _currentY + (_normalFontHeight * (lType + 5)) > _drawArea.Bottom Then
                        rtnForNewPage = False       '次ページ
                        Exit For
                    End If
                    unit = ts.IndoorUnits.ItemAt(Me._IndoorIndex)
                    ' Indoor units without Master are skipped by index and are not counted in
                    ' nUCount.
                    If unit.Master Is Nothing Then Continue For
                    nUCount += 1
                    ' Each column is visited twice: the cooling pass fills the upper line of the
                    ' row and the heating pass fills the lower line. Alignment and text are reset
                    ' before each cell.
                    For colIndex = CColKeys.番号_図番 To CColKeys.実能力_kW
                        For ch = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                            Align = TextAlignKeys.Center
                            sType = ""
                            Select Case colIndex
                                Case CColKeys.番号_図番
                                    If ch = CoolHeatKeys.冷房 Then
                                        ' The upper line shows the one-based position in brackets,
                                        ' e.g. IndexOf 0 prints "(1)"; the lower line shows the
                                        ' drawing number, left-aligned.
                                        sType = "(" & (unit.IndexOf + 1) & ")"
                                    Else
                                        sType = unit.DrawingNumber
                                        Align = TextAlignKeys.Left
                                    End If
                                Case CColKeys.室名_品番
                                    If ch = CoolHeatKeys.冷房 Then
                                        sType = unit.Master.ModelName
                                    Else
                                        sType = unit.RoomName
                                    End If
                                    Align = TextAlignKeys.Left
                                Case CColKeys.冷暖房
                                    sType = _root.TextManager.GetText( _
                                                                      If(ch = CoolHeatKeys.冷房, _
                                                                       TextResourceKeys.冷房, _
                                                                       TextResourceKeys.暖房))
                                Case CColKeys.定格能力
                                    sType = calc.IndoorUnitCalcResult(unit.Key).RatedCapacity(ch).ToString(ConvertFormat("0.0"))
                                    Align = TextAlignKeys.Right
                                ' This cell stays empty on indoor rows; the outdoor rows fill it.
                                Case CColKeys.室内外接続容量比
                                    '空白
                                Case CColKeys.空気条件_温湿度
                                    ' The cell joins the dry-bulb value (one decimal), the 度 text,
                                    ' a space, the humidity value (no decimals) and the Percent
                                    ' text. Summer values are used on the cooling line and winter
                                    ' values on the heating line.
                                    sType = If(ch = CoolHeatKeys.冷房, _
                                        unit.Temperature.DB.Summer, _
                                        unit.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                                    sType = sType & _root.TextManager.GetText(TextResourceKeys.度) & " "
                                    sType &= If(ch = CoolHeatKeys.冷房, _
                                        unit.Temperature.RH.Summer, _
                                        unit.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                                    sType &= _root.TextManager.GetText(TextResourceKeys.Percent)
                                Case CColKeys.空気条件_補正係数
                                    sType = calc.IndoorUnitCalcResult(unit.Key).CapaEstimationByTemp(ch).ToString(ConvertFormat("0.00"))
                                Case CColKeys.補正能力_kW
                                    sType = calc.IndoorUnitCalcResult(unit.Key).TempNouryoku(ch).ToString(ConvertFormat("0.00"))
                                    Align = TextAlignKeys.Right
                                Case CColKeys.配管相当長_高低差
                                    '冷暖で値が異なってくる
                                    If ch = CoolHeatKeys.冷房 Then
                                        ' Elevation is written only on the cooling line; the
                                        ' heating line of this cell stays empty.
                                        sType = calc.IndoorUnitCalcResult(unit.Key).Elevation.ToString(ConvertFormat("0.0"))
                                    Else
                                        '空白だった　OKだと思われる。
                                    End If
                                Case CColKeys.配管相当長_相当長
                                    '冷暖で値が異なってくる
                                    If ch = CoolHeatKeys.冷房 Then
                                        ' Read from the indoor result's default indexer with 冷房,
                                        ' and shown on the cooling line only.
                                        sType = calc.IndoorUnitCalcResult(unit.Key)(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                                    Else
                                        '空白だった　OKだと思われる。
                                    End If
                                Case CColKeys.配管相当長_補正係数
                                    sType = calc.IndoorUnitCalcResult(unit.Key).CapaEstimationByLength(ch).ToString(ConvertFormat("0.00"))
                                Case CColKeys.室内機配分比率
                                    ' The ratio is scaled to a percentage, e.g. a Haibunritu of
                                    ' 0.3456 becomes 34.56 and prints with two decimals.
                                    distributionRatio = Convert.ToDouble(calc.IndoorUnitCalcResult(unit.Key).Haibunritu(ch)) * 100
                                    sType = distributionRatio.ToString(ConvertFormat("0.00"))
                                    Align = TextAlignKeys.Right
                                Case CColKeys.室内機補正能力
                                    sType = calc.IndoorUnitCalcResult(unit.Key).TempNouryoku3(ch).ToString(ConvertFormat("0.00"))
                                    Align = TextAlignKeys.Right
                                Case CColKeys.実能力_kW
                                    sType = calc.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(ch).ToString(ConvertFormat("0.00"))
                                    Align = TextAlignKeys.Right
                            End Select
                            ' Empty cells are skipped, so no text is measured or drawn for them.
                            If sType.Length > 0 Then
                                _textSize = g.MeasureString(sType, _normalFont)
                                ' Left text starts half a font width inside the column. Centered
                                ' text is shifted left by half its measured width. Right text ends
                                ' half a font width inside the right edge. The upper line sits one
                                ' top space below _currentY and the lower line one font height
                                ' plus two top spaces below it.
                                Select Case Align
                                    Case TextAlignKeys.Left
                                        If ch = CoolHeatKeys.冷房 Then
                                            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(colIndex).Left + _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                                        Else
                                            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(colIndex).Left + _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                                        End If
                                    Case TextAlignKeys.Center
                                        If ch = CoolHeatKeys.冷房 Then
                                            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(colIndex).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                                        Else
                                            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(colIndex).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                                        End If
                                    Case TextAlignKeys.Right
                                        If ch = CoolHeatKeys.冷房 Then
                                            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(colIndex).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                                        Else
                                            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(colIndex).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                                        End If
                                End Select
                            End If
                        Next
                    Next
                    ' These three lines split the row between its cooling and heating lines, but
                    ' only under the column spans named in them.
                    g.DrawLine(_linePen, _colsC(CColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.定格能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                    g.DrawLine(_linePen, _colsC(CColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.補正能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                    g.DrawLine(_linePen, _colsC(CColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.実能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                    ' A row takes two font heights and two top spaces; the full-width line drawn
                    ' next closes the row at the new Y.
                    _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
                    g.DrawLine(_linePen, _colsC(CColKeys.番号_図番).Left, _currentY, _colsC(CColKeys.実能力_kW).Right, _currentY)
                Next
            End If
        End If
        '-------------------------------------------------------------------------

        If rtnForNewPage Then
            ' The label comes from the text resources at offset 33 and is centered in the 室名_品番
            ' column, halfway down the two-line row.
            sType = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 33)
            _textSize = g.MeasureString(sType, _normalFont)
            g.DrawString(sType, _normalFont, Brushes.Black, _colsC(CColKeys.室名_品番).Center - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace * 3) / 2)

            '冷暖房
            For ch = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                sType = _root.TextManager.GetText( _
                                If(ch = CoolHeatKeys.冷房, _
                                 TextResourceKeys.冷房, _
                                TextResourceKeys.暖房))
                _textSize = g.MeasureString(sType, _normalFont)
                If ch = CoolHeatKeys.冷房 Then
                    g.DrawString(sType, _normalFont, Brushes.Black, _colsC(CColKeys.冷暖房).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                Else
                    g.DrawString(sType, _normalFont, Brushes.Black, _colsC(CColKeys.冷暖房).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                End If

                ' The total adds ActualCapacity_kw over every indoor unit with a Master in the
                ' system, including units printed on earlier pages. It is reset for each of
                ' cooling and heating.
                Dim totalActualCapacity As Decimal = 0
                For Each unit In ts.IndoorUnits
                    If unit.Master Is Nothing Then Continue For
                    totalActualCapacity += calc.IndoorUnitCalcResult(unit.Key).ActualCapacity_kw(ch)
                Next
                sType = totalActualCapacity.ToString(ConvertFormat("0.00"))
                _textSize = g.MeasureString(sType, _normalFont)
                If ch = CoolHeatKeys.冷房 Then
                    g.DrawString(sType, _normalFont, Brushes.Black, _colsC(CColKeys.実能力_kW).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                Else
                    g.DrawString(sType, _normalFont, Brushes.Black, _colsC(CColKeys.実能力_kW).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                End If
            Next

            ' The same middle dividers and row height as an indoor row are used, so the totals row
            ' lines up with the rows above it.
            g.DrawLine(_linePen, _colsC(CColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.定格能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
            g.DrawLine(_linePen, _colsC(CColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.補正能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
            g.DrawLine(_linePen, _colsC(CColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.実能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
            _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
            g.DrawLine(_linePen, _colsC(CColKeys.番号_図番).Left, _currentY, _colsC(CColKeys.実能力_kW).Right, _currentY)
        End If

        Dim Count As Integer = Math.Max(nGmCount, nUCount)

        '-------------------------------------------------------------------------

        Me._currentTableUnderLine = Me._currentY
        Me._currentY = Me._currentTableUnderLine

        ' The border runs from _currentTableTopLine, which this method does not set, to the bottom
        ' just fixed, across the full width of the print area.
        g.DrawRectangle(Me._linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)


        '-------------------------------------------------------------------------
        For colIndex = CColKeys.番号_図番 To CColKeys.実能力_kW
            Select Case colIndex
                Case CColKeys.空気条件_補正係数
                    g.DrawLine(Me._linePen, _colsC(colIndex).Left, _currentTableTopLine + _normalFontHeight * 2 + _normalFontTopSpace * 1.5F, _colsC(colIndex).Left, _currentTableUnderLine)
                Case CColKeys.補正能力_kW
                    g.DrawLine(Me._linePen, _colsC(colIndex).Left, _currentTableTopLine, _colsC(colIndex).Left, _currentTableUnderLine)
                Case CColKeys.配管相当長_高低差
                    g.DrawLine(Me._linePen, _colsC(colIndex).Left, _currentTableTopLine, _colsC(colIndex).Left, _currentTableUnderLine)
                Case CColKeys.配管相当長_相当長
                    g.DrawLine(Me._linePen, _colsC(colIndex).Left, _currentTableTopLine + _normalFontHeight * 2 + _normalFontTopSpace * 1.5F, _colsC(colIndex).Left, _currentTableUnderLine)
                Case CColKeys.配管相当長_補正係数
                    g.DrawLine(Me._linePen, _colsC(colIndex).Left, _currentTableTopLine + _normalFontHeight * 2 + _normalFontTopSpace * 1.5F, _colsC(colIndex).Left, _currentTableUnderLine)
                Case Else
                    g.DrawLine(Me._linePen, _colsC(colIndex).Left, _currentTableTopLine, _colsC(colIndex).Left, _currentTableUnderLine)
            End Select
        Next

        ' Only the local reference is cleared; the Graphics itself is left to its owner, the
        ' PrintPageEventArgs.
        g = Nothing
        ' True means the whole block and its totals row were printed; False means rows remain from
        ' the stored indexes.
        Return rtnForNewPage
    End Function

    '=========================================================================
    ' 機能　：　室外機の情報を描画する
    '-------------------------------------------------------------------------
    ' 引数	：(I) e　　　　　　：PrintPageEventArgs
    '      ：(I) calc　　　　：CalculationActualCapacity
    '      ：(I) ts　　　　　：TubingSystem
    '      ：(I) ou　　　　　：OutdoorUnit
    '      ：(I) resultOutput：Boolean  (容量比を出力するか)
    '-------------------------------------------------------------------------
    Private Sub SetOutdoorUnit_C(ByVal e As System.Drawing.Printing.PrintPageEventArgs, _
        ByVal calc As CalculationActualCapacity, _
        ByVal ts As TubingSystem, _
        ByVal ou As OutdoorUnit, _
        ByVal resultOutput As Boolean)

        ' Draws one two-line outdoor row at _currentY and moves _currentY below it. The unit must
        ' have a non-null Master, since its model name is read. Both callers ensure this: they
        ' skip units without Master, or wrap the non-null system outdoor unit.
        Dim str As String = ""       'テキスト

        Dim Align As PrintDocumentBase.TextAlignKeys = TextAlignKeys.Center
        Dim g As Graphics
        g = e.Graphics

        ' When the calculation has no entry under this unit's Key, the rated and corrected
        ' capacity cells show the system totals instead.
        Dim bExistResult As Boolean = calc.OutdoorUnitCalcResults.ContainsKey(ou.Key)

        '-------------------------------------------------------------------------

        For colIndex = CColKeys.番号_図番 To CColKeys.実能力_kW
            For ch = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                Align = PrintDocumentBase.TextAlignKeys.Center
                str = ""
                Select Case colIndex
                    ' Outdoor rows leave the upper line of the number and name columns empty. The
                    ' drawing number and model name go on the lower line, left-aligned.
                    Case CColKeys.番号_図番
                        If ch = CoolHeatKeys.暖房 Then
                            str = ou.DrawingNumber
                            Align = TextAlignKeys.Left
                        End If
                    Case CColKeys.室名_品番
                        If ch = CoolHeatKeys.暖房 Then
                            str = ou.Master.ModelName
                            Align = PrintDocumentBase.TextAlignKeys.Left
                        End If
                    Case CColKeys.冷暖房
                        str = _root.TextManager.GetText( _
                                                    If(ch = CoolHeatKeys.冷房, _
                                                    TextResourceKeys.冷房, _
                                                    TextResourceKeys.暖房))
                    Case CColKeys.定格能力
                        If bExistResult Then
                            str = calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(ch).ToString(ConvertFormat("0.0"))
                        Else
                            str = calc.TotalOutdoorUnitResult.RatedCapacity(ch).ToString(ConvertFormat("0.0"))
                        End If
                        Align = PrintDocumentBase.TextAlignKeys.Right
                    Case CColKeys.室内外接続容量比
                        ' The ratio comes from the TubingSystem default indexer with 冷房. It is
                        ' printed once, on the upper line, and only when the caller asks for it.
                        If resultOutput And ch = CoolHeatKeys.冷房 Then
                            str = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                        End If
                    Case CColKeys.空気条件_温湿度
                        ' Temperature and humidity come from the tubing system, not from the unit,
                        ' so every outdoor row in a system shows the same values.
                        str = If(ch = CoolHeatKeys.冷房, _
                            ts.Temperature.DB.Summer, _
                            ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                        str = str & _root.TextManager.GetText(TextResourceKeys.度) & " "
                        str &= If(ch = CoolHeatKeys.冷房, _
                            ts.Temperature.RH.Summer, _
                            ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                        str &= _root.TextManager.GetText(TextResourceKeys.Percent)
                    ' These columns have no outdoor value and are left blank on both lines.
                    Case CColKeys.空気条件_補正係数
                    Case CColKeys.補正能力_kW
                        If bExistResult Then
                            str = calc.OutdoorUnitCalcResult(ou.Key).TempCapacity2(ch).ToString(ConvertFormat("0.00"))
                        Else
                            str = calc.TotalOutdoorUnitResult.TempCapacity2(ch).ToString(ConvertFormat("0.00"))
                        End If
                        Align = TextAlignKeys.Right
                    Case CColKeys.配管相当長_高低差
                    Case CColKeys.配管相当長_相当長
                    Case CColKeys.配管相当長_補正係数
                    Case CColKeys.室内機配分比率
                    Case CColKeys.室内機補正能力
                    Case CColKeys.実能力_kW
                End Select
                ' Cell placement matches the indoor rows, so outdoor and indoor values line up in
                ' the same columns.
                If str.Length > 0 Then
                    _textSize = g.MeasureString(str, _normalFont)
                    Select Case Align
                        Case TextAlignKeys.Left
                            If ch = CoolHeatKeys.冷房 Then
                                g.DrawString(str, _normalFont, Brushes.Black, _colsC(colIndex).Left + _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                            Else
                                g.DrawString(str, _normalFont, Brushes.Black, _colsC(colIndex).Left + _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            End If
                        Case TextAlignKeys.Center
                            If ch = CoolHeatKeys.冷房 Then
                                g.DrawString(str, _normalFont, Brushes.Black, _colsC(colIndex).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            Else
                                g.DrawString(str, _normalFont, Brushes.Black, _colsC(colIndex).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            End If
                        Case TextAlignKeys.Right
                            If ch = CoolHeatKeys.冷房 Then
                                g.DrawString(str, _normalFont, Brushes.Black, _colsC(colIndex).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                            Else
                                g.DrawString(str, _normalFont, Brushes.Black, _colsC(colIndex).Right - (_textSize.Width) - _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            End If
                    End Select
                End If
            Next
        Next
        ' Unlike the indoor rows, the middle divider here covers 空気条件_温湿度 and 補正能力_kW separately,
        ' so the 空気条件_補正係数 column between them stays undivided.
        g.DrawLine(_linePen, _colsC(CColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.定格能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
        g.DrawLine(_linePen, _colsC(CColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.空気条件_温湿度).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
        g.DrawLine(_linePen, _colsC(CColKeys.補正能力_kW).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsC(CColKeys.補正能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
        ' The row height equals an indoor row's (two font heights and two top spaces), while the
        ' caller's fit check demands 8 font heights.
        _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
        ' A full-width line closes the outdoor row at the new _currentY.
        g.DrawLine(_linePen, _colsC(CColKeys.番号_図番).Left, _currentY, _colsC(CColKeys.実能力_kW).Right, _currentY)
        g = Nothing
    End Sub
End Class
End Namespace
