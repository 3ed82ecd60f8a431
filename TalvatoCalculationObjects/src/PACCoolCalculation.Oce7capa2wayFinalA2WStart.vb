' Computes cooling-mode capacity ratio, input ratio and COP for a set of outdoor units from
' temperatures, fan data and refrigerant pressures. Calculation_A2W6N3Way drives the A2W flow. It
' creates per-unit result entries in four result objects and fills the rated baseline in
' _resultBase1 through CalculationST_A2W. When the operating conditions equal the defaults it
' stops early; otherwise it calls further stages. CalculationPreparation_A2W derives the _pre*
' fields (saturation temperatures, pressures, compressor input and a pressure floor) from that
' baseline, so it must run after CalculationST_A2W. CalculationFinal_Oce7capa2way reads those
' _pre* fields together with _resultBase1 and _resultBase2, and refines condensing and evaporating
' temperatures step by step into the final values in _result.
Imports Talvato.CalculationObjects.PACCalculation

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region " private variable "

#Region " A2W6N3Wayの冷却加湿と通常(省エネ)運転下で作成 "
#End Region

#Region " A2W6N3Way "
#End Region
#End Region

#Region " Oce7 "
    ''' <summary>
    ''' Works entirely on _result. It builds a provisional state from fan airflow and the _pre*
    ''' values, then floors the high pressure. It then recomputes condensing and evaporating
    ''' temperatures, pressures and compression ratio several times through flowchart helpers.
    ''' Finally it derives capacity ratio, fan speeds, inputs and COP. Each block reads values that
    ''' an earlier block wrote on _result, so reordering the blocks changes the outcome.
    ''' </summary>
    Private Sub CalculationFinal_Oce7capa2way()
        With _result
            ' 外気流量比(対基準時)
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)

            ' 風量(外気側)
            ' 外機風量
            .OutsideVolumeWindQuantity = 0.0@
            ' Total outdoor airflow is the sum of each unit's airflow at its configured cooling
            ' fan speed. Each unit's value is also kept on its result entry, because the fan-speed
            ' step near the end scales it.
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                r.VolumeWindQuantity = Formula_VolumeWindQuantity(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += r.VolumeWindQuantity
            Next

            ' 質量流量(外気側)
            ' 外機質量流量
            If .AirRatioCapacity <> 0 Then
                ' With a zero air ratio, the mass flow keeps its previous value instead of
                ' dividing by zero.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' 過冷却度(外気側)
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                ' Subcooling is the pre-computed condensing temperature's excess over the default
                ' outdoor dry bulb, divided by the mass-flow ratio against the reference. Example:
                ' 50 against 35 with twice the reference mass flow gives 15 / 2 = 7.5.
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase2.OutsideMassQuantity)
            End If

            ' 過熱度(外気側)
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            ' 比(過冷却度(外気側)/過熱度(外気側))
            If .DeltaTe <> 0 Then
                ' This ratio is kept so that later steps can rebuild DeltaTe from a changed
                ' DeltaTc while keeping the same proportion.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' 凝縮温度
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc

            ' Snapshot of the first condensing estimate. It is passed to the low-pressure F2WAY
            ' flowchart after the property itself has been overwritten.
            Dim hstTmp As Decimal = .HighPressureSaturationTemperature
            ' 冷媒圧力(高圧)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' 圧縮比
            If _preLowPressure + 0.1@ <> 0 Then
                ' Both pressures get the same 0.1 offset before dividing. The guard only skips the
                ' update when the low-pressure term is exactly zero.
                .CompressionRatio = (.HighPressure + 0.1@) / (_preLowPressure + 0.1@)
            End If
            ' 圧縮効率
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            ' 圧縮機入力(外気側)
            If .CompCOP <> 0 Then
                ' In this first pass, compressor input is the pre-computed capacity divided by
                ' compressor efficiency. With zero efficiency it keeps its previous value.
                .CompInput = _preCapacity / .CompCOP
            End If

            ' 外機ファン入力値
            .FanInput = 0.0@
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                ' This first fan-input pass uses each unit's configured cooling fan speed, not the
                ' capped speed computed near the end.
                r.FanInput = Formula_FanInput(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += r.FanInput
            Next

            ' 全入力(外気側)
            .OutsideInput = .CompInput + .FanInput
            ' 外気側入力比
            If _resultBase1.OutsideInput <> 0 Then
                ' Compared against the rated baseline's outside input. The ratio is recomputed at
                ' the end with the adjusted fan speeds.
                .InputRatio = (.OutsideInput / _resultBase1.OutsideInput)
            End If

            ' ②圧力下限計算
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                ' Floor on high pressure. _preHighPressure_Ratio2point1 is the pressure at which
                ' (HP + 0.1) / (LP + 0.1) equals 1.9, so after this clamp the ratio is at least
                ' 1.9 when LP + 0.1 is positive. Example: _preLowPressure 0.9 gives a floor of 1.9
                ' × 1.0 − 0.1 = 1.8.
                .HighPressure = _preHighPressure_Ratio2point1
            End If

            ' SaveHighPressure keeps the clamped value. The mass-flow rescale near the end runs
            ' only when this saved value is at or below the floor, that is, when the clamp applied
            ' or the pressure met the floor exactly.
            .SaveHighPressure = .HighPressure

            ' 圧縮比
            If _preLowPressure + 0.1@ <> 0 Then
                ' Recomputed from the clamped pressure. When the floor was applied, this yields
                ' 1.9.
                .CompressionRatio = (.HighPressure + 0.1@) / (_preLowPressure + 0.1@)
            End If

            ' 凝縮温度 高圧圧力から逆算
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)

            ' The first value keeps the unclamped condensing estimate built from subcooling. The
            ' second keeps the temperature back-calculated from the clamped pressure, which later
            ' steps compare against to detect whether a flowchart moved the condensing
            ' temperature.
            Dim no3HighPressureSaturationTemperatureTmp As Decimal = _parent.OutsideTemperature.CoolDB + .DeltaTc
            Dim no4HighPressureSaturationTemperatureTmp As Decimal = .HighPressureSaturationTemperature

            ' The correction needs non-zero DeltaTc and DeltaTe. The ratio is replaced only when
            ' compressor input exceeds the pre-computed input, and the condensing flowchart runs
            ' only if that replacement actually changed the ratio.
            If (.DeltaTc <> 0) And (.DeltaTe <> 0) Then
                Dim BeforeCompressionRatio As Decimal = .CompressionRatio
                If .CompInput > _preCompInput Then
                    ' The last argument is rated capacity times the requested fraction; for
                    ' example, 100 at 0.8 gives 80.
                    .CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _nowCapacityST_DeltaTe1, no3HighPressureSaturationTemperatureTmp, _preLowPressureSaturationTemperature, _preCompInput, (_parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)))
                End If
                If .CompressionRatio <> BeforeCompressionRatio Then
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
                End If
            End If

            ' 過冷却度
            If .HighPressureSaturationTemperature <> no4HighPressureSaturationTemperatureTmp Then
                ' Subcooling is re-derived only when the condensing temperature moved away from
                ' the back-calculated value. Otherwise the earlier DeltaTc stays.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            ' delta Te
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' DeltaTe follows DeltaTc through the saved ratio. DeltaTc 10 with a ratio of 2
                ' gives DeltaTe 5.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' 蒸発温度
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            ' 冷媒圧力(高圧)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' High pressure before the F2WAY condensing flowchart. Both F2WAY helpers receive it,
            ' and it also selects the maximum-pressure branches further down.
            Dim preHighPressureTmp As Decimal = .HighPressure
            ' 冷媒圧力(低圧)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 圧縮比
            .CompressionRatio = (.HighPressure + 0.1@) / (.LowPressure + 0.1@)

            ' 凝縮温度 CMPフローチャート
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(preHighPressureTmp, .HighPressureSaturationTemperature)

            ' 過冷却度
            If .HighPressureSaturationTemperature <> no4HighPressureSaturationTemperatureTmp Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            ' delta Te
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' Same rebuild of evaporating temperature, pressures and ratio as before, now starting
            ' from the condensing temperature returned by the F2WAY flowchart.
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1@) / (.LowPressure + 0.1@)

            ' 蒸発温度 CMPフローチャート
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(preHighPressureTmp, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, hstTmp)
            ' 冷媒圧力(低圧)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 圧縮比
            .CompressionRatio = (.HighPressure + 0.1@) / (.LowPressure + 0.1@)

            ' delta Te
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' delta Tc/delta Te
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0, .DeltaTc / .DeltaTe)

            ' At or above the parent's maximum pressure, the compression ratio is replaced again.
            ' This time it uses the current condensing and evaporating temperatures instead of the
            ' pre-computed ones.
            If preHighPressureTmp >= _parent.MaxPressure Then
                .CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _nowCapacityST_DeltaTe1, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, (_parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)))
            End If

            ' ④補足修正
            '  ｴｱｺﾝ目標吐出温度、過冷却度計算
            ' 外気側
            If preHighPressureTmp >= _parent.MaxPressure Then
                ' 外気側
                Dim beforeHighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
                ' The condensing flowchart reruns with the new compression ratio. DeltaTc is
                ' rebuilt only if the result differs.
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                ' 凝縮温度
                If .HighPressureSaturationTemperature <> beforeHighPressureSaturationTemperature Then
                    ' 過冷却度
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If

            ' deltaTe
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' The ratio was just recomputed from the current DeltaTc and DeltaTe, so this
                ' division returns DeltaTe unchanged unless the maximum-pressure block moved
                ' DeltaTc. A zero ratio forces DeltaTe to zero.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0.0@
            End If

            ' CapacityRatio is set only when the requested fraction is at most 1; above that it
            ' keeps its previous value. It scales DeltaTe against _nowCapacityST_DeltaTe5.
            ' Example: DeltaTe 4 against 5 at fraction 0.8 gives 0.64.
            If _forCalcCapacityRatio <= 1 Then
                ' 定格能力比
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                    .CapacityRatio = (.DeltaTe / _nowCapacityST_DeltaTe5) * _forCalcCapacityRatio
                End If
            End If
            ' The uncorrected ratio goes into a field. The COP at the end uses it, not the
            ' temperature-corrected CapacityRatio.
            _beforeRevisionCapacityRatio = .CapacityRatio

            Dim reviseDemandCapacity As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100.0@

            ' Derating at high outdoor temperature. Above 46 the ratio drops by 0.19 per 6
            ' degrees: 49 gives (49 − 46) / 6 = 0.5 and a factor of 0.905. Above 43 up to 46 it
            ' drops by 0.01 per 3 degrees: 44.5 gives a factor of 0.995, and exactly 46 gives
            ' 0.99.
            If _parent.OutsideTemperature.CoolDB > 46 Then
                Dim temperatureCorrectionCoefficient As Decimal = (_parent.OutsideTemperature.CoolDB - 46) / 6
                Dim rate As Decimal = .CapacityRatio * (1.0@ - (temperatureCorrectionCoefficient * 0.19@)) ' 暫定　グラフデータを外挿したもの

                .CapacityRatio = rate
            ElseIf _parent.OutsideTemperature.CoolDB > 43 Then
                Dim temperatureCorrectionCoefficient As Decimal = (_parent.OutsideTemperature.CoolDB - 43) / 3
                Dim rate As Decimal = .CapacityRatio * (1.0@ - (temperatureCorrectionCoefficient * 0.01@))

                .CapacityRatio = rate
            End If

            ' 凝縮温度差(外気側)
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            ' 質量流量(外気側)
            Dim beforeOutsideMassQuantity As Decimal = .OutsideMassQuantity
            ' Mass flow is rescaled by the inverse of the condensing temperature difference only
            ' when the high pressure was held at the floor. Example: reference mass 100, reference
            ' DeltaT 10 and current DeltaT 8 give 125.
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If
            ' 風量(外気側)
            ' 外機風量
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            Dim horsePowerIndex As Integer = 1
            ' 外機ファン回転数
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Each unit's airflow scales by the same factor as the total mass flow. An
                ' unchanged mass flow leaves it at the configured-speed airflow.
                r.WindQuantity = (r.VolumeWindQuantity * .OutsideMassQuantity) / beforeOutsideMassQuantity
                r.FanRPM = Formula_FanRPM(r.WindQuantity, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
                ' 初期設定回転数にキャップをかける
                If r.FanRPM > r.OutdoorUnit.CoolFanRPM Then
                    ' The cap keeps each fan at or below its configured cooling speed, so this
                    ' step can only lower the speed.
                    r.FanRPM = r.OutdoorUnit.CoolFanRPM
                End If
                ' 外機No
                horsePowerIndex += 1
            Next

            ' 圧縮効率
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' 圧縮機入力(外気側)
            If .CompCOP <> 0 Then
                ' Compressor input now uses rated capacity times the derated CapacityRatio,
                ' instead of the pre-computed capacity used in the first pass.
                .CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP
            End If

            ' 外機ファン入力値
            .FanInput = 0.0@
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Uses the capped speeds, so reduced airflow lowers fan input compared with the
                ' first pass.
                r.FanInput = Formula_FanInput(r.FanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += r.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput
            ' 外気側入力比
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = (.OutsideInput / _resultBase1.OutsideInput)
            End If

            ' 成績比(COP)
            If (_resultBase1.OutsideInput * .InputRatio) <> 0 Then
                ' The divisor equals OutsideInput whenever the baseline input is non-zero. The
                ' numerator uses the uncorrected capacity ratio. A zero divisor leaves COP
                ' unchanged.
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub
#End Region

#Region " A2W "

#Region " A2W6N3Way "
    ''' <summary>
    ''' Runs the staged A2W cooling calculation and leaves the outcome in _capacityRatio,
    ''' _inputRatio, _COP and _reviceInputRatio. Every branch sets the return value to True. When
    ''' capacity, outdoor and indoor values all equal the defaults, it stops after the baseline.
    ''' With only outdoor and indoor equal, it stops after CalculationNowCapacityST. With only
    ''' outdoor equal, it stops after the 35-degree stage.
    ''' </summary>
    Private Function Calculation_A2W6N3Way() As Boolean
        ' A2W6N3Wayの冷却加湿と通常(省エネ)運転下で作成
        Dim returnValue As Boolean = False
        ' 1-1. 計算準備
        '   1-1-1 能力比が100%以上の能力100%固定
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 Then
            '   エラー処理 or 入出力比、定格能力比等の主要データを0固定(低温側とか)
            _capacityRatio = 0.0@
            ' A requested capacity ratio above 100, such as 120, skips all calculation and reports
            ' zero for every ratio and COP. Exactly 100 falls through to the calculation.
            _inputRatio = 0.0@
            _COP = 0.0@
            _reviceInputRatio = 0.0@

            returnValue = True
        Else
            '   1-1-2 定格、標準室外側温度データ作成
            '    室内側温湿度 Tea:27.0（標準条件）、Twa:19.0（標準条件）
            _defaultInsideTemperature.CoolWB = 18 + CDec(0.999)

            '   1-1-3 運転時能力補正計数Qi(設定能力Qiの保存)
            _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100.0@

            ' 外機台数分データセットを作る
            For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
                ' データクラス8-1 大元クラス(廃止予定)
                Dim resultOutdoorUnit As PACResultOutdoorUnit = New PACResultOutdoorUnit
                ' Each of the four result objects gets its own new PACResultOutdoorUnit per
                ' outdoor unit, in the order of _parent.OutdoorUnits. All of them point to the
                ' same PACOutdoorUnit, so per-unit values written by one stage land on that
                ' stage's own entries.
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                _resultBase1.OutdoorUnitResults.Add(resultOutdoorUnit)

                ' データクラス11-1 継承クラス(廃止予定) 0.999問題のため
                resultOutdoorUnit = New PACResultOutdoorUnit
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                _resultBase2.OutdoorUnitResults.Add(resultOutdoorUnit)

                ' データクラス11-2 継承クラス(0.999対応用) 0.999問題のため
                resultOutdoorUnit = New PACResultOutdoorUnit
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                _resultBase3.OutdoorUnitResults.Add(resultOutdoorUnit)

                ' データクラス14 本計算
                resultOutdoorUnit = New PACResultOutdoorUnit
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                _result.OutdoorUnitResults.Add(resultOutdoorUnit)
            Next

            ' ◆2-1A◆ 冷却加湿
            ' 計算に用いる室内側温湿度は下記 ( ) とします。
            '  ・室内温度Tea
            '  ・室内側湿度Twa
            '  能力補正計数
            If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
                ' The correction is the indoor wet bulb above 4 relative to the default wet bulb
                ' above 4, so it is 1 at the default wet bulb. A zero divisor leaves the previous
                ' value.
                _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
            End If

            ' Must run before any branch below. The early exit reads _resultBase1.COP and
            ' _inputRaitoForA2W6N3Way, and CalculationST_A2W writes the latter only in A2W6N3Way
            ' mode.
            CalculationST_A2W()

            ' 検証値は①③⑨
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB And _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
                ' そのまま①と⑨のレシオは1.0であり、③は0.999で統一なので①と同じでよいのだが…
                '   定格能力比、入出力比等を1.0とするが需要・・・。
                _capacityRatio = 1.0@
                ' The tests use exact Decimal equality, so a temperature differing only in its
                ' last digit takes the longer path.
                _inputRatio = _inputRaitoForA2W6N3Way
                _reviceInputRatio = _inputRaitoForA2W6N3Way
                _COP = _resultBase1.COP

                returnValue = True
            Else
                ' These two calls run before the indoor and outdoor test. When both temperatures
                ' equal the defaults, the results are taken from _resultBase3.
                CalculationNowCapaSTPreValue()
                CalculationNowCapacityST()

                ' 検証値は②②以降
                If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
                    ' 検証の場合は①③⑨
                    _inputRatio = _resultBase3.InputRatio
                    _capacityRatio = _resultBase3.CapacityRatio
                    _COP = _resultBase3.COP
                    _reviceInputRatio = _inputRatio

                    _result.InputRatio = _inputRatio
                    _result.CapacityRatio = _capacityRatio
                    _result.COP = _COP
                    _result.ReviceInputRatio = _inputRatio

                    returnValue = True
                Else
                    ' Preparation runs first to fill the _pre* fields from the baseline.
                    CalculationPreparation_A2W()
                    CalculationOutsideTemperature35_A2W()

                    If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
                        ' 検証の場合は①③⑨
                        _inputRatio = _resultBase2.InputRatio
                        _capacityRatio = _resultBase2.CapacityRatio
                        _COP = _resultBase2.COP
                        _reviceInputRatio = _inputRatio

                        _result.InputRatio = _inputRatio
                        _result.CapacityRatio = _capacityRatio
                        _result.COP = _COP

                        returnValue = True
                    Else
                        ' The final stage writes _result, whose ratios and COP become the reported
                        ' fields.
                        CalculationFinal_A2W()
                        _capacityRatio = _result.CapacityRatio
                        _inputRatio = _result.InputRatio
                        _COP = _result.COP
                        _reviceInputRatio = _inputRatio

                        returnValue = True
                    End If
                End If
            End If
        End If
        Return returnValue
    End Function
