' Draws the title block and the three-row column header of one page of the B layout of a
' calculation table for the tubing system at _systemIndex, working entirely through page state
' shared across the partial class. It draws the centred title, then the subject name and page
' number right-aligned, and sets _currentY and _currentTableTopLine. It then walks the BColKeys
' range from 系統名 to 電気ヒータ, placing one to three header lines per column and drawing dividers and
' spanning rules, and finally moves _currentY below the header and frames it. _drawArea, _colsB,
' the fonts, _linePen, _document and _systemIndex must be set before the call; afterwards
' _currentY is where body rows start.
Option Explicit On
Option Strict On

Imports System.Drawing.Printing
Imports Belsara.DocumentObjects
Imports Belsara.CalculationObjects

Namespace PrintObjects

    Partial Friend Class PrintCalculationTable
        Inherits PrintDocumentBase


#Region "メンバ宣言"

#End Region

#Region "実能力計算表用補助関数"

        ''' <summary>
        ''' Header height is fixed at three normal-font rows plus four _normalFontTopSpace gaps, and
        ''' that same total is used for the divider bottoms, the new _currentY and the frame, so
        ''' they line up.
        ''' </summary>
        Private Sub SetActualCapacityOfIndoorAndOutdoorUnitsTitle_B(ByVal e As PrintPageEventArgs)

            Dim g As Graphics = e.Graphics             '描画対象
            ' s1 to s3 are not cleared between columns, but every column that draws s2 or s3
            ' assigns them first in the text Select below.
            Dim s1 As String = ""                      'フォーマット済み文字列
            Dim s2 As String = ""                      'フォーマット済み文字列
            Dim s3 As String = ""                      'フォーマット済み文字列
            Dim newX As Single                         'X座標
            ' Set True as soon as any indoor unit with a Master has one of its four max values
            ' above zero; it only chooses which text the 定格能力 heading gets.
            Dim hasDCpcd As Boolean                'DC万減減設定あり

            ''~~タイトルの描画
            s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 1)
            ' Centres the title: x = Left + Width/2 − textWidth/2, e.g. Left 50, Width 700, text
            ' 200 gives x = 50 + 350 − 100 = 300.
            _textSize = g.MeasureString(s1, _titleFont)
            g.DrawString(s1, _titleFont, Brushes.Black, _drawArea.Left + _drawArea.Width * 0.5F - _textSize.Width * 0.5F, _drawArea.Top)

            ''~~プロジェクト名とページ番号の描画
            s1 = _root.TextManager.GetFormattedText(TextResourceKeys.印刷_物件名_P_01, _root.ActiveDocument.Properties.SubjectName, _pageHeader & _pageNumber.ToString)
            _textSize = g.MeasureString(s1, _normalFont)
            ' Right-aligned, with y chosen so the bottom of this normal-font line sits on the
            ' bottom of the title line (top + title height − normal height).
            g.DrawString(s1, _normalFont, Brushes.Black, _drawArea.Right - _textSize.Width, _drawArea.Top + _titleFont.Height - _normalFontHeight)

            ''~~_currentY位置の設定
            _currentY = _drawArea.Top + _titleFont.Height + _normalFontTopSpace

            ''~~現在処理中の表の上部ラインの保持
            _currentTableTopLine = _currentY

            ''~~
            hasDCpcd = False
            ' Units whose Master is Nothing are skipped; the loop stops at the first match, so
            ' later units are not checked.
            With _document.TubingSystems.ItemAt(_systemIndex)
                For Each ind As IndoorUnit In .IndoorUnits
                    If ind.Master IsNot Nothing Then
                        If ind.Master.CoolMax > 0 Or ind.Master.CoolMax2 > 0 Or ind.Master.HotMax > 0 Or ind.Master.HotMax2 > 0 Then
                            hasDCpcd = True
                            Exit For
                        End If
                    End If
                Next
            End With

            ''表の描画
            For idx As BColKeys = BColKeys.系統名 To BColKeys.電気ヒータ
                ' The loop visits enum values in numeric order; a key with no Case here keeps the
                ' previous strings, gets no text from the next Select, but still gets a left
                ' divider from the last Select.
                Select Case idx
                    Case BColKeys.系統名
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 4)
                    Case BColKeys.番号_図番
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 5)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 6)
                    Case BColKeys.品番_室名
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 9)
                    Case BColKeys.定格能力
                        ' Same column, two possible headings chosen by the flag from the system
                        ' scan above (index 11 when set, 12 otherwise); the second line is the
                        ' same either way.
                        If hasDCpcd = True Then
                            s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 11)
                        Else
                            s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 12)
                        End If
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 13)
                    Case BColKeys.機種による能力補正係数
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 14)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 15)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 16)
                    Case BColKeys.空気条件_温湿度
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 17)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 18)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 19)
                    Case BColKeys.空気条件_補正係数
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 20)
                    Case BColKeys.配管相当長_高低差
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 21)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 22)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 23)
                    Case BColKeys.配管相当長_相当長
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 24)
                    Case BColKeys.配管相当長_補正係数
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 25)
                    Case BColKeys.着霜除霜_補正係数
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 26)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 27)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 28)
                    Case BColKeys.補正能力_kW
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 29)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 30)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 31)
                    Case BColKeys.補正能力_kcal_h
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 32)
                    Case BColKeys.室内外補正能力比_補正係数
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 33)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 34)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 35)
                    Case BColKeys.実能力_kW
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 36)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 37)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 38)
                    Case BColKeys.実能力_kcal_h
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 39)
                    Case BColKeys.電気ヒータ
                        s1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 40)
                        s2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 41)
                        s3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 42)
                End Select
                ' This width belongs to s1; groups that draw s2 or s3 re-measure before each, so
                ' the order of measure and draw matters.
                _textSize = g.MeasureString(s1, _normalFont)
                Select Case idx
                    Case BColKeys.系統名, BColKeys.品番_室名
                        ' Single-line headings sit on the middle of the three rows (one text
                        ' height plus one gap below _currentY).
                        g.DrawString(s1, _normalFont, Brushes.Black, _colsB(idx).Center - _textSize.Width / 2.0F, _currentY + _textSize.Height + _normalFontTopSpace)

                    Case BColKeys.機種による能力補正係数, BColKeys.着霜除霜_補正係数, BColKeys.室内外補正能力比_補正係数, BColKeys.電気ヒータ
                        ' Three stacked lines with gaps growing from 2 to 2.5 to 3
                        ' _normalFontTopSpace, so the block spans the whole header height.
                        g.DrawString(s1, _normalFont, Brushes.Black, _colsB(idx).Center - _textSize.Width / 2.0F, _currentY + _normalFontTopSpace * 2.0F)
                        _textSize = g.MeasureString(s2, _normalFont)
                        g.DrawString(s2, _normalFont, Brushes.Black, _colsB(idx).Center - _textSize.Width / 2.0F, _currentY + _textSize.Height + _normalFontTopSpace * 2.5F)
                        _textSize = g.MeasureString(s3, _normalFont)
                        g.DrawString(s3, _normalFont, Brushes.Black, _colsB(idx).Center - _textSize.Width / 2.0F, _currentY + _textSize.Height * 2.0F + _normalFontTopSpace * 3.0F)

                    Case BColKeys.空気条件_温湿度, BColKeys.配管相当長_高低差, BColKeys.補正能力_kW, BColKeys.実能力_kW
                        ' These columns head a merged group: newX is the right edge of the group's
                        ' last sub-column, and s1 and s2 are centred across from this column's
                        ' Left to newX, e.g. Left 400, newX 560 gives a centre of 480.
                        If idx = BColKeys.空気条件_温湿度 Then
                            newX = _colsB(BColKeys.空気条件_補正係数).Right
                        ElseIf idx = BColKeys.配管相当長_高低差 Then
                            newX = _colsB(BColKeys.配管相当長_補正係数).Right
                        ElseIf idx = BColKeys.補正能力_kW Then
                            newX = _colsB(BColKeys.補正能力_kcal_h).Right
                        ElseIf idx = BColKeys.実能力_kW Then
                            newX = _colsB(BColKeys.実能力_kcal_h).Right
                        End If

                        g.DrawString(s1, _normalFont, Brushes.Black, (_colsB(idx).Left + newX) / 2 - _textSize.Width / 2.0F, _currentY + _normalFontTopSpace)
                        _textSize = g.MeasureString(s2, _normalFont)
                        ' Vertical position uses s2's own measured height, while the third line
                        ' below uses _normalFontHeight.
                        g.DrawString(s2, _normalFont, Brushes.Black, (_colsB(idx).Left + newX) / 2 - _textSize.Width / 2.0F, _currentY + _textSize.Height + _normalFontTopSpace * 2.0F)
                        _textSize = g.MeasureString(s3, _normalFont)
                        ' s3 is centred on this column alone and placed on the third row, the same
                        ' y the sub-column labels use, so it reads as one label in that row.
                        g.DrawString(s3, _normalFont, Brushes.Black, _colsB(idx).Center - _textSize.Width / 2.0F, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 3.0F)

                    Case BColKeys.空気条件_補正係数, BColKeys.配管相当長_相当長, BColKeys.配管相当長_補正係数, BColKeys.補正能力_kcal_h, BColKeys.実能力_kcal_h
                        ' Sub-columns under a merged heading have only a single label, on the
                        ' third row below the spanning rule.
                        g.DrawString(s1, _normalFont, Brushes.Black, _colsB(idx).Center - _textSize.Width / 2.0F, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 3.0F)

                    Case BColKeys.定格能力
                        ' x is not this column's Center: it is 冷暖房's right edge plus half this
                        ' column's width, so the two lines are centred as if the column began
                        ' where 冷暖房 ends.
                        g.DrawString(s1, _normalFont, Brushes.Black, _colsB(BColKeys.冷暖房).Right + _colsB(idx).Width / 2.0F - _textSize.Width / 2.0F, _currentY + _normalFontHeight * 3.0F / 4.0F + _normalFontTopSpace)
                        _textSize = g.MeasureString(s2, _normalFont)
                        ' The two lines sit at 3/4 and 7/4 of a font height (plus gaps), placing
                        ' the pair around the header's vertical middle.
                        g.DrawString(s2, _normalFont, Brushes.Black, _colsB(BColKeys.冷暖房).Right + _colsB(idx).Width / 2.0F - _textSize.Width / 2.0F, _currentY + _normalFontHeight * 7.0F / 4.0F + _normalFontTopSpace * 2.0F)
                    Case BColKeys.番号_図番
                        ' Same placement rule as 定格能力, but measured from 系統名's right edge.
                        g.DrawString(s1, _normalFont, Brushes.Black, _colsB(BColKeys.系統名).Right + _colsB(idx).Width / 2.0F - _textSize.Width / 2.0F, _currentY + _normalFontHeight * 3.0F / 4.0F + _normalFontTopSpace)
                        _textSize = g.MeasureString(s2, _normalFont)
                        g.DrawString(s2, _normalFont, Brushes.Black, _colsB(BColKeys.系統名).Right + _colsB(idx).Width / 2.0F - _textSize.Width / 2.0F, _currentY + _normalFontHeight * 7.0F / 4.0F + _normalFontTopSpace * 2.0F)
                End Select

                ' Draws the rule that separates a merged heading from its sub-columns; 配管相当長_高低差
                ' gets no rule here, and the rule drawn for 空気条件_温湿度 runs on to 配管相当長_補正係数's right
                ' edge, so one line covers both groups.
                If idx = BColKeys.空気条件_温湿度 Or idx = BColKeys.補正能力_kW Or idx = BColKeys.実能力_kW Then
                    If idx = BColKeys.空気条件_温湿度 Then
                        newX = _colsB(BColKeys.配管相当長_補正係数).Right
                    ElseIf idx = BColKeys.補正能力_kW Then
                        newX = _colsB(BColKeys.補正能力_kcal_h).Right
                    Else
                        newX = _colsB(BColKeys.実能力_kcal_h).Right
                    End If

                    ' Rule y is two font heights plus two gaps below _currentY, just above the
                    ' third-row labels drawn at two heights plus three gaps.
                    g.DrawLine(_linePen, _colsB(idx).Left, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 2.0F, newX, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 2.0F)
                End If

                Select Case idx
                    Case BColKeys.空気条件_補正係数, BColKeys.配管相当長_相当長, BColKeys.配管相当長_補正係数, BColKeys.補正能力_kcal_h, BColKeys.実能力_kcal_h
                        ' Sub-column dividers start at the spanning rule instead of the table top,
                        ' so they do not cut through the merged heading text above.
                        g.DrawLine(_linePen, _colsB(idx).Left, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 2.0F, _colsB(idx).Left, _currentY + _normalFontHeight * 3.0F + _normalFontTopSpace * 3.0F + _normalFontTopSpace)
                    Case Else
                        ' Full-height divider from the table top; its bottom (three heights plus
                        ' four gaps) matches the _currentY set after the loop, where the outer
                        ' frame closes the header.
                        g.DrawLine(_linePen, _colsB(idx).Left, _currentTableTopLine, _colsB(idx).Left, _currentY + _normalFontHeight * 3.0F + _normalFontTopSpace * 3.0F + _normalFontTopSpace)
                End Select
            Next

            ''~~_currentYタ位置の調整
            _currentY = _currentY + _normalFontHeight * 3.0F + _normalFontTopSpace * 3.0F + _normalFontTopSpace

            ''~~表の外枠の描画
            g.DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentY - _currentTableTopLine)

        End Sub
#End Region

    End Class

End Namespace
