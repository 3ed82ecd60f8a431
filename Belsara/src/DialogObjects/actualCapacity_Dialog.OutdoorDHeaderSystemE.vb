' Fills the actual-capacity dialog's C1FlexGrids. SetDtype_OutdoorUnit lays out one outdoor unit
' as a two-line block in the results grid, with a cooling line and a heating line. SetEtypeHeader
' rebuilds the header rows of both the system-information grid and the results grid.
' SetEtypeTubingSystem fills the two data rows of the system-information grid for one tubing
' system. All three reuse the class fields _item and _item2 as the current cell range, assigning
' each range before styling, filling and merging it. SetEtypeTubingSystem writes rows 3 and 4
' below the three fixed header rows that SetEtypeHeader lays out, and SetEtypeHeader reports
' completion through _headerInitialized.
Option Strict On

Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects

Namespace DialogObjects

	Partial Friend Class actualCapacity_Dialog
		Inherits DialogBase

#Region "定数"
		''' <summary>D形 実能力の計算結果ヘッダー項目</summary>
		Private Enum DActualCapacityHeaderColumns
			''' <summary>番号｜図番</summary>
			番号_図番 = 0
			''' <summary>室名｜品番</summary>
			室名_品番 = 1
			''' <summary>冷暖房</summary>
			冷暖房
			''' <summary>定格能力</summary>
			定格能力
			''' <summary>空気条件による能力補正：空気条件</summary>
			空気条件による能力補正_空気条件
			''' <summary>空気条件による能力補正：補正係数</summary>
			空気条件による能力補正_補正係数
			''' <summary>空気条件による能力補正：補正能力</summary>
			空気条件による能力補正_補正能力
			''' <summary>配管相当長による能力補正：高低差</summary>
			配管相当長による能力補正_高低差
			''' <summary>配管相当長による能力補正：相当長</summary>
			配管相当長による能力補正_相当長
			''' <summary>配管相当長による能力補正：補正係数</summary>
			配管相当長による能力補正_補正係数
			''' <summary>空気条件による能力補正：着霜・除霜による能力補正による補正値</summary>
			空気条件による能力補正_除霜による補正値
			''' <summary>The header and the data rows name the same column 温度条件 and 配管相当長による能力補正_補正能力.</summary>
			温度条件 = 空気条件による能力補正_除霜による補正値
			配管相当長による能力補正_補正能力 = 空気条件による能力補正_除霜による補正値
			''' <summary>電気ヒーター（kW）</summary>
			電気ヒータ
			''' <summary>実能力(kw)</summary>
			実能力_kW
			''' <summary>実能力(kcal_h)</summary>
			実能力_kcal_h

		End Enum
