' Computes cooling capacity ratio, input ratio and COP by comparing the requested temperatures and
' capacity setting against a rated baseline. Calculation_Uxpr5yvrf drives the work: it normalizes
' the capacity setting into _forCalcCapacityRatio, builds parallel per-unit entries in
' _resultBase1, _resultBase2 and _result, and runs the rated sheet into _resultBase1. When the
' setting is 100 and both temperatures equal their defaults, it returns unit ratios at once.
' Otherwise it may run a nested 19 ℃ calculation for caps, fills the pre-calculation fields from
' _resultBase1, and then runs the outdoor-temperature steps. CalculationFinal_Ulr5vrf adjusts
' pressures and saturation temperatures on _result, then derives capacity, input and COP relative
' to _resultBase1 and _resultBase2.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase
#Region "計算結果"
#End Region

#Region "プロパティ"
#Region "冷房"
    '補正前容量比

#End Region
#End Region

#Region "事前計算"
    '内機容量比（Qi）
    '容量
    '高圧側飽和温度(℃)
    '低圧側飽和温度(℃)
    '高圧(kgf/cm2-A)
    '低圧(kgf/cm2-A)
    '室外機入力(kW)
    '圧縮機入力(kW)
    '圧縮比2.1時の高圧(kgf/cm2-A)
#End Region

