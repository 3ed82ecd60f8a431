' Draws two parts of a printed capacity calculation table onto the page in a PrintPageEventArgs: a
' block of note lines under the C-layout table, and the page title plus the four-row column header
' of the DLL table. Both methods share the vertical cursor _currentY and move it down past what
' they draw, so whatever is printed next starts below them. The header method resets _currentY
' from _drawArea and records _currentTableTopLine, so it begins a page, while SetNotes_C draws
' wherever the cursor already stands. All text comes from _root.TextManager by resource key and
' offset, and x positions come from the column geometry in _colsC and _colsD.
Imports Belsara.CalculationObjects
Imports Belsara.DocumentObjects
Imports System.Drawing.Printing

Namespace PrintObjects

    Partial Friend Class PrintCalculationTable
        Inherits PrintDocumentBase

        '配管系統インデックス
        '室仕様リスト作成関連列情報

        '能力計算書列情報

        Private Sub SetNotes_C(ByVal e As PrintPageEventArgs)

            Dim str As String = ""

            Dim g As Graphics = e.Graphics
            Dim i As Integer
            Dim maxWidth As Single
            Dim currentKey As Integer
            Dim size As SizeF

            ' Adds one top gap before the notes, then measures the five note texts (offsets 34 to
            ' 38) to find the widest. The block is then placed so that its longest line ends at
            ' the right edge of the 実能力_kW column in _colsC.
            _currentY += _normalFontTopSpace
            maxWidth = 0

            For i = 0 To 4
                str = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 34 + i)
                _textSize = g.MeasureString(str, _normalFont)
                If _textSize.Width > maxWidth Then maxWidth = _textSize.Width
            Next

            ' The label at offset 40 sits on the first note's row, just left of the block. For
            ' example, with the column's right edge at 500, maxWidth 100 and a label width of 40,
            ' the label starts at x=360 and every note starts at x=400.
            str = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 40)
            size = g.MeasureString(str, _normalFont)
            g.DrawString(str, _normalFont, Brushes.Black, _colsC(CColKeys.実能力_kW).Right - maxWidth - size.Width, _currentY)

            ' Every note starts at the same left x (Right - maxWidth), so the lines are
            ' left-aligned with each other. Each line moves _currentY down one font height,
            ' leaving the cursor just below the last note.
            For currentKey = 0 To 4

                str = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 34 + currentKey)
                _textSize = g.MeasureString(str, _normalFont)
                g.DrawString(str, _normalFont, Brushes.Black, _colsC(CColKeys.実能力_kW).Right - maxWidth, _currentY)
                _currentY += _normalFontHeight

            Next

            ' Only clears the local reference; the Graphics object still belongs to the print
            ' event.
            g = Nothing

        End Sub

        Private Sub SetActualCapacityOfIndoorAndOutdoorUnitsTitle_能力計算DLL(ByVal e As PrintPageEventArgs)

            Dim title As String = ""
            Dim subTitle_L1 As String = ""
            Dim subTitle_L2 As String = ""
            Dim strMain As String = ""
            Dim strUnit As String = ""
            Dim currentKey As DColKeys
            Dim g As Graphics = e.Graphics

            title = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 1)
            _textSize = g.MeasureString(title, _titleFont)
            ' Centres the title horizontally in _drawArea at its top edge.
            g.DrawString(title, _titleFont, Brushes.Black, _drawArea.Left + _drawArea.Width * 0.5F - _textSize.Width * 0.5F, _drawArea.Top)

            ' Builds the subject name and page label text and right-aligns it. Its y offset (title
            ' font height minus normal font height) puts its bottom level with the bottom of the
            ' title line.
            title = _root.TextManager.GetFormattedText(51352, _root.ActiveDocument.Properties.SubjectName, _pageHeader & _pageNumber.ToString)
            _textSize = g.MeasureString(title, _normalFont)
            g.DrawString(title, _normalFont, Brushes.Black, _drawArea.Right - _textSize.Width, _drawArea.Top + _titleFont.Height - _normalFontHeight)

            ' The header starts one gap below the title. _currentTableTopLine keeps this y for the
            ' full-height column dividers and the outer rectangle drawn at the end.
            _currentY = _drawArea.Top + _titleFont.Height + _normalFontTopSpace
            _currentTableTopLine = _currentY

            Dim skipTitle As Boolean = False
            ' Looks through the indoor units of the system at _systemIndex and sets skipTitle at
            ' the first unit whose Master has any positive CoolMax, CoolMax2, HotMax or HotMax2.
            ' Units with no Master are passed over.
            With _document.TubingSystems.ItemAt(_systemIndex)
                For Each iu As IndoorUnit In .IndoorUnits()
                    If iu.Master IsNot Nothing Then
                        If iu.Master.CoolMax > 0 Or iu.Master.CoolMax2 > 0 Or iu.Master.HotMax > 0 Or iu.Master.HotMax2 > 0 Then
                            skipTitle = True
                            Exit For
                        End If
                    End If
                Next
            End With

            ' Walks each DColKeys value from 系統名 up to the value 15. The four strings are cleared
            ' on every pass so that a column only shows the texts its own Case assigns.
            For currentKey = DColKeys.系統名 To CType(15, DColKeys)

                strUnit = ""
                strMain = ""
                subTitle_L1 = ""
                subTitle_L2 = ""

                Select Case currentKey
                    Case DColKeys.系統名
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 3)

                    Case DColKeys.番号_図番
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 4)
                        subTitle_L2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 5)

                    Case DColKeys.品番_室名
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 8)

                    Case DColKeys.定格能力
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 9)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 11)

                    Case DColKeys.空気条件_温度
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 12)
                        subTitle_L2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 13)
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 14)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 15)

                    Case DColKeys.空気条件_湿度
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 17)

                    Case DColKeys.空気条件_補正係数
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 16)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 17)

                    Case DColKeys.補正能力
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 18)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 19)

                    Case DColKeys.配管相当長_高低差
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 20)
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 21)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 22)

                    Case DColKeys.配管相当長_相当長
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 23)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 24)

                    Case DColKeys.配管相当長_補正係数
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 25)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 26)

                    Case DColKeys.着霜除霜_補正係数
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 27)
                        subTitle_L2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 28)
                        strMain = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 29)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 30)

                    Case DColKeys.電気ヒータ
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 31)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 32)

                    Case DColKeys.実能力_kW
                        subTitle_L1 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 33)
                        subTitle_L2 = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 34)
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 35)

                    Case DColKeys.実能力_kcal_h
                        strUnit = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_DLL, TestResourceOffsetKeys.Base, 36)

                End Select

                ' This measurement of subTitle_L1 is what the first DrawString in each Case below
                ' uses for centring, so it must come before that Select.
                _textSize = g.MeasureString(subTitle_L1, _normalFont)

                ' The header has four rows, each _normalFontHeight + _normalFontTopSpace tall.
                ' Some titles sit between rows (the 0.5 and 1.5 multipliers), and group titles are
                ' centred over a span of several columns instead of a single column.
                Select Case currentKey
                    Case DColKeys.系統名, DColKeys.品番_室名
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)

                    Case DColKeys.番号_図番
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace)
                        _textSize = g.MeasureString(subTitle_L2, _normalFont)
                        g.DrawString(subTitle_L2, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2)

                    ' The first line of the air-condition group is centred over the columns from
                    ' 空気条件_温度 to 補正能力, and the second line one row lower. strMain is centred over
                    ' only the temperature and humidity pair in row 2.
                    Case DColKeys.空気条件_温度
                        Dim newX As Single
                        newX = (_colsD(DColKeys.空気条件_温度).Left + _colsD(DColKeys.補正能力).Right) / 2
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, newX - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                        _textSize = g.MeasureString(subTitle_L2, _normalFont)
                        g.DrawString(subTitle_L2, _normalFont, Brushes.Black, newX - _textSize.Width / 2, _currentY + _textSize.Height + _normalFontTopSpace * 2)
                        newX = (_colsD(DColKeys.空気条件_温度).Left + _colsD(DColKeys.空気条件_湿度).Right) / 2
                        _textSize = g.MeasureString(strMain, _normalFont)
                        g.DrawString(strMain, _normalFont, Brushes.Black, newX - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace) * 2 + _normalFontTopSpace)
                        ' strMain is cleared because it has already been drawn over the column
                        ' pair. Without this, the per-column strMain code below would draw it a
                        ' second time, centred on the temperature column alone.
                        strMain = ""

                    Case DColKeys.配管相当長_高低差
                        Dim newX As Single
                        ' The piping group title is centred over the columns from 配管相当長_高低差 to
                        ' 配管相当長_補正係数, half a row down. It reuses the subTitle_L1 width measured
                        ' above.
                        newX = (_colsD(DColKeys.配管相当長_高低差).Left + _colsD(DColKeys.配管相当長_補正係数).Right) / 2
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, newX - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace) * 0.5F + _normalFontTopSpace)

                    Case DColKeys.着霜除霜_補正係数
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                        _textSize = g.MeasureString(subTitle_L2, _normalFont)
                        g.DrawString(subTitle_L2, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + _normalFontHeight * 1.5F + _normalFontTopSpace)

                    Case DColKeys.定格能力, DColKeys.電気ヒータ
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace) + _normalFontTopSpace)

                    ' The actual-capacity title is centred over the kW and kcal/h column pair as
                    ' two lines, placed 0.5 and 1.5 rows down.
                    Case DColKeys.実能力_kW
                        Dim newX As Single
                        newX = (_colsD(DColKeys.実能力_kW).Left + _colsD(DColKeys.実能力_kcal_h).Right) / 2
                        g.DrawString(subTitle_L1, _normalFont, Brushes.Black, newX - _textSize.Width / 2, _currentY + _normalFontHeight / 2 + _normalFontTopSpace)
                        _textSize = g.MeasureString(subTitle_L2, _normalFont)
                        g.DrawString(subTitle_L2, _normalFont, Brushes.Black, newX - _textSize.Width / 2, _currentY + _normalFontHeight * 1.5F + _normalFontTopSpace)
                End Select

                ' strMain goes in row 2 and strUnit in row 3, both centred in the column itself.
                ' For example, with font height 12 and top space 2, strMain is at y+30 and strUnit
                ' at y+44.
                If strMain.Length > 0 Then
                    _textSize = g.MeasureString(strMain, _normalFont)
                    g.DrawString(strMain, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace) * 2 + _normalFontTopSpace)
                End If

                If strUnit.Length > 0 Then
                    _textSize = g.MeasureString(strUnit, _normalFont)
                    g.DrawString(strUnit, _normalFont, Brushes.Black, _colsD(currentKey).Center - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace) * 3 + _normalFontTopSpace)
                End If

                ' Draws each column's left divider down to the header bottom (4 heights + 5 gaps).
                ' Columns under a shared group title start their divider lower so they don't cut
                ' through it: humidity and kcal/h from row 3, and the correction and piping
                ' sub-columns from row 2. All other columns run from _currentTableTopLine.
                Select Case currentKey
                    Case DColKeys.空気条件_湿度, DColKeys.実能力_kcal_h
                        g.DrawLine(_linePen, _colsD(currentKey).Left, _currentY + _normalFontHeight * 3 + _normalFontTopSpace * 3, _colsD(currentKey).Left, _currentY + _normalFontHeight * 4 + _normalFontTopSpace * 4 + _normalFontTopSpace)
                    Case DColKeys.空気条件_補正係数, DColKeys.補正能力, DColKeys.配管相当長_相当長, DColKeys.配管相当長_補正係数
                        g.DrawLine(_linePen, _colsD(currentKey).Left, _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2, _colsD(currentKey).Left, _currentY + _normalFontHeight * 4 + _normalFontTopSpace * 4 + _normalFontTopSpace)
                    Case Else
                        g.DrawLine(_linePen, _colsD(currentKey).Left, _currentTableTopLine, _colsD(currentKey).Left, _currentY + _normalFontHeight * 4 + _normalFontTopSpace * 4 + _normalFontTopSpace)
                End Select
            Next

            ' This line closes off the group titles at the top of row 2, running from the left of
            ' 空気条件_温度 to the right of 配管相当長_補正係数.
            g.DrawLine(_linePen, _colsD(DColKeys.空気条件_温度).Left, _currentY + (_normalFontHeight + _normalFontTopSpace) * 2, _colsD(DColKeys.配管相当長_補正係数).Right, _currentY + (_normalFontHeight + _normalFontTopSpace) * 2)
            ' This line separates the unit row (row 3) from the rows above, running from 定格能力 to
            ' 実能力_kcal_h.
            g.DrawLine(_linePen, _colsD(DColKeys.定格能力).Left, _currentY + (_normalFontHeight + _normalFontTopSpace) * 3, _colsD(DColKeys.実能力_kcal_h).Right, _currentY + (_normalFontHeight + _normalFontTopSpace) * 3)

            ' Moves the cursor past the whole header (4 heights + 5 gaps). With height 12 and gap
            ' 2, that is 58.
            _currentY += _normalFontHeight * 4 + _normalFontTopSpace * 4 + _normalFontTopSpace

            ' The outer frame spans the full draw-area width from the table top to the new cursor,
            ' giving the first column a left edge and the last one a right edge.
            g.DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentY - _currentTableTopLine)

            g = Nothing

        End Sub

    End Class

End Namespace
