' Prints the outdoor-unit row and the notes block of the actual-capacity calculation table onto a
' print page. The column key enums give each column an index into column geometry such as _colsE,
' whose Left, Center and Right positions place each cell. SetOutdoorUnit_E draws one outdoor unit
' as a two-line row, cooling above and heating below, starting at the shared _currentY and then
' moving _currentY past the row. SetNotes_E continues from that Y to draw the notes beneath. Both
' methods use the shared _textSize field as scratch space for measured text and read the class's
' font metric fields.
Imports Belsara.PrintObjects.PrintDocumentBase
Imports Talvato.SpgGlobalModule
Imports System.Text.RegularExpressions

Namespace PrintObjects
Partial Friend Class PrintCalculationTable
    Inherits PrintDocumentBase

#Region " Private Variables "

#End Region

#Region " レイアウト定義 "

    ''' <summary>
    ''' 室内ユニット用 １段目カラム定義キー
    ''' </summary>
    Private Enum AColKeys
        系統名
        番号_機番
        室名_品名
        冷暖房
        定格能力
        室内ユニット補正能力
        室内温湿度条件
        温度条件による能力補正係数
        配管相当長_高低差
        配管相当長_相当長
        配管相当長_補正係数
        実能力_kW
        実能力_kcal_h
        電気ヒータ
        ''' <summary>
        ''' max takes the same value as the last real column (電気ヒータ = 13), so a loop from 0 To max
        ''' covers every column; adding a column means updating max too.
        ''' </summary>
        max = 13
    End Enum

    ''' <summary>
    ''' 室内ユニット用 ２段目カラム定義キー
    ''' </summary>
    Private Enum BColKeys
        系統名
        番号_図番
        品番_室名
        冷暖房
        定格能力
        機種による能力補正係数
        空気条件_温湿度
        空気条件_補正係数
        配管相当長_高低差
        配管相当長_相当長
        配管相当長_補正係数
        着霜除霜_補正係数
        補正能力_kW
        補正能力_kcal_h
        室内外補正能力比_補正係数
        実能力_kW
        実能力_kcal_h
        電気ヒータ
        ''' <summary>
        ''' max equals the index of the last column, 電気ヒータ (17).
        ''' </summary>
        max = 17
    End Enum

    ''' <summary>
    ''' 室内ユニット用 ３段目カラム定義キー
    ''' </summary>
    Private Enum CColKeys
        系統名
        番号_図番
        室名_品番
        冷暖房
        定格能力
        室内外接続容量比
        空気条件_温湿度
        空気条件_補正係数
        補正能力_kW
        配管相当長_高低差
        配管相当長_相当長
        配管相当長_補正係数
        室内機配分比率
        室内機補正能力
        実能力_kW
        ''' <summary>
        ''' max equals the index of the last column, 実能力_kW (14).
        ''' </summary>
        max = 14
    End Enum

    ''' <summary>
    ''' 室外ユニット用 １段目カラム定義キー
    ''' </summary>
    Private Enum DColKeys
        系統名
        番号_図番
        品番_室名
        冷暖房
        定格能力
        空気条件_温度
        空気条件_湿度
        空気条件_補正係数
        補正能力
        配管相当長_高低差
        配管相当長_相当長
        配管相当長_補正係数
        着霜除霜_補正係数
        電気ヒータ
        実能力_kW
        実能力_kcal_h
        ''' <summary>
        ''' max equals the index of the last column, 実能力_kcal_h (15).
        ''' </summary>
        max = 15
    End Enum

    ''' <summary>
    ''' 室外ユニット用 ２段目カラム定義キー
    ''' </summary>
    Private Enum EColKeys
        系統名
        番号_図番
        室名_品番
        冷暖房
        定格能力
        室内外接続容量比
        空気条件_温湿度
        空気条件_補正係数
        補正能力_kW
        着霜除霜_補正係数
        配管相当長_高低差
        配管相当長_相当長
        配管相当長_補正係数
        室内機配分比率
        室内機補正能力
        実能力_kW
        ''' <summary>
        ''' max equals the index of 実能力_kW (15), which is also the last column the outdoor row loop
        ''' draws.
        ''' </summary>
        max = 15
    End Enum

    ''' <summary>
    ''' None comes first, so an uninitialised LayoutKeys variable (value 0) reads as None.
    ''' </summary>
    Private Enum LayoutKeys
        None
        旧レイアウト
        新レイアウト
        GHPレイアウト
        能力計算DLL
        GHPレイアウト_ハイブリッド
    End Enum

#End Region

#Region " 室外ユニット出力 旧レイアウト用 "

#End Region


#Region " 室外ユニット出力 新レイアウト用 "
    ''' <summary>
    ''' 室外ユニット系統出力
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="calc"></param>
    ''' <param name="ts"></param>
    ''' <param name="ou"></param>
    ''' <remarks></remarks>
    Private Sub SetOutdoorUnit_E(ByVal e As Drawing.Printing.PrintPageEventArgs, ByVal calc As Belsara.DocumentObjects.CalculationActualCapacity, _
                                 ByVal ts As Belsara.DocumentObjects.TubingSystem, ByVal ou As Belsara.DocumentObjects.OutdoorUnit, ByVal resultOutput As Boolean)

        Dim outStr As String = ""
        Dim align As PrintDocumentBase.TextAlignKeys = PrintDocumentBase.TextAlignKeys.Center
        Dim g As Drawing.Graphics = e.Graphics
        ' When the calculation holds no per-unit result for this unit's key, the rated and
        ' corrected capacity columns fall back to the overall outdoor result, while the
        ' frost/defrost column is left blank.
        Dim containsResult As Boolean = calc.OutdoorUnitCalcResults.ContainsKey(ou.Key)

        'MEMO: 結果がない場合は、全体の計算結果を使用

        For ek As EColKeys = EColKeys.番号_図番 To EColKeys.実能力_kW
            ' Each column is visited twice, cooling first for the upper line and heating second
            ' for the lower line; an empty outStr means nothing is drawn for that line.
            For cool_heat As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                align = PrintDocumentBase.TextAlignKeys.Center
                outStr = ""

                Select Case ek
                    ' The drawing number is set only on the heating pass, so it is drawn on the
                    ' lower line. Because no divider is drawn across this column, the cell reads
                    ' as one merged cell.
                    Case EColKeys.番号_図番
                        If cool_heat = CoolHeatKeys.暖房 Then
                            outStr = ou.DrawingNumber
                            align = PrintDocumentBase.TextAlignKeys.Left
                        End If
                    Case EColKeys.室名_品番
                        If cool_heat = CoolHeatKeys.暖房 Then
                            outStr = ou.Master.ModelName

                            ' Writes the model name to the log in brackets, tagged with this class
                            ' name.
                            _root.L.LogInfo("[" & outStr & "]", "PrintCalculationTable")
                            _root.L.LogInfo("[" & ou.Master.ModelName & "]", "PrintCalculationTable")

                            align = PrintDocumentBase.TextAlignKeys.Left
                        End If
                    Case EColKeys.冷暖房
                        ' Picks the cooling or heating label text, so each line is labelled with
                        ' its mode.
                        outStr = _root.TextManager.GetText(If(cool_heat = CoolHeatKeys.冷房, TextResourceKeys.EC表示_冷房, TextResourceKeys.EC表示_暖房))
                    Case EColKeys.定格能力
                        If containsResult Then
                            '室外ユニットごとの計算結果から行う
                            '定格能力（冷房）
                            outStr = calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(cool_heat).ToString(ConvertFormat("0.0"))
                        Else
                            '全体の計算結果から行う
                            '定格能力（冷房）
                            outStr = calc.TotalOutdoorUnitResult.RatedCapacity(cool_heat).ToString(ConvertFormat("0.0"))
                        End If
                        align = PrintDocumentBase.TextAlignKeys.Right
                    Case EColKeys.室内外接続容量比
                        ' Continue For here continues the inner cool/heat loop, so the heating
                        ' line of this column is skipped. The ratio appears only on the cooling
                        ' line, and only when resultOutput is True.
                        If resultOutput = False OrElse cool_heat = CoolHeatKeys.暖房 Then Continue For

                        outStr = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                    Case EColKeys.空気条件_温湿度
                        '管継手空気条件（温度冷房）
                        outStr = If(cool_heat = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                        outStr &= _root.TextManager.GetText(TextResourceKeys.度) & " "
                        '管継手空気条件（湿度冷房）
                        outStr &= If(cool_heat = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                        outStr &= _root.TextManager.GetText(TextResourceKeys.Percent)
                    ' The correction-factor, piping, distribution and actual-capacity columns get
                    ' no text in this layout; outStr stays empty, so those cells are left blank.
                    Case EColKeys.空気条件_補正係数
                    Case EColKeys.補正能力_kW
                        If containsResult Then
                            '室外ユニットごとの計算結果から行う
                            '室外ユニット計算結果（補正能力[kw]（冷房））
                            outStr = calc.OutdoorUnitCalcResult(ou.Key).TempCapacity2(cool_heat).ToString(ConvertFormat("0.00"))
                        Else
                            '全体の計算結果から行う
                            '室外ユニット計算結果（補正能力[kw]（冷房））
                            outStr = calc.TotalOutdoorUnitResult.TempCapacity2(cool_heat).ToString(ConvertFormat("0.00"))
                        End If
                        align = PrintDocumentBase.TextAlignKeys.Right
                    Case EColKeys.着霜除霜_補正係数
                        ' Frost/defrost correction applies to heating only, so the cooling line of
                        ' this column is skipped.
                        If cool_heat = CoolHeatKeys.冷房 Then Continue For
                        '着霜除雪補正係数
                        If containsResult AndAlso Regex.IsMatch(ou.Master.Text, "^.-E") Then
                            outStr = calc.OutdoorUnitCalcResult(ou.Key).CapaEstimationByFrostDefrost(cool_heat).ToString(ConvertFormat("0.00"))
                        End If
                    Case EColKeys.配管相当長_高低差
                    Case EColKeys.配管相当長_相当長
                    Case EColKeys.配管相当長_補正係数
                    Case EColKeys.室内機配分比率
                    Case EColKeys.室内機補正能力
                    Case EColKeys.実能力_kW
                End Select

                ' Text is measured only when there is something to draw. The result sets the
                ' horizontal offset for centre and right alignment.
                If outStr.Length > 0 Then
                    _textSize = g.MeasureString(outStr, _normalFont)

                    Select Case align
                        Case PrintDocumentBase.TextAlignKeys.Left
                            ' Left text starts half a character width inside the column. Worked
                            ' example with font height 12 and top space 2: the cooling line is
                            ' drawn at _currentY+2 and the heating line at _currentY+16.
                            If cool_heat = CoolHeatKeys.冷房 Then
                                g.DrawString(outStr, _normalFont, Brushes.Black, _colsE(ek).Left + _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                            Else
                                g.DrawString(outStr, _normalFont, Brushes.Black, _colsE(ek).Left + _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            End If
                        Case PrintDocumentBase.TextAlignKeys.Center
                            If cool_heat = CoolHeatKeys.冷房 Then
                                g.DrawString(outStr, _normalFont, Brushes.Black, _colsE(ek).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                            Else
                                g.DrawString(outStr, _normalFont, Brushes.Black, _colsE(ek).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            End If
                        ' The right edge of right-aligned text sits half a character width inside
                        ' the column's right border.
                        Case PrintDocumentBase.TextAlignKeys.Right
                            If cool_heat = CoolHeatKeys.冷房 Then
                                g.DrawString(outStr, _normalFont, Brushes.Black, _colsE(ek).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                            Else
                                g.DrawString(outStr, _normalFont, Brushes.Black, _colsE(ek).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                            End If
                    End Select
                End If
            Next
        Next

        '室内外接続容量比、空気条件（補正係数含む）、補正能力[ｋＷ]を結合するため
        '室内ユニットの室内外接続容量比
        g.DrawLine(_linePen, _colsE(EColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsE(EColKeys.定格能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
        '室内ユニットの空気条件（補正係数含む）
        g.DrawLine(_linePen, _colsE(EColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsE(EColKeys.空気条件_温湿度).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
        '室内ユニットの補正能力[ｋＷ]
        g.DrawLine(_linePen, _colsE(EColKeys.補正能力_kW).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsE(EColKeys.補正能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
        g.DrawLine(_linePen, _colsE(EColKeys.着霜除霜_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsE(EColKeys.着霜除霜_補正係数).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

        ' Moves _currentY down by two text lines plus two top spaces; with height 12 and top space
        ' 2 that is 28. The closing rule and the next row start there.
        _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2

        g.DrawLine(_linePen, _colsE(EColKeys.番号_図番).Left, _currentY, _colsE(EColKeys.実能力_kW).Right, _currentY)

        ' This only drops the local reference; the Graphics object belongs to the print event and
        ' is not disposed here.
        g = Nothing
    End Sub

    ''' <summary>
    ''' 備考
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetNotes_E(ByVal e As Drawing.Printing.PrintPageEventArgs)

        Dim str As String = ""
        Dim str2 As String
        Dim sizeStr1 As SizeF
        Dim sizeStr2 As SizeF
        Dim maxWidth As Single
        Dim g As Drawing.Graphics = e.Graphics

        _currentY += _normalFontTopSpace

        '実能力（備考に記載する）
        maxWidth = 0
        For i As Integer = 0 To 4
            str = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 34 + i)
            _textSize = g.MeasureString(str, _normalFont)
            If _textSize.Width > maxWidth Then maxWidth = _textSize.Width
        Next
        '実能力：を表示
        str2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 40)
        sizeStr2 = g.MeasureString(str2, _normalFont)
        ' The caption ends exactly where the note block starts, on the first note line's Y.
        ' Example: column right 800, maxWidth 200 and caption width 50 put the caption at 550 and
        ' the notes at 600.
        g.DrawString(str2, _normalFont, Brushes.Black, _colsE(EColKeys.実能力_kW).Right - maxWidth - sizeStr2.Width, _currentY)

        ' Second pass draws the five lines, one font height apart. _currentY ends topSpace + 5 ×
        ' fontHeight below where it started.
        For i As Integer = 0 To 4
            str = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 34 + i)
            _textSize = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, _colsE(EColKeys.実能力_kW).Right - maxWidth, _currentY)
            _currentY += _normalFontHeight
        Next

        g = Nothing
    End Sub
#End Region

End Class
End Namespace
