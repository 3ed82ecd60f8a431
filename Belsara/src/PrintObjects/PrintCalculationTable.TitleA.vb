' Draws the heading block of the old-style actual-capacity calculation table for indoor and
' outdoor units on one printed page. It draws a centered title, then a subject and page caption
' right-aligned to the last column, then a multi-row column header. Header wording comes from the
' text manager, and horizontal positions come from the `_colsA` column rectangles. The
' rated-capacity header changes wording when any indoor unit of the system at `_systemIndex` has a
' positive maximum capacity. The method writes `_currentTableTopLine` and leaves `_currentY` on
' the header's closing line, where the next content starts.
Option Strict Off
Option Explicit On

Imports Belsara.DocumentObjects.CommonUDT
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.PrintObjects.PrintCalculationTable
Imports Belsara.DocumentObjects.CustomPipingSection

Namespace PrintObjects
    Partial Friend Class PrintCalculationTable
        Inherits PrintDocumentBase

        ''' <summary>
        ''' 室内・室外ユニットの実能力計算表のタイトル部を出力する
        ''' </summary>
        Private Sub SetActualCapacityOfIndoorAndOutdoorUnitsTitle_A(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' These three buffers are reused across loop iterations and are never reset between
            ' columns, so a column only draws the buffers its own case assigned.
            Dim text1 As String = ""
            Dim text2 As String = ""
            Dim text3 As String = ""
            Dim hasMaxCapacity As Boolean
            Dim unit As IndoorUnit
            Dim key As AColKeys
            Dim centerX As Single

            With e.Graphics
                text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 1)
                _textSize = .MeasureString(text1, _titleFont)
                ' Centers the title on the draw area: left + width/2 - textWidth/2. For example,
                ' Left 50, Width 700 and a 200-wide title give x = 300.
                .DrawString(text1, _titleFont, Brushes.Black, _drawArea.Left + _drawArea.Width * 0.5F - _textSize.Width * 0.5F, _drawArea.Top)

                text1 = _root.TextManager.GetFormattedText(50799, New String() {_root.ActiveDocument.Properties.SubjectName, _pageHeader & _pageNumber.ToString()})
                _textSize = .MeasureString(text1, _normalFont)
                ' Right-aligns the caption to the electric-heater column's right edge. The y value
                ' puts the normal-font line's bottom level with the title's bottom, so both lines
                ' share a baseline.
                .DrawString(text1, _normalFont, Brushes.Black, _colsA(AColKeys.電気ヒータ).Right - _textSize.Width, _drawArea.Top + _titleFont.Height - _normalFontHeight)

                ' The header starts one title height plus the normal top spacing below the area
                ' top. This point is kept as the table's top edge.
                _currentY = _drawArea.Top + _titleFont.Height + _normalFontTopSpace
                _currentTableTopLine = _currentY

                ' Units without a `Master` are skipped. The scan stops at the first unit with any
                ' positive cooling or heating maximum. With no indoor units the flag stays False.
                hasMaxCapacity = False
                With _document.TubingSystems.ItemAt(_systemIndex)
                    For Each unit In .IndoorUnits
                        If unit.Master IsNot Nothing AndAlso (unit.Master.CoolMax > 0 Or unit.Master.CoolMax2 > 0 Or unit.Master.HotMax > 0 Or unit.Master.HotMax2 > 0) Then
                            hasMaxCapacity = True
                            Exit For
                        End If
                    Next
                End With

                ' Iterates every integer value from the system-name key to the electric-heater
                ' key, so the enum values in this range define both the column order and which
                ' columns get headers.
                For key = AColKeys.系統名 To AColKeys.電気ヒータ
                    Select Case key
                        Case AColKeys.系統名
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 3)
                        Case AColKeys.番号_機番
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 6)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 7)
                        Case AColKeys.室名_品名
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 8)
                        Case AColKeys.冷暖房
                            ' The cooling/heating column has no label, but it still falls to `Case
                            ' Else` below and gets its divider line.
                            text1 = ""
                        Case AColKeys.定格能力
                            If hasMaxCapacity Then
                                text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 11)
                            Else
                                text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 10)
                            End If
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 12)
                        Case AColKeys.室内ユニット補正能力
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 13)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 14)
                            text3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 15)
                        Case AColKeys.室内温湿度条件
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 16)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 17)
                            text3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 18)
                        Case AColKeys.温度条件による能力補正係数
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 19)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 20)
                            text3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 21)
                        Case AColKeys.配管相当長_高低差
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 24)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 22)
                            text3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 23)
                        Case AColKeys.配管相当長_相当長
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 25)
                        Case AColKeys.配管相当長_補正係数
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 26)
                        Case AColKeys.実能力_kW
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 29)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 27)
                            text3 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 28)
                        Case AColKeys.実能力_kcal_h
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 30)
                        Case AColKeys.電気ヒータ
                            text1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 31)
                            text2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 33)
                    End Select

                    ' The width of `text1` is measured once here, and the cases that center
                    ' `text1` reuse it. Cases that draw `text2` or `text3` re-measure before
                    ' centering those.
                    _textSize = .MeasureString(text1, _normalFont)
                    Select Case key
                        Case AColKeys.系統名, AColKeys.室名_品名
                            ' Vertical offsets are in multiples of the normal font height `h`,
                            ' inside a header whose dividers run from 0 to 4h. A single-line label
                            ' sits at 1.5h, near the middle.
                            .DrawString(text1, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 3 / 2)
                        Case AColKeys.番号_機番
                            ' For the number column, only `text2` is drawn, at the single-line
                            ' position.
                            _textSize = .MeasureString(text2, _normalFont)
                            .DrawString(text2, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 3 / 2)
                        Case AColKeys.定格能力, AColKeys.電気ヒータ
                            ' Two-line labels are placed at h and 2h.
                            .DrawString(text1, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight)
                            _textSize = .MeasureString(text2, _normalFont)
                            .DrawString(text2, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 2)
                        Case AColKeys.室内ユニット補正能力, AColKeys.室内温湿度条件, AColKeys.温度条件による能力補正係数
                            ' Three-line labels are placed at 0.5h, 1.5h and 2.5h.
                            .DrawString(text1, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2)
                            _textSize = .MeasureString(text2, _normalFont)
                            .DrawString(text2, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 3 / 2)
                            _textSize = .MeasureString(text3, _normalFont)
                            .DrawString(text3, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 5 / 2)
                        Case AColKeys.配管相当長_高低差, AColKeys.実能力_kW
                            ' These two keys open column groups. `text1` is the sub-column label
                            ' in the lower band at 2h plus four top spaces. `text2` and `text3`
                            ' form a two-line group caption centered over the whole group.
                            .DrawString(text1, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 4)
                            If key = AColKeys.配管相当長_高低差 Then
                                ' The piping group spans the height-difference column through the
                                ' correction-factor column. For example, Left 400 and Right 580
                                ' give a caption center of 490.
                                centerX = (_colsA(AColKeys.配管相当長_補正係数).Right + _colsA(AColKeys.配管相当長_高低差).Left) / 2
                            Else
                                centerX = (_colsA(AColKeys.実能力_kcal_h).Right + _colsA(AColKeys.実能力_kW).Left) / 2
                            End If
                            _textSize = .MeasureString(text2, _normalFont)
                            .DrawString(text2, _normalFont, Brushes.Black, centerX - _textSize.Width / 2, _currentY + _normalFontTopSpace * 2)
                            _textSize = .MeasureString(text3, _normalFont)
                            ' The second caption line is offset by the measured height of `text3`
                            ' itself, not by `h`.
                            .DrawString(text3, _normalFont, Brushes.Black, centerX - _textSize.Width / 2, _currentY + _textSize.Height + _normalFontTopSpace * 2)
                        Case Else
                            .DrawString(text1, _normalFont, Brushes.Black, _colsA(key).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 4)
                    End Select

                    ' Draws a right-edge divider for every column except the last, whose right
                    ' edge is left open.
                    If key < AColKeys.電気ヒータ Then
                        ' Inside a group, the dividers after the first two sub-columns start only
                        ' at the lower band (2h plus two top spaces), so the group caption above
                        ' runs unbroken. The correction-factor and kcal/h columns take full-height
                        ' dividers, which mark the groups' outer edges.
                        If key = AColKeys.配管相当長_高低差 Or key = AColKeys.配管相当長_相当長 Or key = AColKeys.実能力_kW Then
                            .DrawLine(_linePen, _colsA(key).Right, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2, _colsA(key).Right, _currentY + _normalFontHeight * 4)
                        Else
                            .DrawLine(_linePen, _colsA(key).Right, _currentY, _colsA(key).Right, _currentY + _normalFontHeight * 4)
                        End If
                    End If
                Next

                ' This horizontal rule sits between the group captions and the sub-column labels,
                ' at the same height where the shortened dividers begin. It runs continuously from
                ' the height-difference column's left edge to the kcal/h column's right edge.
                .DrawLine(_linePen, _colsA(AColKeys.配管相当長_高低差).Left, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2, _colsA(AColKeys.実能力_kcal_h).Right, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)
                ' Advances past the header by 3h plus four top spaces. For example, h = 12 and a
                ' top space of 2 give 44.
                _currentY += _normalFontHeight * 3 + _normalFontTopSpace * 4
                ' Closes the header with a rule across the full table width, from the first
                ' column's left edge to the last column's right edge, at the new `_currentY`.
                .DrawLine(_linePen, _colsA(AColKeys.系統名).Left, _currentY, _colsA(AColKeys.電気ヒータ).Right, _currentY)
            End With
        End Sub

    End Class
End Namespace