#End Region

		''' <summary>
		''' DタイプシートNO6のデータセット
		''' </summary>
		''' <param name="calc"></param>
		''' <param name="ts"></param>
		''' <param name="ou"></param>
		Private Sub SetDtype_OutdoorUnit(ByVal calc As CalculationActualCapacity, ByVal ts As TubingSystem, ByVal ou As OutdoorUnit, ByVal row As Integer, ByVal outputResult As Boolean, ByVal ouCount As Integer)
			Dim result As Boolean = calc.OutdoorUnitCalcResults.ContainsKey(ou.Key)
			' Both stay 0 unless Division.SetFlg is set, and only in that case are they read, in
			' the 定格能力 and 補正能力 columns.
			Dim ouHz50Kw As Decimal = 0
			Dim ouHz60Kw As Decimal = 0
			If ou.Master.Division.SetFlg Then
				' Whatever the names suggest, ouHz50Kw receives the cooling rating and ouHz60Kw
				' the heating rating, each taken from the 50 Hz or 60 Hz master value by the
				' document's cycle; a Hz60 document loads Cool60Hz and Hot60Hz.
				ouHz50Kw = If(ts.Document.Properties.Cycle = CycleKeys.Hz50, ou.Master.Cool50Hz, ou.Master.Cool60Hz)
				ouHz60Kw = If(ts.Document.Properties.Cycle = CycleKeys.Hz50, ou.Master.Hot50Hz, ou.Master.Hot60Hz)
			End If

			'データタイプの設定（左詰、センタリング済）
			'DタイプはEタイプと違って結果を一つしか載せないので行数が2行に少なくなる。
			For Each col1 As DActualCapacityHeaderColumns In [Enum].GetValues(GetType(DActualCapacityHeaderColumns))
				' Type and alignment are set on the whole grid column, so repeating this for each
				' unit block reapplies the same format; columns not listed keep their existing
				' settings.
				Select Case col1
					Case DActualCapacityHeaderColumns.冷暖房, DActualCapacityHeaderColumns.空気条件による能力補正_空気条件
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).DataType = GetType(String)
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
					Case DActualCapacityHeaderColumns.空気条件による能力補正_補正係数, DActualCapacityHeaderColumns.配管相当長による能力補正_補正係数, DActualCapacityHeaderColumns.空気条件による能力補正_除霜による補正値
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
					Case DActualCapacityHeaderColumns.番号_図番
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
					Case DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
					Case DActualCapacityHeaderColumns.室名_品番
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).DataType = GetType(String)
						actualCapacityOfIndoorUnitC1FlexGrid.Cols(CInt(col1)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
				End Select

				' The four per-unit values that do not differ by mode get one cell merged across
				' both lines of the block (row to row + 1); every other column is written twice,
				' once per mode.
				Select Case col1
					Case DActualCapacityHeaderColumns.番号_図番, DActualCapacityHeaderColumns.室名_品番, DActualCapacityHeaderColumns.配管相当長による能力補正_高低差, DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
						' _item is a class field shared with the other methods, so it must be
						' reassigned to this two-line range before the style, data and merge steps
						' below use it.
						_item = actualCapacityOfIndoorUnitC1FlexGrid.GetCellRange(row, CInt(col1), row + 1, CInt(col1))
						_item.StyleNew.BackColor = Color.White
						borderColor()

						Select Case col1
							Case DActualCapacityHeaderColumns.番号_図番
								_item.Data = ou.DrawingNumber
							Case DActualCapacityHeaderColumns.室名_品番
								_item.Data = ou.Master.ModelName
							Case DActualCapacityHeaderColumns.配管相当長による能力補正_高低差
								' Elevation and equivalent length come from the system-wide
								' result, and the equivalent length shown is always the cooling
								' entry.
								_item.Data = calc.SystemCalcResult.Elevation.ToString(ConvertFormat("0.0"))
							Case DActualCapacityHeaderColumns.配管相当長による能力補正_相当長
								_item.Data = calc.SystemCalcResult.EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
						End Select

						' With AllowMerging set to Custom, only ranges added to MergedRanges are
						' drawn merged.
						actualCapacityOfIndoorUnitC1FlexGrid.MergedRanges.Add(_item)

					Case Else
						' Each mode's line is row plus the CoolHeatKeys value, so the key values
						' decide which line of the block is cooling and which is heating.
						For row1 As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
							_item = actualCapacityOfIndoorUnitC1FlexGrid.GetCellRange(row + row1, CInt(col1))

							' Cooling lines are tinted light cyan and heating lines light yellow,
							' the same colours SetEtypeTubingSystem uses for its rows 3 and 4.
							If row1 = CoolHeatKeys.冷房 Then
								_item.StyleNew.BackColor = Color.LightCyan
							Else
								_item.StyleNew.BackColor = Color.LightYellow
							End If
							borderColor()

							Select Case col1
								Case DActualCapacityHeaderColumns.冷暖房
									' SetEtypeTubingSystem writes offsets 11 and 12 for the
									' cooling and heating labels; here the offset is derived as 11
									' plus the mode key.
									actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11 + row1)
								Case DActualCapacityHeaderColumns.定格能力
									' SetFlg units use the master ratings picked at the top; other
									' units use RatedCapacity from this unit's entry in
									' OutdoorUnitCalcResult. With "#,##0.0", 12345.67 is shown as
									' 12,345.7.
									If ou.Master.Division.SetFlg Then
										actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = If(row1 = CoolHeatKeys.冷房, ouHz50Kw, ouHz60Kw).ToString(ConvertFormat("#,##0.0"))
									Else
										actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(row1).ToString(ConvertFormat("#,##0.0"))
									End If

								Case DActualCapacityHeaderColumns.空気条件による能力補正_空気条件
									' Built as dry-bulb with one decimal, the degree text, a
									' space, relative humidity with no decimals, then the percent
									' text; 35 and 40 give "35.0", the degree text, " 40" and the
									' percent text.
									Dim conditions As String = (If(row1 = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter)).ToString(ConvertFormat("0.0"))
									conditions = conditions & _root.TextManager.GetText(TextResourceKeys.度) & " "
									conditions += (If(row1 = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter)).ToString(ConvertFormat("0"))
									conditions += _root.TextManager.GetText(TextResourceKeys.Percent)

									actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = conditions

								Case DActualCapacityHeaderColumns.空気条件による能力補正_補正係数
									' The temperature factor comes from the system total rather
									' than this unit. It is written only when outputResult is set
									' and ouCount equals 1, so the cell stays empty for other
									' units.
									If outputResult Then
										If ouCount = 1 Then actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = calc.TotalOutdoorUnitResult.CapaEstimationByTemp(row1).ToString(ConvertFormat("0.00"))
									End If

								Case DActualCapacityHeaderColumns.空気条件による能力補正_補正能力
									If outputResult Then
										If ou.Master.Division.SetFlg Then
											' Corrected capacity is the rating times the system
											' temperature factor divided by 100, shown to two
											' decimals; 28.0 × 95 / 100 gives 26.60. Unlike the
											' factor column, it is written whatever ouCount is.
											actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = ((If(row1 = CoolHeatKeys.冷房, ouHz50Kw, ouHz60Kw) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(row1)) / 100).ToString(ConvertFormat("0.00"))
										Else
											actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = ((calc.OutdoorUnitCalcResult(ou.Key).RatedCapacity(row1) * calc.TotalOutdoorUnitResult.CapaEstimationByTemp(row1)) / 100).ToString(ConvertFormat("0.00"))
										End If
									End If

								Case DActualCapacityHeaderColumns.配管相当長による能力補正_補正係数
									If outputResult Then
										' Follows the same ouCount = 1 rule as the temperature
										' factor, and the length factor is likewise taken from the
										' system total.
										If ouCount = 1 Then actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = calc.TotalOutdoorUnitResult.CapaEstimationByLength(row1).ToString(ConvertFormat("0.00"))
									End If

								Case DActualCapacityHeaderColumns.空気条件による能力補正_除霜による補正値
									If outputResult Then
										' For the two water-heat-source B-type multi groups, the
										' cooling line also gets the cooling frost/defrost value,
										' whatever ouCount is. The heating value below is written
										' for any group, but only when ouCount is 1.
										If ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ Or ts.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ Then
											If row1 = CoolHeatKeys.冷房 Then
												actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00"))
											End If
										End If
										If ouCount = 1 And row1 = CoolHeatKeys.暖房 Then
											actualCapacityOfIndoorUnitC1FlexGrid(row + row1, CInt(col1)) = calc.TotalOutdoorUnitResult.CapaEstimationByFrostDefrost(CoolHeatKeys.暖房).ToString(ConvertFormat("0.00"))
										End If
									End If

								Case DActualCapacityHeaderColumns.電気ヒータ

								Case DActualCapacityHeaderColumns.実能力_kW
									If outputResult Then
										If ou.Master.Division.SetFlg Then
										End If
									End If

								Case DActualCapacityHeaderColumns.実能力_kcal_h
									If outputResult Then
										If ou.Master.Division.SetFlg Then
										End If
									End If
							End Select
						Next
				End Select
			Next
		End Sub


		''' <summary>
		''' EタイプシートNO3の行のヘッダーデータセット
		''' </summary>
		Private Sub SetEtypeHeader()

			' These resource keys are shared by the caption lookups below: one section key plus
			' the Spread and Message offset groups.
			Const ACT_CAPA_RC As TextResourceKeys = TextResourceKeys.実能力計算結果確認
			Const SPREAD_RC As TestResourceOffsetKeys = TestResourceOffsetKeys.Spread
			Const MESSAGE_RC As TestResourceOffsetKeys = TestResourceOffsetKeys.Message

			'グリッドを初期化
			With systemInformationC1FlexGrid
				' ClearFlags.All removes earlier content and styles, so repeated calls rebuild the
				' header from scratch.
				.Clear(C1.Win.C1FlexGrid.ClearFlags.All)

				'列数を設定
				.Cols.Count = 7

				'ヘッダー固定行を設定
				.Rows.Fixed = 3

				'セル結合
				.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
				'グリッドの結合範囲を削除
				.MergedRanges.Clear()

				'タイトルAlign:中央
				.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

				' Each system-information header column becomes one cell merged over fixed rows 0
				' to 2. The loop visits every integer value from 冷暖房 to 相当長.
				For i As ASystemInformationHeaderColumns = ASystemInformationHeaderColumns.冷暖房 To ASystemInformationHeaderColumns.相当長

					'結合するセル領域を選択

					_item = .GetCellRange(0, CInt(i), 2, CInt(i))

					Select Case i
						Case ASystemInformationHeaderColumns.冷暖房
							' The mode column has an empty caption, because its data rows carry
							' the cooling and heating labels.
							_item.Data = ""

							'列幅設定
							.Cols(CInt(i)).Width = 49

						Case ASystemInformationHeaderColumns.室内外能力比
							' Resource text uses "|" as a line-break marker, replaced with vbCrLf
							' so the caption wraps inside the merged header cell.
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 21).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 86

						Case ASystemInformationHeaderColumns.室外温湿度条件
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 34).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 73

						Case ASystemInformationHeaderColumns.相当長
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 24).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 106
					End Select

					.MergedRanges.Add(_item)

				Next
			End With

			'グリッドを初期化

			With actualCapacityOfIndoorUnitC1FlexGrid
				.Clear(C1.Win.C1FlexGrid.ClearFlags.All)

				'列数を設定
				.Cols.Count = 15

				'ヘッダー固定行を設定
				.Rows.Fixed = 4

				'セル結合
				.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
				'グリッドの結合範囲を削除
				.MergedRanges.Clear()

				'タイトルAlign:中央
				.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

				' The results grid has four fixed rows. Plain columns merge rows 0 to 3, while
				' grouped columns merge rows 2 to 3 under a group caption that spans rows 0 to 1.
				For i As EActualCapacityHeaderColumns = EActualCapacityHeaderColumns.番号_図番 To EActualCapacityHeaderColumns.実能力

					'結合するセル領域を選択（単一行の場合縦結合[結合数が3]）
					Select Case i
						Case EActualCapacityHeaderColumns.空気条件による能力補正_空気条件, EActualCapacityHeaderColumns.空気条件による能力補正_補正比, EActualCapacityHeaderColumns.配管相当長による補正_高低差, EActualCapacityHeaderColumns.配管相当長による補正_相当長, EActualCapacityHeaderColumns.配管相当長による補正_補正係数
							_item = .GetCellRange(2, CInt(i), 3, CInt(i))

							If i = EActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Then
								' The air-condition group caption covers this column and the next
								' (i + 1). The other grouped columns compute a three-column span
								' (i + 2), which is registered only for 配管相当長による補正_高低差, covering
								' it and the next two columns by enum position.
								_item2 = .GetCellRange(0, CInt(i), 1, CInt(i + 1))
							Else
								_item2 = .GetCellRange(0, CInt(i), 1, CInt(i + 2))
							End If
						Case EActualCapacityHeaderColumns.補正能力, EActualCapacityHeaderColumns.室内機補正能力, EActualCapacityHeaderColumns.実能力
							_item = .GetCellRange(0, CInt(i), 3, CInt(i))
						Case Else
							_item = .GetCellRange(0, CInt(i), 3, CInt(i))
					End Select

					Select Case i
						Case EActualCapacityHeaderColumns.番号_図番
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 0).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 81

						Case EActualCapacityHeaderColumns.室名_品番
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 1).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 130

						Case EActualCapacityHeaderColumns.冷暖房
							'列幅設定
							.Cols(CInt(i)).Width = 49

						Case EActualCapacityHeaderColumns.定格能力
							' Captions that carry a unit add a second resource line from the
							' Spread group (offsets 80, 81 or 83) after a line break.
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 2).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 81)
							'列幅設定
							.Cols(CInt(i)).Width = 61

						Case EActualCapacityHeaderColumns.室内外接続容量比
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 3).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 80)

							'列幅設定
							.Cols(CInt(i)).Width = 73

						Case EActualCapacityHeaderColumns.空気条件による能力補正_空気条件
							' _item2 receives the group caption and _item the sub-caption; both
							' are added to MergedRanges at the end of this iteration.
							_item2.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 4).Replace("|", vbCrLf)
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 5).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 73

						Case EActualCapacityHeaderColumns.空気条件による能力補正_補正比
							' Here the second resource text is joined without a line break, unlike
							' the other two-part captions.
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 6).Replace("|", vbCrLf) & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 80).Replace("|", vbCrLf)

							'列幅設定
							.Cols(CInt(i)).Width = 53

						Case EActualCapacityHeaderColumns.補正能力
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 7).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 81)
							'列幅設定
							.Cols(CInt(i)).Width = 73

						Case EActualCapacityHeaderColumns.着霜除霜による能力補正値
							' This caption is fixed text rather than a TextManager lookup, so it
							' does not follow the text resources.
							_item.Data = "着霜・除霜による" & vbCrLf & "能力補正値（％）"
							'列幅設定
							.Cols(CInt(i)).Width = 79

						Case EActualCapacityHeaderColumns.室内機補正能力
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 13).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 81)

							'列幅設定
							.Cols(CInt(i)).Width = 61

						Case EActualCapacityHeaderColumns.実能力
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 14).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 81)

							'列幅設定
							.Cols(CInt(i)).Width = 61

						Case EActualCapacityHeaderColumns.配管相当長による補正_高低差
							_item2.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 8).Replace("|", vbCrLf)
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 9).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 83)
							'列幅設定
							.Cols(CInt(i)).Width = 55

						Case EActualCapacityHeaderColumns.配管相当長による補正_相当長
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 10).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 83)
							'列幅設定
							.Cols(CInt(i)).Width = 46

						Case EActualCapacityHeaderColumns.配管相当長による補正_補正係数
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 11).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 80)

							'列幅設定
							.Cols(CInt(i)).Width = 65

						Case EActualCapacityHeaderColumns.室内機配分比率
							_item.Data = _root.TextManager.GetText(ACT_CAPA_RC, MESSAGE_RC, 12).Replace("|", vbCrLf) & vbCrLf & _root.TextManager.GetText(ACT_CAPA_RC, SPREAD_RC, 80)

							'列幅設定
							.Cols(CInt(i)).Width = 61

					End Select

					' Only the two group-leading columns register _item2. For the other
					' sub-columns _item2 is computed but not added, so each group caption is
					' merged once.
					If i = EActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or i = EActualCapacityHeaderColumns.配管相当長による補正_高低差 Then
						.MergedRanges.Add(_item)
						.MergedRanges.Add(_item2)
					Else
						.MergedRanges.Add(_item)
					End If

				Next

			End With

			' The flag is set only after both grids are rebuilt.
			_headerInitialized = True

		End Sub

		''' <summary>
		''' EタイプシートNO3の行の最初データセット
		''' </summary>
		''' <param name="ts"></param><remarks>システム回数と温湿度を表示</remarks>
		Private Sub SetEtypeTubingSystem(ByVal ts As TubingSystem)

			'グリッドを初期化


			With systemInformationC1FlexGrid

				'行数を設定
				.Cols.Count = 4
				' Rows 0 to 2 are the fixed header from SetEtypeHeader, and rows 3 and 4 hold the
				' cooling and heating data. Cols.Count = 4 keeps columns 0 to 3 of the seven the
				' header set up.
				.Rows.Count = 5
				'ヘッダー固定行を設定
				.Rows.Fixed = 3

				'セル結合
				.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

				' The combo box's selected index is stored in _systemCount before any cell is
				' filled, including when ts is Nothing.
				_systemCount = systemComboBox.SelectedIndex

				If ts Is Nothing Then

					'システムがCUかつ2システム以降
					For row As ESystemInformationHeaderColumns = ESystemInformationHeaderColumns.冷暖房 To ESystemInformationHeaderColumns.相当長

						Select Case row
							Case ESystemInformationHeaderColumns.室内外能力比, ESystemInformationHeaderColumns.相当長
								' The ratio and equivalent length are single values, so their
								' cells merge rows 3 and 4 and are blanked on white. The other
								' columns keep separate cyan and yellow rows.
								_item = .GetCellRange(3, CInt(row), 4, CInt(row))

								_item.Data = ""
								_item.StyleNew.BackColor = Color.White
								borderColor()

							Case Else
								_item = .GetCellRange(3, CInt(row))
								_item.StyleNew.BackColor = Color.LightCyan
								borderColor()
								_item.Data = ""

								_item2 = .GetCellRange(4, CInt(row))
								_item2.StyleNew.BackColor = Color.LightYellow
								' The heating cell's light gray border is set directly on _item2
								' rather than through borderColor.
								_item2.StyleNew.Border.Color = Color.LightGray
								_item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Both
								_item2.Data = ""
						End Select

					Next


				Else

					'CU、TUまたは新規追加の1システム目
					For y As ESystemInformationHeaderColumns = ESystemInformationHeaderColumns.冷暖房 To ESystemInformationHeaderColumns.相当長

						Select Case y
							Case ESystemInformationHeaderColumns.室内外能力比, ESystemInformationHeaderColumns.相当長

								_item = .GetCellRange(3, CInt(y), 4, CInt(y))
								_item.StyleNew.BackColor = Color.White
								borderColor()
								If y = ESystemInformationHeaderColumns.室内外能力比 Then
									' The ratio column is right-aligned, while the
									' equivalent-length column holds formatted text and is typed
									' String and centred.
									.Cols(CInt(y)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightTop
								Else
									.Cols(CInt(y)).DataType = GetType(String)
									.Cols(CInt(y)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
								End If
							Case Else
								.Cols(CInt(y)).DataType = GetType(String)
								.Cols(CInt(y)).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

								_item = .GetCellRange(3, CInt(y))
								_item.StyleNew.BackColor = Color.LightCyan
								borderColor()

								_item2 = .GetCellRange(4, CInt(y))
								_item2.StyleNew.BackColor = Color.LightYellow

								_item2.StyleNew.Border.Color = Color.LightGray
								_item2.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Both

						End Select

						Select Case y

							Case ESystemInformationHeaderColumns.冷暖房
								' The mode column shows the cooling label (Spread offset 11) on
								' row 3 and the heating label (offset 12) on row 4.
								_item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)

								_item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)

							Case ESystemInformationHeaderColumns.室内外能力比
								' Only the cooling ratio is shown, in the merged two-row cell,
								' read through the TubingSystem default indexer with the cooling
								' key.
								_item.Data = ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00"))

							Case ESystemInformationHeaderColumns.室外温湿度条件
								Dim condition As String
								' Each mode builds the same dry-bulb and humidity string as the D
								' layout, with cooling going into row 3 (_item) and heating into
								' row 4 (_item2).
								For row As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

									condition = (If(row = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter)).ToString(ConvertFormat("0.0"))
									condition = condition & _root.TextManager.GetText(TextResourceKeys.度) & " "
									condition += (If(row = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter)).ToString(ConvertFormat("0"))
									condition += _root.TextManager.GetText(TextResourceKeys.Percent)

									If row = CoolHeatKeys.冷房 Then
										_item.Data = condition
									Else
										_item2.Data = condition
									End If
								Next
							Case ESystemInformationHeaderColumns.相当長
								' The cell shows formatted text 70314, with the measure
								' coefficient at one decimal as its only argument.
								_item.Data = _root.TextManager.GetFormattedText(70314, New String() {ts.MeasureCoefficient.ToString(ConvertFormat("0.0"))})

						End Select

						' Single-value columns register their two-row range, and the others
						' register both one-cell ranges.
						If y = ESystemInformationHeaderColumns.室内外能力比 Or y = ESystemInformationHeaderColumns.相当長 Then
							.MergedRanges.Add(_item)
						Else
							.MergedRanges.Add(_item)
							.MergedRanges.Add(_item2)
						End If

					Next

				End If

			End With

		End Sub

	End Class

End Namespace
