' Draws two parts of a printed capacity calculation table onto a GDI+ page: the body row for one
' outdoor unit in the `_colsD` column layout, and the page title plus column header block of a
' table laid out on `_colsE`. The header method places the title and page text, starts the table
' at `_currentY` and records that top in `_currentTableTopLine` before framing the header. The row
' method reads `_currentY` as the top of its band and advances it by two text lines after drawing.
' Both methods reuse the shared `_textSize` field for the latest string measurement. Both walk
' their column enums numerically, so column order and column spans follow the enum values.
Imports System.Drawing
Imports System.Drawing.Printing
Imports Talvato
Imports Belsara.DocumentObjects

Namespace PrintObjects
	Partial Friend Class PrintCalculationTable
		Inherits PrintDocumentBase

		' ƒ‰ƒxƒ‹ - ƒy[ƒWŽèŒŽ•¶Žš—ñ

		' ‰ïŽìƒJƒ‰ƒ€(–¼Ì/”“ú)‚ði”[‚·‚éƒXƒLƒ‹ƒXƒg <ƒGƒŠƒAƒL[(ƒ\[ƒg—p)ƒJƒ‰ƒ€, ‰ïŽìƒJƒ‰ƒ€î•ñƒIƒuƒWƒFƒNƒg>

		Private Sub SetOutdoorUnit_能力計算DLL(ByVal e As PrintPageEventArgs, ByVal calc As CalculationActualCapacity, ByVal ts As TubingSystem, ByVal ou As OutdoorUnit, ByVal resultOutput As Boolean, ByVal setModelFlg As Boolean)
			' Draws one outdoor unit as two text lines in the current band, with cooling values on
			' the upper line and heating values on the lower line. It then rules the band and
			' moves `_currentY` down. `setModelFlg` and `resultOutput` decide which condition
			' columns print, and `IsCancelActualCapacity` on the tubing system blanks the
			' calculated columns.
			Dim coolCapacity, heatCapacity As Decimal
			Dim printText As String = ""
			Dim align As TextAlignKeys = TextAlignKeys.Center

			coolCapacity = 0D
			heatCapacity = 0D
			' The catalog capacities stay zero unless SetFlg is set. A capacity without a unit
			' result then comes from the total result.
			If ou.Master.Division.SetFlg Then
				' A `Cycle` of `Hz50` selects the 50 Hz catalog figures. Any other cycle selects
				' the 60 Hz figures.
				coolCapacity = If(ts.Document.Properties.Cycle = CycleKeys.Hz50, ou.Master.Cool50Hz, ou.Master.Cool60Hz)
				heatCapacity = If(ts.Document.Properties.Cycle = CycleKeys.Hz50, ou.Master.Hot50Hz, ou.Master.Hot60Hz)
			End If

			Dim hasResult As Boolean
			Dim col As DColKeys
			Dim correctedFormat As String
			Dim ratedFormat As String
			Dim coolHeat As CoolHeatKeys

			With e.Graphics
				' Evaluated once per unit so that the per-unit result lookups below are made only
				' when the unit's key is present.
				hasResult = calc.OutdoorUnitCalcResults.ContainsKey(ou.Key)
				' The outer loop walks column enum values from `番号_図番` up to value 15, and the
				' inner loop takes cooling before heating. This relies on `冷房` preceding `暖房` with
				' consecutive values. A column value without a `Case` keeps empty text and draws
				' nothing.
				For col = DColKeys.番号_図番 To CType(15, DColKeys)
					For coolHeat = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
						' Reset for every cell because each `Case` sets only what it needs, so the
						' text or alignment of the previous cell would otherwise carry over.
						align = TextAlignKeys.Center
						printText = ""
						ratedFormat = ""
						correctedFormat = ""
						ratedFormat = "0.0"
						correctedFormat = "0.00"

						Select Case col
							Case DColKeys.番号_図番
								' The drawing number and, below, the model name print only on the
								' heating line, once per unit.
								If coolHeat <> CoolHeatKeys.冷房 Then
									printText = ou.DrawingNumber
									align = TextAlignKeys.Left
								End If
							Case DColKeys.品番_室名
								If coolHeat = CoolHeatKeys.暖房 Then
									printText = ou.Master.ModelName
									align = TextAlignKeys.Left
								End If
							Case DColKeys.冷暖房
								printText = _root.TextManager.GetText(If(coolHeat = CoolHeatKeys.冷房, TextResourceKeys.冷房, TextResourceKeys.暖房))
							Case DColKeys.定格能力
								' The rated capacity comes from the per-unit result first, then
								' from the catalog value when `SetFlg` is set, and otherwise from
								' the system total.
								If hasResult Then
									printText = calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(coolHeat).ToString(ConvertFormat(ratedFormat))
								ElseIf ou.Master.Division.SetFlg Then
									printText = If(coolHeat = CoolHeatKeys.冷房, coolCapacity, heatCapacity).ToString(ConvertFormat(ratedFormat))
								Else
									printText = calc.TotalOutdoorUnitResult.RatedCapacity(coolHeat).ToString(ConvertFormat(ratedFormat))
								End If
								align = TextAlignKeys.Right
							Case DColKeys.空気条件_温度
								' VB applies `Not`, then `And`, then `Or`, so this reads (Not
								' `setModelFlg`) Or (`setModelFlg` And `resultOutput`). It is
								' false only when `setModelFlg` is set and `resultOutput` is not.
								If Not setModelFlg Or setModelFlg And resultOutput Then
									printText = If(coolHeat = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
									printText = printText & _root.TextManager.GetText(TextResourceKeys.度) & " "
								End If
							Case DColKeys.空気条件_湿度
								If Not setModelFlg Or setModelFlg And resultOutput Then
									printText = If(coolHeat = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter).ToString(ConvertFormat("0"))
									printText &= _root.TextManager.GetText(TextResourceKeys.Percent)
								End If
							Case DColKeys.空気条件_補正係数
								' This column appears only with `resultOutput`, unlike its
								' neighbours, which also appear whenever `setModelFlg` is off.
								If resultOutput Then
									printText = calc.TotalOutdoorUnitResult.CapaEstimationByTemp(coolHeat).ToString(ConvertFormat("0.00"))
								End If
							Case DColKeys.補正能力
								If Not setModelFlg Or setModelFlg And resultOutput Then
									If hasResult Then
										' The corrected capacity is the rated capacity times the
										' temperature coefficient divided by 100, so the
										' coefficient is a percentage. For example, 28.0 and 95
										' give 26.6 before formatting with `correctedFormat`.
										printText = (calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(coolHeat) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(coolHeat) / 100D).ToString(ConvertFormat(correctedFormat))
									ElseIf ou.Master.Division.SetFlg Then
										printText = (If(coolHeat = CoolHeatKeys.冷房, coolCapacity, heatCapacity) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(coolHeat) / 100D).ToString(ConvertFormat(correctedFormat))
									Else
										printText = (calc.TotalOutdoorUnitResult.RatedCapacity(coolHeat) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(coolHeat) / 100D).ToString(ConvertFormat(correctedFormat))
									End If
									align = TextAlignKeys.Right
								End If
							Case DColKeys.配管相当長_高低差
								If Not setModelFlg Or setModelFlg And resultOutput Then
									' The elevation and the equivalent length are system-wide
									' values printed once, on the cooling line. The equivalent
									' length is always the cooling one.
									If coolHeat = CoolHeatKeys.冷房 Then
										printText = calc.SystemCalcResult.Elevation.ToString(ConvertFormat("0.0"))
									End If
								End If
							Case DColKeys.配管相当長_相当長
								If Not setModelFlg Or setModelFlg And resultOutput Then
									If coolHeat = CoolHeatKeys.冷房 Then
										printText = calc.SystemCalcResult.EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
									End If
								End If
							Case DColKeys.配管相当長_補正係数
								If Not setModelFlg Or setModelFlg And resultOutput Then
									printText = calc.TotalOutdoorUnitResult.CapaEstimationByLength(coolHeat).ToString(ConvertFormat("0.00"))
								End If
							Case DColKeys.着霜除霜_補正係数
								If Not setModelFlg Or setModelFlg And resultOutput Then
									' The frost/defrost coefficient appears only on the heating
									' line.
									If coolHeat = CoolHeatKeys.暖房 Then
										printText = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(coolHeat).ToString(ConvertFormat("0.00"))
									End If
								End If
							' `電気ヒータ` and both `実能力` columns receive no text here, so their
							' alignment has no visible effect and nothing is drawn in them.
							Case DColKeys.電気ヒータ
							Case DColKeys.実能力_kW
								align = TextAlignKeys.Right
							Case DColKeys.実能力_kcal_h
								If Not setModelFlg Or setModelFlg And resultOutput Then
									align = TextAlignKeys.Right
								End If
						End Select

						' Applied after the `Select` so it overrides the chosen text. Identity and
						' condition columns (number, model, cooling/heating label, temperature,
						' humidity) still print.
						If ts.IsCancelActualCapacity Then
							Select Case col
								Case DColKeys.定格能力, DColKeys.空気条件_補正係数, DColKeys.補正能力, DColKeys.配管相当長_高低差, DColKeys.配管相当長_相当長, DColKeys.配管相当長_補正係数, DColKeys.着霜除霜_補正係数, DColKeys.電気ヒータ, DColKeys.実能力_kW, DColKeys.実能力_kcal_h
									printText = ""
							End Select
						End If

						' Empty text is skipped entirely, with no measurement and no drawing.
						If printText.Length > 0 Then
							_textSize = .MeasureString(printText, _normalFont)
							Select Case align
								Case TextAlignKeys.Left
									If coolHeat = CoolHeatKeys.冷房 Then
										' Left-aligned text is inset half a font width from the
										' column edge. The heating line sits one font height plus
										' one extra top space below the cooling line, which leaves
										' room for the divider drawn after the loops.
										.DrawString(printText, _normalFont, Brushes.Black, _colsD(col).Left + _normalFontWidth / 2.0F, _currentY + _normalFontTopSpace)
									Else
										.DrawString(printText, _normalFont, Brushes.Black, _colsD(col).Left + _normalFontWidth / 2.0F, _currentY + _normalFontHeight + _normalFontTopSpace * 2.0F)
									End If
								Case TextAlignKeys.Center
									If coolHeat = CoolHeatKeys.冷房 Then
										.DrawString(printText, _normalFont, Brushes.Black, _colsD(col).Center - _textSize.Width / 2.0F, _currentY + _normalFontTopSpace)
									Else
										.DrawString(printText, _normalFont, Brushes.Black, _colsD(col).Center - _textSize.Width / 2.0F, _currentY + _normalFontHeight + _normalFontTopSpace * 2.0F)
									End If
								Case TextAlignKeys.Right
									If coolHeat = CoolHeatKeys.冷房 Then
										' Right-aligned text ends half a font width before the
										' column's right edge. For example, Right 300, text width
										' 40 and font width 10 give x = 255.
										.DrawString(printText, _normalFont, Brushes.Black, _colsD(col).Right - _textSize.Width - _normalFontWidth / 2.0F, _currentY + _normalFontTopSpace)
									Else
										.DrawString(printText, _normalFont, Brushes.Black, _colsD(col).Right - _textSize.Width - _normalFontWidth / 2.0F, _currentY + _normalFontHeight + _normalFontTopSpace * 2.0F)
									End If
							End Select
						End If
					Next
				Next

				' The dividers run between the two lines at `_currentY` + font height + top space.
				' They cover only the `冷暖房`–`補正能力` span and the `配管相当長_補正係数`–`実能力_kcal_h` span, so
				' columns outside those spans stay undivided.
				.DrawLine(_linePen, _colsD(DColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsD(DColKeys.補正能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
				.DrawLine(_linePen, _colsD(DColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsD(DColKeys.実能力_kcal_h).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
				' Advances by two lines and two top spaces. The full-width line drawn at the new
				' position closes the unit's row.
				_currentY += _normalFontHeight * 2.0F + _normalFontTopSpace * 2.0F
				.DrawLine(_linePen, _colsD(DColKeys.番号_図番).Left, _currentY, _colsD(DColKeys.実能力_kcal_h).Right, _currentY)
			End With
		End Sub

		''' <summary>
		''' Draws the page title, the subject and page-number text, and the two-tier column headers
		''' of the `_colsE` table, then frames the header. It leaves `_currentY` at the first body
		''' row and records the table top for later framing. Each column's caption lines are
		''' collected into a reused list and placed according to a layout code chosen per column.
		''' </summary>
		Private Sub SetActualCapacityOfIndoorAndOutdoorUnitsTitle_E(ByVal e As PrintPageEventArgs)
			Dim printText As String = ""
			Dim titleHeight As Single
			Dim lines As ArrayList
			Dim layoutType As Integer
			Dim col As EColKeys
			Dim lineY As Single
			Dim lineCount As Integer
			Dim lineSpace As Single
			Dim index As Integer
			Dim lineIndex As Integer
			Dim centerOffset As Single
			Dim spanIndex As Integer
			Dim subIndex As Integer
			Dim subText As String

			With e.Graphics
				' The title is centred horizontally at the top of the draw area.
				printText = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 1)
				_textSize = .MeasureString(printText, _titleFont)
				.DrawString(printText, _titleFont, Brushes.Black, _drawArea.Left + _drawArea.Width * 0.5F - _textSize.Width * 0.5F, _drawArea.Top)

				' Formats the subject name and the page header joined with the page number, then
				' right-aligns the result. Its y puts its bottom on the bottom of the title line.
				printText = _root.TextManager.GetFormattedText(51239, New String() {_root.ActiveDocument.Properties.SubjectName, _pageHeader & _pageNumber.ToString()})
				_textSize = .MeasureString(printText, _normalFont)
				.DrawString(printText, _normalFont, Brushes.Black, _drawArea.Right - _textSize.Width, _drawArea.Top + _titleFont.Height - _normalFontHeight)

				' `_currentTableTopLine` is the top of the header rectangle drawn at the end of
				' this method.
				_currentY = _drawArea.Top + _titleFont.Height + _normalFontTopSpace
				_currentTableTopLine = _currentY

				lines = New ArrayList()
				layoutType = 1
				titleHeight = _normalFontHeight * 4.0F + _normalFontTopSpace

				' Both `layoutType` and the shared `lines` list are reset per column, so one
				' column's captions never carry into the next.
				For col = EColKeys.系統名 To CType(15, EColKeys)
					layoutType = 1
					lines.Clear()

					Select Case col
						Case EColKeys.系統名
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 2))
							' Layout codes: 1 starts near the band top, 4 starts one line lower,
							' and 5 starts 0.8 line down. Codes 2 and 3 centre the first two lines
							' across that many columns and put the remaining lines under the
							' column itself.
							layoutType = 4
						Case EColKeys.番号_図番
							printText = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 3)
							If printText.Length > 0 Then
								lines.Add(printText)
							End If
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 4))
							layoutType = 4
						Case EColKeys.室名_品番
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_新, TestResourceOffsetKeys.Base, 9))
							layoutType = 4
						Case EColKeys.定格能力
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 6))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 7))
							layoutType = 5
						Case EColKeys.室内外接続容量比
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 8))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 9))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 10))
						Case EColKeys.空気条件_温湿度
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 11))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 12))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 13))
							' With code 2, the first two lines centre across this column and the
							' next one, and the third line sits under this column alone.
							layoutType = 2
						Case EColKeys.空気条件_補正係数
							' The empty first two entries make this column contribute only a lower
							' caption, beneath the span opened by `空気条件_温湿度`.
							lines.Add("")
							lines.Add("")
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 14))
							layoutType = 2
						Case EColKeys.補正能力_kW
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 15))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 16))
							layoutType = 5
						Case EColKeys.着霜除霜_補正係数
							' These captions are literal strings rather than `TextManager`
							' resources.
							lines.Add("着霜・除霜")
							lines.Add("による")
							lines.Add("補正係数")
							layoutType = 5
						Case EColKeys.配管相当長_高低差
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 17))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 18))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 19))
							' With code 3, the upper caption spans this column and the next two,
							' which must follow it in enum order.
							layoutType = 3
						Case EColKeys.配管相当長_相当長
							lines.Add("")
							lines.Add("")
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 20))
							layoutType = 3
						Case EColKeys.配管相当長_補正係数
							lines.Add("")
							lines.Add("")
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 21))
							layoutType = 3
						Case EColKeys.室内機配分比率
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 22))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 23))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 24))
						Case EColKeys.室内機補正能力
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 25))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 26))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 27))
						Case EColKeys.実能力_kW
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 28))
							lines.Add(_root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 29))
							layoutType = 5
					End Select

					If layoutType = 1 Then
						' Layout 1 stacks the lines one font height apart, centred in the column.
						Dim topY As Single = _currentY + _normalFontTopSpace * 1.5F
						For Each lineText As String In lines
							_textSize = .MeasureString(lineText, _normalFont)
							.DrawString(lineText, _normalFont, Brushes.Black, _colsE(col).Center - _textSize.Width / 2.0F, topY)
							topY += _normalFontHeight
						Next
					ElseIf layoutType = 4 Then
						Dim middleY As Single = _currentY + _normalFontHeight + _normalFontTopSpace * 1.5F
						For Each lineText As String In lines
							_textSize = .MeasureString(lineText, _normalFont)
							.DrawString(lineText, _normalFont, Brushes.Black, _colsE(col).Center - _textSize.Width / 2.0F, middleY)
							middleY += _normalFontHeight
						Next
					ElseIf layoutType = 5 Then
						Dim upperY As Single = _currentY + _normalFontHeight * 0.8F
						For Each lineText As String In lines
							_textSize = .MeasureString(lineText, _normalFont)
							.DrawString(lineText, _normalFont, Brushes.Black, _colsE(col).Center - _textSize.Width / 2.0F, upperY)
							upperY += _normalFontHeight
						Next
					Else
						lineY = _currentY + _normalFontTopSpace
						lineSpace = _normalFontHeight + _normalFontTopSpace
						lineCount = 0
						' Counts the non-empty entries among the first two. Spanning columns
						' therefore need at least two entries, and every such `Case` adds three.
						For index = 0 To 1
							If lines(index).ToString().Length > 0 Then
								lineCount += 1
							End If
						Next
						' Centres the upper captions vertically. Two lines start at `_currentY` +
						' top space, and one line starts half a line lower; for example, font
						' height 12 and top space 2 give `_currentY` + 8.
						lineY = _currentY + _normalFontHeight + _normalFontTopSpace - _normalFontHeight * lineCount / 2.0F
						For lineIndex = 0 To lineCount - 1
							If lines(lineIndex).ToString().Length > 0 Then
								centerOffset = 0.0F
								' Summing half of each spanned width yields half the span's total
								' width, so `Left` + offset is the span centre. For example,
								' widths 40 and 60 give 50, the centre of a 100-wide span.
								For spanIndex = 0 To layoutType - 1
									centerOffset += _colsE(CType(col + spanIndex, EColKeys)).Width / 2.0F
								Next
								_textSize = .MeasureString(lines(lineIndex).ToString(), _normalFont)
								.DrawString(lines(lineIndex).ToString(), _normalFont, Brushes.Black, _colsE(col).Left + centerOffset - _textSize.Width / 2.0F, lineY)
								lineY += _normalFontHeight
							End If
						Next
						' The lower captions start one top space below the divider, which is drawn
						' at 2 font heights + 1.5 top spaces.
						lineY = _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 2.5F
						For subIndex = 2 To lines.Count - 1
							subText = lines(subIndex).ToString()
							_textSize = .MeasureString(subText, _normalFont)
							.DrawString(subText, _normalFont, Brushes.Black, _colsE(col).Center - _textSize.Width / 2.0F, lineY)
							lineY += _normalFontHeight
						Next
					End If
				Next

				' The two dividers split the spanned captions from their per-column captions and
				' are drawn only under the two spanning groups.
				.DrawLine(_linePen, _colsE(EColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 1.5F, _colsE(EColKeys.空気条件_補正係数).Right, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 1.5F)
				.DrawLine(_linePen, _colsE(EColKeys.配管相当長_高低差).Left, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 1.5F, _colsE(EColKeys.配管相当長_補正係数).Right, _currentY + _normalFontHeight * 2.0F + _normalFontTopSpace * 1.5F)
				' The net advance is 3 font heights + 3 top spaces; for example, 12 and 2 give 42.
				_currentY += titleHeight - _normalFontHeight + _normalFontTopSpace * 2.0F
				' The rectangle spans the full draw-area width from the recorded table top to the
				' new `_currentY`, framing the header block.
				.DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine, _drawArea.Width, _currentY - _currentTableTopLine)
			End With
		End Sub
	End Class

End Namespace