#Region "冷房の計算"
    ''' <summary>冷房計算 最終算出式計算</summary>
    Private Sub CalculationFinal_Ulr5vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
        With _result
            ' Specific volume at the actual outdoor dry bulb, whereas the rated sheet uses the
            ' default dry bulb; the mass flow below divides by it.
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            '外機風量(m3/min)
            .OutsideVolumeWindQuantity = 0
            ' Each unit's volume flow is computed from its rated cooling fan RPM and summed into
            ' the total before any rescaling.
            For Each resultOutdoorUnit In .OutdoorUnitResults
                resultOutdoorUnit.VolumeWindQuantity = Formula_VolumeWindQuantity(resultOutdoorUnit.OutdoorUnit.CoolFanRPM, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += resultOutdoorUnit.VolumeWindQuantity
            Next
            '外機風量(kg/min)
            If (.AirRatioCapacity <> 0) Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' 室外機風量の比率（BC）は冷暖同じなので、室外機が基準条件なら冷房計算時の比率を利用する
            If (.OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0) Then
                ' The condensing-minus-outdoor difference is scaled inversely to the mass-flow
                ' ratio against the baseline. For example, pre-saturation 54, default dry bulb 35
                ' and a mass ratio of 0.95 give 19/0.95 = 20. Without both flows nonzero, DeltaTc
                ' keeps its prior value.
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If

            '凝縮温度と蒸発温度の差(℃)
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            'ΔTc / ΔTe (BF)
            If (.DeltaTe <> 0) Then
                ' The ΔTc/ΔTe ratio is fixed here and reused to rederive ΔTe whenever ΔTc changes
                ' further down, so both differences move in proportion.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '高圧側飽和温度(℃)
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Snapshot of the first-pass condensing temperature, passed later to the flowchart-16
            ' low-side adjustment.
            Dim fHighPressureSaturationTemperature = .HighPressureSaturationTemperature
            '高圧(kgf/cm2 - A)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '圧縮比
            If (_preLowPressure + 0.1D) <> Decimal.Zero Then
                ' Both pressures get +0.1 before dividing. For example, high 20 and low 5 give
                ' 20.1/5.1 ≈ 3.94.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力(kW)
            If (.CompCOP <> 0) Then
                ' This first-pass compressor input uses _preCapacity, which already includes the
                ' Qi and setting factors, rather than the rated capacity.
                .CompInput = _preCapacity / .CompCOP
            End If
            '室外機ファン消費電力(kW)
            .FanInput = 0
            For Each resultOutdoorUnit In .OutdoorUnitResults
                resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.OutdoorUnit.CoolFanRPM, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += resultOutdoorUnit.FanInput
            Next
            ' 室外機入力(kW)
            .OutsideInput = .CompInput + .FanInput

            '入力比率
            If (_resultBase1.OutsideInput <> Decimal.Zero) Then
                ' This first-pass input ratio is relative to the rated baseline. It is recomputed
                ' near the end from the final compressor and fan inputs.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            '高圧(kgf/cm2 - A)
            If (.HighPressure < _preHighPressure_Ratio2point1) Then
                ' Floors the high pressure at the value that makes the compression ratio exactly
                ' 2.1. For example, low 5 gives 2.1×5.1−0.1 = 10.61, and (10.61+0.1)/5.1 = 2.1.
                .HighPressure = _preHighPressure_Ratio2point1
            End If

            ' Keeps the floored pressure so the later mass-flow rescale can test whether the floor
            ' applied.
            .SaveHighPressure = .HighPressure
            '圧縮比
            If (_preLowPressure + 0.1D) <> Decimal.Zero Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            '高圧側飽和温度(℃)(SUM) (_preHighPressureSaturationTemperatureと同じ式)
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)

            'フローチャート
            Dim dDeltaTC As Decimal
            ' Despite its name, this holds outdoor dry bulb plus ΔTc, which is a condensing
            ' temperature, and it is passed to the over-130% ratio routine.
            Dim dHighPressureSaturationTemperatureA As Decimal
            ' Holds the compression ratio before the conditional recalculation, so a change can be
            ' detected.
            Dim tHighPressureSaturationTemperatureA As Decimal
            dDeltaTC = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Reference condensing temperature from the floored pressure. Later ΔTc updates run
            ' only when a flowchart step moved the temperature away from this value.
            dHighPressureSaturationTemperatureA = .HighPressureSaturationTemperature
            'ΔTc(℃)
            'ΔTe(℃)
            If (.DeltaTc <> 0) And (.DeltaTe <> 0) Then
                tHighPressureSaturationTemperatureA = .CompressionRatio
                ' The compression ratio is recomputed only when the first-pass compressor input
                ' exceeds _preCompInput, which is the baseline outside input times PiRatio minus
                ' baseline fan input.
                If (.CompInput > _preCompInput) Then
                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe _
                                                                                  , _resultBase1.DeltaTe, dDeltaTC, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
                End If
                '高圧側飽和温度(℃)
                If (.CompressionRatio <> tHighPressureSaturationTemperatureA) Then
                    ' The condensing temperature is re-solved only when the ratio actually
                    ' changed.
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
                End If
            End If
            'ΔTc(℃)
            If (.HighPressureSaturationTemperature <> dHighPressureSaturationTemperatureA) Then
                ' ΔTc follows the new condensing temperature. For example, 48 ℃ against a 35 ℃
                ' outdoor dry bulb gives 13.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            'ΔTe(℃)
            If (.DeltaTcDivideDeltaTe <> 0) Then
                ' Keeps the earlier ΔTc/ΔTe ratio. For example, ΔTc 12 with a ratio of 1.5 gives
                ' ΔTe 8, and the evaporating temperature is then indoor wet bulb minus 8.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            '低圧側飽和温度(℃)
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            '高圧(kgf/cm2-A)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' Snapshot of the high pressure before flowchart 15. Flowcharts 15 and 16 take it as
            ' input, and the MaxPressure tests for flowchart 7 use it.
            Dim fHighPressure = .HighPressure
            '低圧(kgf/cm2-A)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            'フローチャート15
            '高圧側飽和温度(℃)
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(fHighPressure, .HighPressureSaturationTemperature)
            'ΔTc(℃)
            If (.HighPressureSaturationTemperature <> dHighPressureSaturationTemperatureA) Then
                ' Compared again with the reference taken before the flowcharts, not with the
                ' value before flowchart 15.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            'ΔTe(℃)
            If (.DeltaTcDivideDeltaTe <> 0) Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            '低圧側飽和温度(℃)
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            '高圧(kgf/cm2-A)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '低圧(kgf/cm2-A)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            'フローチャート16
            '低圧側飽和温度(℃)
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(fHighPressure, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, fHighPressureSaturationTemperature)
            '低圧(kgf/cm2-A)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            'ΔTe(℃)
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            'ΔTc / ΔTe(BF)
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, Decimal.Zero, .DeltaTc / .DeltaTe)

            'フローチャート7
            If (fHighPressure >= _parent.MaxPressure) Then
                ' When the snapshot pressure reaches MaxPressure, the ratio is recomputed from the
                ' current saturation temperatures, in place of the earlier dDeltaTC and
                ' pre-evaporating values.
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe _
                                                                                  , _resultBase1.DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If

            'フローチャート
            Dim dMoto130Over As Decimal
            If (fHighPressure >= _parent.MaxPressure) Then
                ' Keeps the value before re-solving, so ΔTc is updated only on a real change.
                dMoto130Over = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                If (.HighPressureSaturationTemperature <> dMoto130Over) Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If

            'ΔTe(℃)
            If (.DeltaTcDivideDeltaTe <> 0) Then
                ' ΔTe is rederived from ΔTc through the ratio. A zero ratio forces ΔTe and
                ' therefore the capacity ratio to zero.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If

            '0:容量比計算 容量比計算標準計算案分（冷房）
            'Sheet: CALCULATION 冷房
            '容量
            If (_forCalcCapacityRatio <= 1) Then
                ' For settings up to 100% the capacity ratio is ΔTe relative to baseline ΔTe,
                ' times the setting factor. For example, 9/10 × 0.9 = 0.81.
                If (_resultBase1.DeltaTe * _forCalcCapacityRatio <> 0) Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            ElseIf (_parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB) Then
                ' Above 100%, the setting factor is applied only when indoor wet bulb is at or
                ' above its default. Otherwise only the ΔTe ratio counts.
                .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            Else
                .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe)
            End If

            '補正前容量比
            _beforeRevisionCapacityRatio = .CapacityRatio

            '冷房時の補正
            Dim preCoolCapacityRatioIndoorAndOutdoorUnits As Decimal
            ' Uses the raw setting percentage, not the 0.25x+75 mapped factor. For example, 1.0 ×
            ' 120/100 = 1.2.
            preCoolCapacityRatioIndoorAndOutdoorUnits = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100
            ' The cap from the nested 19 ℃ run applies only when the setting exceeds 100, wet bulb
            ' is below 19 and that run gave a positive ratio. For example, a pre value of 1.2
            ' against a cap of 1.1 yields 1.1.
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 AndAlso calcSubCapaRaito > 0) Then
                If preCoolCapacityRatioIndoorAndOutdoorUnits >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = preCoolCapacityRatioIndoorAndOutdoorUnits
                End If
            End If

            '容量
            Dim preCapacityRatio As Decimal
            If (_parent.OutsideTemperature.CoolDB >= 43) Then
                ' Derates quadratically above 43 ℃. For example, 46 ℃ gives 1 − 0.006×9 = 0.946 of
                ' the ratio.
                preCapacityRatio = .CapacityRatio * (1 - 0.006 * ((_parent.OutsideTemperature.CoolDB - 43) ^ 2))
                .CapacityRatio = preCapacityRatio
            End If

            'Sheet: CALCULATION2 冷房
            'ΔT(deg)
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            '外気流量(kg/min)
            Dim masTemp = .OutsideMassQuantity

            '外気流量(kg/min)(新たに追加) Sheet_Calculation2第4ブロックより
            If (.SaveHighPressure <= _preHighPressure_Ratio2point1) Then
                ' Mass flow is taken as inversely proportional to ΔT against the 35 ℃ baseline,
                ' but only when the saved high pressure did not exceed the 2.1-ratio floor. For
                ' example, 100 × 15/12 = 125.
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If

            '外機風量(m3/min)
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity
            '室外機の風量
            Dim idxA As Integer = 1
            For Each resultOutdoorUnit In .OutdoorUnitResults
                ' masTemp is the mass flow before the rescale, so each unit's air volume scales by
                ' the same factor as the total.
                resultOutdoorUnit.WindQuantity = resultOutdoorUnit.VolumeWindQuantity * .OutsideMassQuantity / masTemp '風量
                ' Fan speed is back-solved from the rescaled air volume, and the final fan input
                ' below depends on it.
                resultOutdoorUnit.FanRPM = Formula_FanRPM(resultOutdoorUnit.WindQuantity, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                idxA += 1
            Next

            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力(kW)
            If (.CompCOP <> 0) Then
                ' Unlike the first pass, compressor input here uses rated capacity times the final
                ' capacity ratio.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If
            '室外機ファン消費電力(kW)
            .FanInput = 0
            For Each resultOutdoorUnit In .OutdoorUnitResults
                ' Fan power now uses the back-solved RPM instead of the rated cooling RPM.
                resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.FanRPM, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += resultOutdoorUnit.FanInput
            Next
            ' 室外機入力(kW)
            .OutsideInput = .CompInput + .FanInput
            '入力比率
            If (_resultBase1.OutsideInput <> Decimal.Zero) Then
                ' Recomputed from the final inputs, overwriting the first-pass ratio.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '冷房時の補正
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19) Then
                Dim sabun As Decimal
                sabun = .InputRatio
                ' If the capacity was capped by the 19 ℃ result, the input ratio is pinned to that
                ' run's ratio.
                If (preCoolCapacityRatioIndoorAndOutdoorUnits >= calcSubCapaRaito) Then
                    sabun = calcSubInputRaito
                End If
                ' Otherwise the input ratio is capped by it. For example, 1.2 against 1.1 becomes
                ' 1.1.
                If sabun <= calcSubInputRaito Then
                    .InputRatio = sabun
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            'COP
            If (_resultBase1.OutsideInput * .InputRatio <> Decimal.Zero) Then
                ' COP divides the uncorrected capacity by the baseline input scaled by the final
                ' input ratio.
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With

    End Sub

    ''' <summary>
    ''' 冷房時メイン計算標準計算式
    ''' </summary>
    Private Function Calculation_Uxpr5yvrf() As Boolean
        ' Raw indoor/outdoor capacity setting in percent, clamped to 130 before mapping.
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If

        ' Ur5vrfは常に補正割合有り
        If _forCalcCapacityRatio > 100 Then
            ' Settings above 100 are compressed to a quarter slope. For example, 120 becomes 105,
            ' and 130 (also the clamp for larger values) becomes 107.5.
            _forCalcCapacityRatio = CType(0.25 * _forCalcCapacityRatio + 75, Decimal)
        End If

        ' Converted to a factor. For example, 80 gives 0.8 and 120 gives 1.05.
        _forCalcCapacityRatio /= CType(100, Decimal)

        '　計算結果の室外機の初期化
        For Each outdoorUnit In _parent.OutdoorUnits
            ' Each outdoor unit gets a separate result object in each of the three result sets, so
            ' per-unit values of one stage do not overwrite another's.
            Dim resultOutdoorUnit = New PACResultOutdoorUnit
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(resultOutdoorUnit)
            resultOutdoorUnit = New PACResultOutdoorUnit
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(resultOutdoorUnit)
            resultOutdoorUnit = New PACResultOutdoorUnit
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(resultOutdoorUnit)
        Next
        '内機容量比計算（Qi）
        If (_defaultInsideTemperature.CoolWB - 4) <> Decimal.Zero Then
            ' Indoor capacity factor from wet bulb above 4 ℃. For example, with a default of 19
            ' and a wet bulb of 22, the factor is 18/15 = 1.2.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        '0:容量比計算 容量比計算標準計算案分（冷房）
        CalculationST_Uxpr5yvrf()
        '表示基本運転条件がデフォルト値で室内機能力指定（高速・低速）の場合計算は行わない
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB) Then
            '入力率
            _inputRatio = 1
            '容量比率
            _capacityRatio = 1
            'COP
            _COP = _resultBase1.COP
            ' The early return skips the pre-calculation and both outdoor-temperature stages, and
            ' COP comes straight from the rated sheet.
            Return True
        Else
            '補正実施
            Dim setConfCoolCapacityRatioIndoorAndOutdoorUnits As Decimal
            Dim setConfInputRaito As Decimal
            ' Zero caps mean no 19 ℃ correction when the nested run is skipped or does not
            ' succeed.
            setConfCoolCapacityRatioIndoorAndOutdoorUnits = 0
            setConfInputRaito = 0
            '設定=冷房<19の場合（第2補正）
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB) Then
                '補正量を計算（容量比と入力比）
                Dim PAC19 As New PACCalculation(_parent)
                ' The nested run repeats the calculation at 19 ℃ wet bulb in this same mode, and
                ' its pre-correction capacity ratio and input ratio become the caps.
                PAC19.InsideTemperature.CoolWB = 19 '（デフォルト100%，19℃で遡及計算）
                PAC19.CalculationMode = PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                PAC19.HeatCapacityRatioIndoorAndOutdoorUnits = 0
                Try
                    If PAC19.StartCalculation() Then
                        setConfCoolCapacityRatioIndoorAndOutdoorUnits = PAC19.Cool.BeforeRevisionCapacityRatio
                        setConfInputRaito = PAC19.Cool._inputRatio
                    End If
                Catch ex As Exception
                    ' Any exception in the nested run makes the whole calculation report failure.
                    Return False
                End Try
            End If

            ' Must run after the rated sheet, because it reads baseline saturation temperatures,
            ' inputs and fan power from _resultBase1.
            CalculationPreparation_Uxpr5yvrf()
            CalculationOutsideTemperature35_Uxpr5yvrf(setConfCoolCapacityRatioIndoorAndOutdoorUnits, setConfInputRaito)

            '表示基本運転条件が、外気35℃なら計算項目を追加する
            If (_parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB) Then
                '入力比率
                _inputRatio = _resultBase2.InputRatio
                '容量比率
                _capacityRatio = _resultBase2.CapacityRatio
                'COP
                _COP = _resultBase2.COP
            Else
                '最終算出の計算を計算
                CalculationFinal_Uxpr5yvrf(setConfCoolCapacityRatioIndoorAndOutdoorUnits, setConfInputRaito)

                '入力比率
                _inputRatio = _result.InputRatio
                '容量比率
                _capacityRatio = _result.CapacityRatio
                'COP
                _COP = _result.COP
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sheet: ST 冷房
    ''' </summary>
    Private Sub CalculationST_Uxpr5yvrf()
        ' Rated reference case at default temperatures and the unit set's rated pressures. Every
        ' later ratio divides by these values.
        With _resultBase1
            'Sheet: ST 冷房
            '空気比容積
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            '外機風量(m3/min)
            .OutsideVolumeWindQuantity = 0

            Dim d = New Dictionary(Of Integer, Decimal)
            Dim idxOD = 1
            Dim volumeWindQuantity As Decimal
            For Each outdoorUnit In _parent.OutdoorUnits
                volumeWindQuantity = Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
                d.Add(idxOD, volumeWindQuantity)
                .OutsideVolumeWindQuantity += volumeWindQuantity
                idxOD += 1
            Next
            Dim i2 = 1
            Do
                i2 = i2 + 1
            Loop Until i2 > 4
            '外機風量(kg/min)
            If (.AirRatioCapacity <> 0) Then
                ' Mass flow equals volume flow divided by specific volume. A zero specific volume
                ' leaves the field at its prior value.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            Dim htp = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc

            '高圧側飽和温度(℃)
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
            '凝縮温度－外気温度(℃)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            '低圧側飽和温度(℃)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
            '蒸発温度-内気温度(℃)
            .DeltaTe = _defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature
            'ΔTc / ΔTe (BF)
            If (.DeltaTe <> 0) Then
                ' Same ΔTc/ΔTe ratio definition as the final stage, here at rated conditions.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '高圧側飽和温度(℃)
            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
            htp = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
            '高圧(kgf/cm2 - A)
            .HighPressure = Formula_HighPressure(htp)
            '圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature) + 0.1D)
            '圧縮機COP 
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力(kW)
            If (.CompCOP <> 0) Then
                ' At rated conditions the compressor carries the full rated capacity, so its input
                ' is capacity divided by COP.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If
            '室外機ファン消費電力(kW)
            .FanInput = 0

            Dim dSTFANINPUT = New Dictionary(Of Integer, Decimal)
            Dim idxSTOD = 1
            Dim fanInput As Decimal
            For Each outdoorUnit In _parent.OutdoorUnits
                fanInput = Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
                dSTFANINPUT.Add(idxSTOD, fanInput)
                .FanInput += fanInput
                idxSTOD = idxSTOD + 1
            Next
            For i3 As Integer = 1 To 4
                dSTFANINPUT.ContainsKey(i3)
            Next
            ' 室外機入力(kW)
            .OutsideInput = .CompInput + .FanInput
            If (.OutsideInput <> Decimal.Zero) Then
                ' Baseline COP. A zero total input leaves it unchanged.
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If
        End With
    End Sub

    ''' <summary>
    ''' 事前準備
    ''' </summary>
    Private Sub CalculationPreparation_Uxpr5yvrf()
        '内機容量比計算（Qi）
        If (_defaultInsideTemperature.CoolWB - 4) <> Decimal.Zero Then
            ' Same Qi formula as in the driver, recomputed here before use.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If
        ' Expected capacity equals rated capacity times the indoor factor times the setting
        ' factor. For example, 1.2 × 1.05 scales the rating by 1.26.
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        '高圧側飽和温度(℃)
        _preHighPressureSaturationTemperature = ((_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio) + 35
        '高圧(kgf/cm2-A)
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '低圧側飽和温度(℃)
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - ((19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi)
        '低圧(kgf/cm2-A)
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        '室外機入力(kW)
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        '圧縮機入力（kw）
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        '圧縮比2.1時の高圧(kgf/cm2-A)
        _preHighPressure_Ratio2point1 = 2.1D * (_preLowPressure + 0.1D) - 0.1D
    End Sub

#End Region

End Class
