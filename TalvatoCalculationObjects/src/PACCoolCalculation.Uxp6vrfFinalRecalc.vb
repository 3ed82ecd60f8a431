' Computes the final cooling operating point for one outdoor-unit group, and recomputes input and
' COP after the capacity ratio changes. CalculationFinal_Uxp6vrf takes values from an earlier pass
' (the _pre* fields), the reference results _resultBase1 and _resultBase2, and the conditions on
' _parent, and writes every step into _result. It first estimates airflow and the condensing and
' evaporating temperature differences. It then corrects the pressures and compression ratio
' through several flowchart routines, derives and corrects the capacity ratio, rescales fan
' airflow and RPM, and finally computes compressor and fan input, input ratio and COP.
' RecalcInputAndCop works only from values already held in _result (CapacityRatio, CompCOP,
' per-unit FanRPM), applies a per-mode cap on the input ratio, and copies the results into
' _inputRatio, _capacityRatio and _COP.
Partial Public Class PACCoolCalculation
	Inherits PACCalculationBase

#Region " Fields "

#End Region

#Region " メソッド "

	''' <summary>
	''' calcSubCapaRaito and calcSubInputRaito act only as caps, and only when the indoor/outdoor
	''' capacity ratio is above 100 and the indoor wet-bulb is below 19. The method overwrites
	''' fields of _result in a fixed order, and later steps read fields written by earlier ones, so
	''' moving a block changes the results.
	''' </summary>
	Private Sub CalculationFinal_Uxp6vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

		' Each Console.WriteLine writes a Japanese label, a tab and the value just computed,
		' giving a step-by-step trace; none of them affects the results.
		Console.WriteLine("----------最終計算開始----------")
		'Ａ――――――――――――――――――――――――――――――――――――
		With _result
			'----------------------------------------------------------------------------
			.AirRatioCapacity = Me.Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
			' The air specific volume comes from the current outdoor dry-bulb; it turns volume
			' flow into mass flow here and mass flow back into volume flow near the end.
			Console.WriteLine("空気比容積" & vbTab & .AirRatioCapacity)
			'----------------------------------------------------------------------------
			.OutsideVolumeWindQuantity = 0

			' The total was reset to 0 just above and is summed per unit from the rated cooling
			' fan RPM; each unit keeps its own VolumeWindQuantity, which later serves as that
			' unit's share when airflow is rescaled.
			For Each o As PACResultOutdoorUnit In .OutdoorUnitResults
				'----------------------------------------------------------------------------
				o.VolumeWindQuantity = Me.Formula_VolumeWindQuantity(o.OutdoorUnit.CoolFanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, _parent.CalculationMode)
				'----------------------------------------------------------------------------
				.OutsideVolumeWindQuantity += o.VolumeWindQuantity
			Next
			Console.WriteLine("室外体積風量(全体)" & vbTab & .OutsideVolumeWindQuantity)
			'----------------------------------------------------------------------------
			If .AirRatioCapacity <> 0 Then
				'----------------------------------------------------------------------------
				.OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
				'----------------------------------------------------------------------------
			End If
			' Mass flow is volume flow divided by specific volume, e.g. 200 / 0.87 ≈ 229.9; if the
			' specific volume is 0, OutsideMassQuantity keeps whatever _result already held.
			Console.WriteLine("室外質量風量(全体)" & vbTab & .OutsideMassQuantity)
			'----------------------------------------------------------------------------
			If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
				'----------------------------------------------------------------------------
				.DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
				'----------------------------------------------------------------------------
			End If
			' ΔTc is the earlier pass's condensing difference (previous saturation temperature
			' minus default outside dry-bulb) divided by the mass-flow ratio against _resultBase1,
			' e.g. (50 − 35) / 1.2 = 12.5. Without both mass flows nonzero, ΔTc keeps its prior
			' value.
			Console.WriteLine("ΔTc" & vbTab & .DeltaTc)
			'----------------------------------------------------------------------------
			.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
			' ΔTe is the indoor wet-bulb minus the previous low-pressure saturation temperature,
			' e.g. 19 − 5 = 14.
			Console.WriteLine("ΔTe" & vbTab & .DeltaTe)
			'----------------------------------------------------------------------------
			If .DeltaTe <> 0 Then
				'----------------------------------------------------------------------------
				.DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
				'----------------------------------------------------------------------------
			End If
			' This ratio (e.g. 12.5 / 14 ≈ 0.893) is held fixed and later used to turn each
			' corrected ΔTc back into a ΔTe, until it is recomputed from corrected values further
			' down.
			Console.WriteLine("ΔTc/ΔTe" & vbTab & .DeltaTcDivideDeltaTe)
			'----------------------------------------------------------------------------
			.HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
			' This first estimate, outside dry-bulb plus ΔTc, is kept because the result field is
			' overwritten below; only the low-pressure flowchart near the end reads it.
			Dim SavedHighPressureSaturationTemperatureA As Decimal = .HighPressureSaturationTemperature
			'------------------------------------------------------------------------------------------------
			Console.WriteLine("高圧飽和温度_Ａ" & vbTab & .HighPressureSaturationTemperature)
			'------------------------------------------------------------------------------------------------
			.HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
			' The high pressure is derived from that first saturation temperature.
			Console.WriteLine("高圧圧力_Ａ" & vbTab & .HighPressure)
			'------------------------------------------------------------------------------------------------
			If _preLowPressure + 0.1D <> 0 Then
				'------------------------------------------------------------------------------------------------
				.CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
				'------------------------------------------------------------------------------------------------
			End If
			' The compression ratio adds 0.1 to both pressures and uses the previous pass's low
			' pressure, e.g. (2.9 + 0.1) / (0.8 + 0.1) ≈ 3.33; it keeps its prior value if the
			' denominator is zero.
			Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)
			'------------------------------------------------------------------------------------------------
			.CompCOP = Me.Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
			' The compressor COP is looked up from this first compression ratio for the current
			' mode.
			Console.WriteLine("コンプCOP" & vbTab & .CompCOP)
			'------------------------------------------------------------------------------------------------
			If .CompCOP <> 0 Then
				'------------------------------------------------------------------------------------------------
				.CompInput = _preCapacity / .CompCOP
				'------------------------------------------------------------------------------------------------
			End If
			' Compressor input is the previous capacity divided by this COP; this first-stage
			' value is compared with _preCompInput below to decide whether the compression ratio
			' is corrected.
			Console.WriteLine("コンプ入力" & vbTab & .CompInput)
			'------------------------------------------------------------------------------------------------
			.FanInput = 0
			' Fan input at this stage uses each unit's rated cooling fan RPM; the second loop near
			' the end uses the recalculated FanRPM instead.
			For Each o As PACResultOutdoorUnit In .OutdoorUnitResults
				'----------------------------------------------------------------------------
				o.FanInput = Me.Formula_FanInput(o.OutdoorUnit.CoolFanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, _parent.CalculationMode)
				'----------------------------------------------------------------------------
				.FanInput += o.FanInput
			Next
			Console.WriteLine("ファン入力(全体)" & vbTab & .FanInput)
			'------------------------------------------------------------------------------------------------
			.OutsideInput = .CompInput + .FanInput
			Console.WriteLine("室外入力" & vbTab & .OutsideInput)
			'------------------------------------------------------------------------------------------------
			If _resultBase1.OutsideInput <> 0 Then
				'------------------------------------------------------------------------------------------------
				.InputRatio = .OutsideInput / _resultBase1.OutsideInput
				'------------------------------------------------------------------------------------------------
			End If
			' The first input ratio is relative to the reference outside input in _resultBase1; it
			' keeps its prior value when that reference is 0.
			Console.WriteLine("入力比" & vbTab & .InputRatio)
			'------------------------------------------------------------------------------------------------
			If .HighPressure < Me._preHighPressure_Ratio2point1 Then
				'------------------------------------------------------------------------------------------------
				.HighPressure = Me._preHighPressure_Ratio2point1

				' A high pressure below _preHighPressure_Ratio2point1 is raised to it, and the
				' compression ratio and saturation temperature below are recomputed from the
				' raised value.
				Console.WriteLine("高圧圧力_Ｂ" & vbTab & .HighPressure)
				'------------------------------------------------------------------------------------------------
			End If

			' SaveHighPressure records the pressure after this floor; the airflow rescaling
			' further down runs only when it is at or below the floor, that is, when the floor was
			' applied or the pressure sat exactly on it.
			.SaveHighPressure = .HighPressure
			If _preLowPressure + 0.1D <> 0 Then
				'------------------------------------------------------------------------------------------------
				.CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)

				Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)
				'------------------------------------------------------------------------------------------------
			End If

			' The saturation temperature is derived back from the possibly raised pressure, so it
			' differs from the first estimate only when the floor was applied.
			.HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(.HighPressure)
			'------------------------------------------------------------------------------------------------
			Console.WriteLine("高圧飽和温度_Ｂ" & vbTab & .HighPressureSaturationTemperature)
			'------------------------------------------------------------------------------------------------
			Dim CalcTemp As Decimal = _parent.OutsideTemperature.CoolDB + .DeltaTc
			'------------------------------------------------------------------------------------------------
			Dim SaveHighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
			'------------------------------------------------------------------------------------------------
			If .DeltaTc <> 0 And .DeltaTe <> 0 Then
				'------------------------------------------------------------------------------------------------
				Dim SaveCompressionRatio As Decimal = .CompressionRatio
				'------------------------------------------------------------------------------------------------
				If .CompInput > _preCompInput Then
					'------------------------------------------------------------------------------------------------
					.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, CalcTemp, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
				End If

				' The flowchart is rerun only when the ratio actually changed, which needs nonzero
				' ΔTc and ΔTe and a first-stage CompInput above _preCompInput. The correction
				' routine receives CalcTemp, the unfloored first estimate, rather than the current
				' saturation temperature.
				If .CompressionRatio <> SaveCompressionRatio Then
					.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
				End If
			End If
			'------------------------------------------------------------------------------------------------
			Console.WriteLine("圧縮比(補正)" & vbTab & .CompressionRatio)
			'------------------------------------------------------------------------------------------------
			Console.WriteLine("高圧飽和温度(補正)" & vbTab & .HighPressureSaturationTemperature)
			'------------------------------------------------------------------------------------------------
			If .HighPressureSaturationTemperature <> SaveHighPressureSaturationTemperature Then
				'------------------------------------------------------------------------------------------------
				.DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
				'------------------------------------------------------------------------------------------------
			End If
			' ΔTc is rederived only when the correction moved the saturation temperature away from
			' the value saved after the floor.
			Console.WriteLine("ΔTc(補正)" & vbTab & .DeltaTc)
			'------------------------------------------------------------------------------------------------
			If .DeltaTcDivideDeltaTe <> 0 Then
				'------------------------------------------------------------------------------------------------
				.DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
				'------------------------------------------------------------------------------------------------
			End If
			' ΔTe follows from the fixed ratio, e.g. 14 / 0.893 ≈ 15.68, and the low saturation
			' temperature is the indoor wet-bulb minus it; a zero ratio leaves ΔTe as it was.
			Console.WriteLine("ΔTe(補正)" & vbTab & .DeltaTe)
			'------------------------------------------------------------------------------------------------
			.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
			'------------------------------------------------------------------------------------------------
			Console.WriteLine("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)
			'------------------------------------------------------------------------------------------------
			.HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
			' From here both pressures and the compression ratio use the corrected temperatures
			' rather than the previous pass's low pressure.
			Console.WriteLine("高圧圧力(補正)" & vbTab & .HighPressure)
			'------------------------------------------------------------------------------------------------
			'保存
			Dim DO_SaveHighPressure2 As Decimal = .HighPressure
			'------------------------------------------------------------------------------------------------
			.LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)
			Console.WriteLine("低圧圧力(補正)" & vbTab & .LowPressure)
			'------------------------------------------------------------------------------------------------
			.CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
			Console.WriteLine("圧縮比(補正)２" & vbTab & .CompressionRatio)
			'------------------------------------------------------------------------------------------------
			'フローチャート・高圧飽和温度（２方弁）	(CalculationFinal_Formulaと同じFunctionを使用)
			.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(DO_SaveHighPressure2, .HighPressureSaturationTemperature)
			' DO_SaveHighPressure2 holds the high pressure from the first correction; both F2WAY
			' flowcharts and both MaxPressure checks read this saved value, not the pressures
			' recomputed afterwards.
			Console.WriteLine("高圧飽和温度(補正２)" & vbTab & .HighPressureSaturationTemperature)
			' ΔTc is again compared against the saturation temperature saved after the floor, not
			' the one from the first correction, so it is rewritten whenever the current value
			' differs from that earlier one.
			If .HighPressureSaturationTemperature <> SaveHighPressureSaturationTemperature Then
				'------------------------------------------------------------------------------------------------
				.DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
			End If
			Console.WriteLine("ΔTc３" & vbTab & .DeltaTc)
			If .DeltaTcDivideDeltaTe <> 0 Then
				.DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
			End If
			Console.WriteLine("ΔTe３" & vbTab & .DeltaTe)
			' The same derivation as before is repeated: ΔTe from the fixed ratio, then the low
			' saturation temperature from the indoor wet-bulb.
			.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
			Console.WriteLine("低圧飽和温度(補正)２" & vbTab & .LowPressureSaturationTemperature)

			' Both pressures and the compression ratio are refreshed from the second correction
			' before the low-pressure flowchart runs.
			.HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
			Console.WriteLine("高圧圧力(補正)２" & vbTab & .HighPressure)

			.LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)
			Console.WriteLine("低圧圧力(補正)２" & vbTab & .LowPressure)
			.CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
			Console.WriteLine("圧縮比(補正)３" & vbTab & .CompressionRatio)
			'------------------------------------------------------------------------------------------------
			'フローチャート・低圧飽和温度（２方弁）	(CalculationFinal_Formulaと同じFunctionを使用)
			.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(DO_SaveHighPressure2, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, SavedHighPressureSaturationTemperatureA)
			' The low-pressure flowchart gets the saved pressure, the current high and low
			' saturation temperatures and the first unfloored estimate saved near the start.
			Console.WriteLine("低圧飽和温度(補正)３" & vbTab & .LowPressureSaturationTemperature)
			'------------------------------------------------------------------------------------------------
			.LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)
			' Only the low side changes here; HighPressure keeps the value computed just above.
			Console.WriteLine("低圧圧力(補正)３" & vbTab & .LowPressure)
			.CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
			Console.WriteLine("圧縮比(補正)４" & vbTab & .CompressionRatio)
			'------------------------------------------------------------------------------------------------
			.DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
			' ΔTe is now taken directly from the corrected low saturation temperature, and the
			' ratio is rebuilt from it, with a zero ΔTe giving a ratio of 0.
			Console.WriteLine("ΔTe(補正)４" & vbTab & .DeltaTe)
			'------------------------------------------------------------------------------------------------
			.DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0, .DeltaTc / .DeltaTe)
			Console.WriteLine("ΔTc/ΔTe ２" & vbTab & .DeltaTcDivideDeltaTe)
			'------------------------------------------------------------------------------------------------
			If DO_SaveHighPressure2 >= _parent.MaxPressure Then
				'------------------------------------------------------------------------------------------------
				.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
			End If
			'------------------------------------------------------------------------------------------------
			Console.WriteLine("圧縮比(補正)５" & vbTab & .CompressionRatio)
			'------------------------------------------------------------------------------------------------
			If DO_SaveHighPressure2 >= _parent.MaxPressure Then
				' When the saved pressure has reached _parent.MaxPressure, the compression ratio
				' was just recomputed by the under-130-percent routine from the current
				' temperatures. The high-pressure flowchart then reruns, and ΔTc follows only if
				' the temperature moved.
				Dim SaveHighPressureSaturationTemperature2 As Decimal = .HighPressureSaturationTemperature
				.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
				If .HighPressureSaturationTemperature <> SaveHighPressureSaturationTemperature2 Then
					.DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
				End If
			End If
			Console.WriteLine("高圧飽和温度(補正)３" & vbTab & .HighPressureSaturationTemperature)
			Console.WriteLine("ΔTc ４" & vbTab & .DeltaTc)
			'------------------------------------------------------------------------------------------------
			If .DeltaTcDivideDeltaTe <> 0 Then
				'------------------------------------------------------------------------------------------------
				.DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
				'------------------------------------------------------------------------------------------------
			Else
				'------------------------------------------------------------------------------------------------
				.DeltaTe = 0
				'------------------------------------------------------------------------------------------------
			End If
			' Unlike the earlier steps, a zero ratio here sets ΔTe to 0, which in turn gives a
			' capacity ratio of 0 below.
			Console.WriteLine("ΔTe ５" & vbTab & .DeltaTe)
			'------------------------------------------------------------------------------------------------
			If _forCalcCapacityRatio <= 1 Then
				'------------------------------------------------------------------------------------------------
				If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
					'------------------------------------------------------------------------------------------------
					.CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
					'------------------------------------------------------------------------------------------------
				End If
				'------------------------------------------------------------------------------------------------
			ElseIf _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
				' Above 1, the scaling by _forCalcCapacityRatio applies only when the indoor
				' wet-bulb is at least the default; otherwise the plain ΔTe ratio is used. When
				' _forCalcCapacityRatio is at most 1, a zero product leaves CapacityRatio
				' unchanged.
				.CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
				'------------------------------------------------------------------------------------------------
			Else
				'------------------------------------------------------------------------------------------------
				.CapacityRatio = .DeltaTe / _resultBase1.DeltaTe
				'------------------------------------------------------------------------------------------------
			End If
			' Example: ΔTe 15, reference ΔTe 14 and _forCalcCapacityRatio 0.8 give (15 / 14) × 0.8
			' ≈ 0.857.
			Console.WriteLine("能力比" & vbTab & .CapacityRatio)
			'------------------------------------------------------------------------------------------------
			_beforeRevisionCapacityRatio = .CapacityRatio '補正前の能力比を保持

			'100%超能力比補正によるコンプ入力下限比の算出
			Dim MinInputRatio As Decimal = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100D

			' The capacity ratio is stored before the corrections below, and that stored value is
			' used for the final COP numerator. MinInputRatio scales it by the indoor/outdoor
			' capacity percentage, e.g. 0.9 × 120 / 100 = 1.08. With calcSubCapaRaito 1.05, the
			' smaller value, 1.05, is kept.
			If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso
			   _parent.InsideTemperature.CoolWB < 19D AndAlso
			   calcSubCapaRaito > 0 Then

				If MinInputRatio >= calcSubCapaRaito Then
					.CapacityRatio = calcSubCapaRaito
				Else
					.CapacityRatio = MinInputRatio
				End If
				Console.WriteLine("能力比(100%超補正)" & vbTab & .CapacityRatio)
			End If

			'能力比高外気補正
			If _parent.OutsideTemperature.CoolDB >= 45D Then
				' Above 45 °C outside, the ratio is multiplied by 1 − 0.006 × (DB − 45)², e.g. at
				' 48 °C by 0.946. The factor is computed in Double and converted back to Decimal,
				' and it applies on top of any cap just above.
				Dim HighOutsideAirRevisionCapacityRatio As Decimal = CDec(.CapacityRatio * (1 - 0.006 * (_parent.OutsideTemperature.CoolDB - 45D) ^ 2))
				.CapacityRatio = HighOutsideAirRevisionCapacityRatio
			End If
			Console.WriteLine("高外気能力補正)" & vbTab & .CapacityRatio)
			'------------------------------------------------------------------------------------------------
			.DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
			' ΔT is the final high saturation temperature minus the outside dry-bulb.
			Console.WriteLine("ΔT ４" & vbTab & .DeltaT)
			'------------------------------------------------------------------------------------------------
			Dim OutsideMassQuantity As Decimal = .OutsideMassQuantity '室外質量風量(全体)を保管

			' The local keeps the mass flow from before rescaling for the per-unit ratio below.
			' Under the floor condition, mass flow scales inversely with ΔT against _resultBase2,
			' e.g. 200 × (10 / 12.5) = 160.
			If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
				'-----------------------------------------------
				.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
			End If

			Console.WriteLine("室外風量(kg/min)" & vbTab & .OutsideMassQuantity)
			'------------------------------------------------------------------------------------------------
			.OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity
			' Volume flow is converted back from the possibly rescaled mass flow with the same
			' specific volume.
			Console.WriteLine("室外風量(m3/min)" & vbTab & .OutsideVolumeWindQuantity)
			'------------------------------------------------------------------------------------------------
			Dim FanCount As Integer = 1

			' Each unit's airflow is its first-stage volume flow times the new-to-old mass ratio,
			' e.g. 100 × 160 / 200 = 80, and is unchanged when no rescaling happened. The RPM is
			' derived from it, and FanCount only numbers the trace lines from 1.
			For Each o As PACResultOutdoorUnit In .OutdoorUnitResults
				'------------------------------------------------------------------------------------------------
				o.WindQuantity = (o.VolumeWindQuantity * .OutsideMassQuantity) / OutsideMassQuantity
				'------------------------------------------------------------------------------------------------
				o.FanRPM = Me.Formula_FanRPM(o.WindQuantity, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, _parent.CalculationMode)
				'------------------------------------------------------------------------------------------------
				Console.WriteLine("ファン回転数" & FanCount & vbTab & o.FanRPM)

				FanCount = FanCount + 1
			Next

			'------------------------------------------------------------------------------------------------
			.CompCOP = Me.Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
			' COP now comes from the final corrected compression ratio, and compressor input from
			' rated capacity times the corrected capacity ratio; a zero COP keeps the earlier
			' input.
			Console.WriteLine("コンプCOP" & vbTab & .CompCOP)
			'------------------------------------------------------------------------------------------------
			If .CompCOP <> 0 Then
				.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP
			End If
			Console.WriteLine("コンプ入力" & vbTab & .CompInput)
			'------------------------------------------------------------------------------------------------
			.FanInput = 0

			' Fan input is recomputed from the new per-unit FanRPM, replacing the first-stage
			' totals.
			For Each o As PACResultOutdoorUnit In .OutdoorUnitResults
				'----------------------------------------------------------------------------
				o.FanInput = Me.Formula_FanInput(o.FanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, _parent.CalculationMode)
				'----------------------------------------------------------------------------
				.FanInput = .FanInput + o.FanInput
			Next

			Console.WriteLine("ファン入力(全体)" & vbTab & .FanInput)
			'------------------------------------------------------------------------------------------------
			.OutsideInput = .CompInput + .FanInput
			Console.WriteLine("室外入力" & vbTab & .OutsideInput)
			'------------------------------------------------------------------------------------------------
			If _resultBase1.OutsideInput <> 0 Then
				'------------------------------------------------------------------------------------------------
				.InputRatio = .OutsideInput / _resultBase1.OutsideInput
				'------------------------------------------------------------------------------------------------
			End If

			'100%超能力比補正によるコンプ入力の除外
			If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso
			   _parent.InsideTemperature.CoolWB < 19D Then

				' This branch omits the calcSubCapaRaito > 0 test used for the capacity cap. When
				' MinInputRatio reached calcSubCapaRaito, the input ratio becomes exactly
				' calcSubInputRaito; otherwise it becomes the smaller of the computed ratio and
				' calcSubInputRaito.
				Dim pretmpInputRatio As Decimal = .InputRatio

				If MinInputRatio >= calcSubCapaRaito Then
					pretmpInputRatio = calcSubInputRaito
				End If

				If pretmpInputRatio <= calcSubInputRaito Then
					.InputRatio = pretmpInputRatio
				Else
					.InputRatio = calcSubInputRaito
				End If
			End If

			Console.WriteLine("入力比" & vbTab & .InputRatio)
			'------------------------------------------------------------------------------------------------
			If _resultBase1.OutsideInput * .InputRatio <> 0 Then
				'------------------------------------------------------------------------------------------------
				.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
				'------------------------------------------------------------------------------------------------
			End If
			' COP uses the capacity ratio from before the 100% and high-outside corrections, e.g.
			' 28 × 0.9 / (8 × 1.0) = 3.15; a zero denominator leaves COP unchanged.
			Console.WriteLine("COP" & vbTab & .COP)
			'------------------------------------------------------------------------------------------------
		End With
		'Ａ――――――――――――――――――――――――――――――――――――
	End Sub

    ''' <summary>
    ''' ＣＯＰ再決定(台数制御用)（設計制御変更後の必要な処理）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>台数制御により能力比が変わった時に呼ばれる</remarks>
    Public Overrides Function RecalcInputAndCop() As Boolean

		' Nothing is derived from pressures or temperatures here; the current CapacityRatio,
		' CompCOP and per-unit FanRPM in _result drive every value.
		Dim Return_RecalcInputAndCop As Boolean      'RecalcInputAndCopの戻り値

        With Me._result
            'コンプ入力の再計算
            If (.CompCOP <> 0) Then
                ' Compressor input follows the new capacity ratio, and a zero CompCOP leaves the
                ' previous input in place.
                .CompInput = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP
            End If

            'ファン入力の計算
            .FanInput = 0

            For Each o As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Fan input is recomputed from the FanRPM already stored on each unit result, so
                ' it changes only if those RPMs changed.
                o.FanInput = Me.Formula_FanInput(o.FanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput = .FanInput + o.FanInput
            Next

            '室外入力の計算
            .OutsideInput = .CompInput + .FanInput

            ' A2W6N3Way measures the input ratio against OutSideInput_ST_forA2W, while every other
            ' mode uses the reference OutsideInput; a zero denominator leaves InputRatio as it
            ' was.
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.A2W6N3Way Then
                '入力比の再計算　(基本時をＳＴとする)
                If Me._resultBase1.OutSideInput_ST_forA2W <> 0 Then
                    .InputRatio = .OutsideInput / Me._resultBase1.OutSideInput_ST_forA2W
                End If
            Else
                '入力比の再計算(基本時が常に分母)
                If _resultBase1.OutsideInput <> 0 Then
                    .InputRatio = .OutsideInput / _resultBase1.OutsideInput
                End If
            End If

			' MiniVRF, Nor6N3way, Ren6N3way and A2W6N3Way cap the ratio at 1.3 (1.42 becomes 1.3),
			' the two F2way modes cap it at SubCalc.CoolInputRatio, and any other mode is left
			' uncapped.
			Select Case Me._parent.CalculationMode
				Case PACCalculation.PACCalculationModeKeys.MiniVRF, PACCalculation.PACCalculationModeKeys.Nor6N3way, PACCalculation.PACCalculationModeKeys.Ren6N3way, PACCalculation.PACCalculationModeKeys.A2W6N3Way
					If .InputRatio > 1.3D Then
						.InputRatio = 1.3D
					End If
                Case PACCalculation.PACCalculationModeKeys.NorF2way, PACCalculation.PACCalculationModeKeys.KanF2way
                    If .InputRatio > Me._parent.SubCalc.CoolInputRatio Then
                        .InputRatio = Me._parent.SubCalc.CoolInputRatio
                    End If
            End Select

            'ＣＯＰの再計算
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.A2W6N3Way Then
                ' For A2W6N3Way, COP divides rated capacity times the current CapacityRatio by the
                ' ST reference input times the input ratio.
                If (Me._resultBase1.OutSideInput_ST_forA2W * .InputRatio) <> 0 Then                         'ＳＴをＣＯＰの外形を求める。
                    .COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / (Me._resultBase1.OutSideInput_ST_forA2W * .InputRatio)
                End If
            ElseIf (Me._resultBase1.OutsideInput * .InputRatio) <> 0 Then
                Select Case Me._parent.CalculationMode
                    Case PACCalculation.PACCalculationModeKeys.NorF2way, PACCalculation.PACCalculationModeKeys.KanF2way, PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.G1fanb, PACCalculation.PACCalculationModeKeys.Eu7b3way, PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.Ux5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5vrf, PACCalculation.PACCalculationModeKeys.Ulr5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5yvrf, PACCalculation.PACCalculationModeKeys.Uxkr5vrf, PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Mz1bvrf, PACCalculation.PACCalculationModeKeys.R32UL6mini, PACCalculation.PACCalculationModeKeys.Uxp6vrf

                        ' The listed modes, Uxp6vrf among them, put BeforeRevisionCapacityRatio in
                        ' the numerator, while other modes use the current CapacityRatio; a zero
                        ' denominator leaves COP unchanged.
                        .COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me.BeforeRevisionCapacityRatio) / (Me._resultBase1.OutsideInput * .InputRatio)
                    Case Else
                        'if条件 Selectに合わせて　Case〜Elseを追加 fixedbug0030171 2011/10/26 start
                        .COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / (Me._resultBase1.OutsideInput * .InputRatio)
                End Select
            End If

            '変更前に保持した変数に計算した結果を保持する。
            Me._inputRatio = .InputRatio
            ' The recomputed ratio, capacity ratio and COP are copied into the class fields so
            ' they match _result.
            Me._capacityRatio = .CapacityRatio
            Me._COP = .COP
        End With

        Return Return_RecalcInputAndCop

    End Function

#End Region

End Class