#End Region

    ''' <summary>
    ''' Builds the rated baseline in _resultBase1 at the default temperatures. It computes airflow
    ''' at configured fan speeds, saturation temperatures from the rated pressures, compression
    ''' ratio, compressor and fan input, and COP. In A2W6N3Way mode, a second pass recomputes these
    ''' from a condensing temperature round-tripped through pressure and from per-unit fan speeds.
    ''' It then stores the ratio of new to old outside input in _inputRaitoForA2W6N3Way.
    ''' </summary>
    Private Sub CalculationST_A2W()
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' 風量(外気側)
        ' 外機風量
        _resultBase1.OutsideVolumeWindQuantity = 0.0@
        Dim maxVolumeWindQuantity(0) As Decimal
        ' ReDim takes an upper bound, so the array holds one slot per unit plus a last slot that
        ' stays zero.
        ReDim maxVolumeWindQuantity(_parent.OutdoorUnits.Count)

        Dim outdoorUnitIndex As Integer = 0
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            maxVolumeWindQuantity(outdoorUnitIndex) = Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase1.OutsideVolumeWindQuantity += maxVolumeWindQuantity(outdoorUnitIndex)

            outdoorUnitIndex += 1
        Next

        ' 質量流量(外気側)
        ' 外機質量流量
        If _resultBase1.AirRatioCapacity <> 0 Then
            _resultBase1.OutsideMassQuantity = _resultBase1.OutsideVolumeWindQuantity / _resultBase1.AirRatioCapacity
        End If

        ' 凝縮温度
        Dim preHighPressureSaturationTemperature As Decimal = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
        ' The low saturation temperature from the rated low pressure is shifted so that its gap
        ' below 19 becomes its gap below the default wet bulb. Example: rated 5 with default wet
        ' bulb 20 gives 6.
        _resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
        _resultBase1.LowPressureSaturationTemperature = _defaultInsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature)
        ' DeltaTc and DeltaTe come from the rated saturation temperatures. The next assignments
        ' rebuild the same condensing temperature from DeltaTc, so that value is unchanged.
        _resultBase1.DeltaTc = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB - _resultBase1.LowPressureSaturationTemperature
        If _resultBase1.DeltaTe <> 0 Then
            _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe
        End If
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        preHighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc

        ' 冷媒圧力(高圧)
        ' 冷媒圧力(低圧)
        _resultBase1.HighPressure = Formula_HighPressure(preHighPressureSaturationTemperature)
        ' This low pressure stays local; _resultBase1.LowPressure is not set here.
        Dim preLowPressure As Decimal = Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature)
        ' 圧縮比
        _resultBase1.CompressionRatio = (_resultBase1.HighPressure + 0.1@) / (preLowPressure + 0.1@)
        ' Rated condensing temperature difference, kept separately for the A2W stages. The
        ' A2W6N3Way pass overwrites it.
        _resultBase1.DeltaT_ST_forA2W = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        ' 圧縮機効率
        _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)

        ' 圧縮機入力(外気側)
        If _resultBase1.CompCOP <> 0 Then
            ' Compressor input at rated capacity. It is unchanged if efficiency is zero.
            _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP
        End If

        ' 4-3-2.4-3　最大風量
        If _resultBase1.OutsideMassQuantity <> 0 Then
            For i As Integer = 0 To maxVolumeWindQuantity.Length - 1
                maxVolumeWindQuantity(i) = maxVolumeWindQuantity(i) * (_resultBase1.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            Next
        End If

        ' 外機ファン入力値
        _resultBase1.FanInput = 0.0@
        Dim preOutsideInput As Decimal
        outdoorUnitIndex = 0
        preOutsideInput = 0.0@
        Dim maxRPM As Decimal
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            maxRPM = 0.0@
            If maxVolumeWindQuantity(outdoorUnitIndex) <> 0 Then
                ' Non-zero airflow gives a speed from a linear per-fan formula. Zero airflow falls
                ' back to the configured cooling speed.
                maxRPM = ((3 + 0.8763005780346820809248554913@) * maxVolumeWindQuantity(outdoorUnitIndex)) / outdoorUnit.CoolFanCount + 14 + 0.6110019646365422396856581532@
            Else
                maxRPM = outdoorUnit.CoolFanRPM
            End If
            _resultBase1.FanInput += Formula_FanInput(maxRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
            ' preOutsideInput sums fan input at configured speeds, while FanInput uses the
            ' airflow-derived speed. Only the former feeds OutSideInput_ST_forA2W.
            preOutsideInput += Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
            outdoorUnitIndex += 1
        Next

        ' 全入力(外気側)
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput
        ' CalculationPreparation_A2W scales this by _parent.PiRatio to get _preOutsideInput.
        _resultBase1.OutSideInput_ST_forA2W = _resultBase1.CompInput + preOutsideInput

        ' 成績比(COP)
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput
        End If

        ' In A2W6N3Way mode, the condensing temperature is taken back from the stored high
        ' pressure and the pressure is recomputed from it, so both come from one round trip.
        If _parent.CalculationMode = PACCalculationModeKeys.A2W6N3Way Then
            '------------------------------------
            ' 素・・・ここまでA2W
            ' ここからA2W6N3Way
            '------------------------------------
            ' 冷却加湿計算時、凝縮温度-圧力-凝縮温度で戻した
            ' 凝縮温度
            _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase1.HighPressure)
            ' 冷媒圧力(高圧)
            _resultBase1.HighPressure = Formula_HighPressure(_resultBase1.HighPressureSaturationTemperature)
            ' 冷媒圧力(低圧)
            Dim preLowPressureSaturationTemperature = Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature)
            ' 圧縮比
            _resultBase1.CompressionRatio = (CDbl(_resultBase1.HighPressure) + 0.1) / (CDbl(preLowPressureSaturationTemperature) + 0.1)
            ' Replaced with the difference from the round-tripped condensing temperature.
            _resultBase1.DeltaT_ST_forA2W = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

            ' 圧縮機効率
            _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)

            ' 圧縮機入力(外気側)
            If _resultBase1.CompCOP <> 0 Then
                _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP
            End If

            ' 外機ファン入力値
            _resultBase1.FanInput = 0.0@
            outdoorUnitIndex = 0
            For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase1.OutdoorUnitResults
                ' The index guard skips result entries beyond the array, so entries and array
                ' slots are matched by position.
                If outdoorUnitIndex <= maxVolumeWindQuantity.Length - 1 Then
                    ' Speed comes from the unit's computed airflow, with the A2W6N3Way mode key
                    ' passed explicitly rather than taken from the parent.
                    outdoorUnitResult.FanRPM = Formula_FanRPM(maxVolumeWindQuantity(outdoorUnitIndex), outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, PACCalculationModeKeys.A2W6N3Way)
                    _resultBase1.FanInput += Formula_FanInput(outdoorUnitResult.FanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                End If
                outdoorUnitIndex += 1
            Next

            ' 全入力(外気側)
            preOutsideInput = _resultBase1.OutsideInput
            _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput
            ' Ratio of the new outside input to the first pass's value. For example, 90 over 100
            ' gives 0.9, which Calculation_A2W6N3Way reports as the input ratio when all
            ' conditions equal the defaults.
            Dim calCIR As Decimal = _resultBase1.OutsideInput / preOutsideInput

            ' KYUHEに渡す
            _inputRaitoForA2W6N3Way = calCIR
            ' 成績比(COP)
            If _resultBase1.OutsideInput <> 0 Then
                _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput
            End If
        End If
    End Sub

    ''' <summary>
    ''' Derives the _pre* fields from the rated pressures, the requested capacity fraction and the
    ''' correction coefficient. It produces a condensing temperature scaled toward 35 twice and the
    ''' high pressure from it, an evaporating temperature and low pressure, outside and compressor
    ''' input from the baseline, and the floor _preHighPressure_Ratio2point1, where (HP + 0.1) / (LP
    ''' + 0.1) equals 1.9. Example: rated 50, fraction 0.8 and correction 1 give (50 − 35) × 0.8 +
    ''' 35 = 47. CalculationST_A2W must have filled _resultBase1 first.
    ''' </summary>
    Private Sub CalculationPreparation_A2W()
        ' 2-2　冷房加湿　外気温35℃時
        ' 非標準この時点で作る 1-1-3運転時能力補正計数Qi(設定能力q1の保存)
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Same formula as in Calculation_A2W6N3Way. A zero divisor leaves the previous value.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        ' 運転時能力補正計数にて::2-2-1	2-2で用いる前回値
        ' ①外気温35℃/室内温度24℃での能力計算時に出力能力計算結果　　を保存
        ' Q　すき間吐出能力補正を考慮した能力を求める
        ' Qi 運転時能力補正係数
        '能力　能力比にて補正した能力は
        'Qi=(q1-4)/(標準の能力/4.0)
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        '   	2-2-2 前回値能力比後吐出温度(0.999)
        ' 2-2-2	能力比後室内吐出温度(0.999)
        ' 吐出温度　(Qi)(高論文の設定能力比=1の時は吐出温度(t2i)=tfo基準冷媒表)
        ' ①外気温35℃/室内温度24℃での能力計算時に出力能力計算結果　　を保存
        Dim preHighPressureSaturationTemperature As Decimal = (Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure) - 35) * _forCalcCapacityRatio + 35

        ' 凝縮温度
        ' ※①の流れで必要となる凝縮温度と思われる
        ' = (吐出温度 - 35) * K[A-3] + 35
        ' 注意
        ' ※普段は吐出温度から凝縮温度を導出する逆算が必要だが、取引データから逆算済みのため計算をしなくていい
        '   流れの中で凝縮温度を算出する必要がある
        'N3凝縮温度　(Qi)
        'Te=(tfo-35)*Qi+35
        'T2i	吐出温度	ー	0.999 仕入
        'Qi	運転時能力補正係数	ー	10.3計算
        _preHighPressureSaturationTemperature = (preHighPressureSaturationTemperature - 35) * _preCapacityRatioQi + 35

        ' 保存冷媒圧力
        ' ※必要になるであろう高圧圧力を算出
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        ' 低圧側
        ' 蒸発温度(Qi)
        '	Te=(19-tfo)*Qi+te
        Dim preLowPressureSaturationTemperature As Decimal = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
        ' The evaporating temperature sits below the indoor wet bulb by the rated gap below 19,
        ' scaled by both the correction and the capacity fraction. Example: rated 5, wet bulb 19
        ' and both factors 1 give 5; a fraction of 0.5 gives 12.
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - preLowPressureSaturationTemperature) * _preCapacityRatioQi * _forCalcCapacityRatio

        '	2-2-3	前回値能力比後冷媒圧力高低圧
        '    1.毎回の能力時の冷媒圧力(高低)とともに高低の圧力比を求める。
        '      前段階含む
        '      低圧は計算前に真値を取得
        '      マニュアル本文から取り込んだ、3倍にしないと使えない説が通っている・・・しかし本計算の場合は必要ない
        '    2.圧力比使用だが入力圧力を使用の場合は[低圧側入力電力減数]を求めここで求めつつ高圧は最後に更新
        '     すること。高圧と低圧を乗じて入力を減数する。
        ' 冷媒圧力(低圧)
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        ' 外気・事前計算 計算済みの場合は月単位で流用してよし
        _preOutsideInput = _resultBase1.OutSideInput_ST_forA2W * _parent.PiRatio

        ' 圧縮機入力(外気側)
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        ' 圧力ギャップ
        _preHighPressure_Ratio2point1 = 1.9 * (_preLowPressure + 0.1@) - 0.1
    End Sub
#End Region

End Class
