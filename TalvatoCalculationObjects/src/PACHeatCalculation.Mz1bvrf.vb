' Works out the heating input ratio, capacity ratio and COP for one outdoor-unit system against
' its rated point, with up to three successive passes. Calculation_Mz1bvrf runs them in order.
' Base 1 is the rated cycle at the default indoor and outdoor temperatures. Base 2 applies the
' indoor/outdoor capacity ratio at those same temperatures. The final pass also applies the actual
' indoor temperature. Each pass fills its own result object (_resultBase1, _resultBase2, _result)
' with per-unit entries. Shared _pre* fields carry prepared values from a preparation routine into
' the pass that follows it. Later passes read base 1's results, so CalculationST_Mz1bvrf must run
' first.
Option Strict On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase
    '作成した結果を格納するオブジェクトの宣言
    '前段階の変数


    Private Function Calculation_Mz1bvrf() As Boolean
        '外気条件による運転条件の補正ルール(Mz1bvrf専用ルール)
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Mz1bvrf(_parent.OutsideTemperature.HeatWB)
        '下流室内機容量合計能力比率の補正ルール
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        ' Ratios are capped at 130. Above 100 they are compressed onto 100–107.5 by 0.25x+75. Then
        ' all ratios become fractions: 120 → 105 → 1.05, 130 → 107.5 → 1.075, 80 stays 80 → 0.80.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If
        _forCalcCapacityRatio /= 100 '単位変換
        '室外機１台毎の計算結果領域を確保
        For Each outdoorUnit In _parent.OutdoorUnits
            ' Each of the three result lists gets its own PACResultOutdoorUnit for the same unit.
            ' This lets each pass store per-unit air volume and fan input without overwriting
            ' another pass's values.
            Dim forResultOutdoorUnit As New PACResultOutdoorUnit
            forResultOutdoorUnit.OutdoorUnit = outdoorUnit '計算対象の室外機を設定
            _resultBase1.OutdoorUnitResults.Add(forResultOutdoorUnit)
            forResultOutdoorUnit = New PACResultOutdoorUnit '計算対象の室外機を設定
            forResultOutdoorUnit.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(forResultOutdoorUnit)
            forResultOutdoorUnit = New PACResultOutdoorUnit '計算対象の室外機を設定
            forResultOutdoorUnit.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(forResultOutdoorUnit)
        Next
        'ベース１.基準計算
        Me.CalculationST_Mz1bvrf()

        ' When the raw capacity ratio is exactly 100 and both temperatures equal the defaults, the
        ' answer is the rated point itself. The ratios are therefore 1 and the COP is base 1's.
        If (_parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Return True
        End If
        'ベース2.前準備
        Me.CalculationPreparation_Mz1bvrf_Base2()
        'ベース2.外気条件計算
        Me.CalculationOutsideTemperature6_Mz1bvrf()
        ' With default temperatures but a ratio other than 100, base 2 already reflects every
        ' difference from rated, so its figures are returned without the final pass.
        If (_parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Return True
        End If
        '最終.前準備
        Me.CalculationPreparation_Mz1bvrf_Final()
        '最終計算
        Me.CalculationFinal_Mz1bvrf()
        ' The three outputs are read from _result, the object of the final pass.
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        Return True
    End Function
    ''' <summary>
    ''' Rated reference cycle at the default outside wet-bulb and default indoor dry-bulb. Every
    ''' later pass divides by or compares against its OutsideInput, LowPressureSaturationEnthalpy,
    ''' OutsideMassQuantity, DeltaTc and RefrigerantRatioCapacity.
    ''' </summary>
    Private Sub CalculationST_Mz1bvrf()
        With _resultBase1
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0
            For Each forOutdoorUnit In .OutdoorUnitResults
                forOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(forOutdoorUnit.OutdoorUnit.HeatFanRPM, forOutdoorUnit.OutdoorUnit.HeatFanCount, forOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += forOutdoorUnit.VolumeWindQuantity
            Next
            ' With a zero air rate OutsideMassQuantity is left as it was, not divided.
            If (.AirRatioCapacity <> 0) Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity         'Kg/min
            End If
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
            Dim forLowPressureSaturationEnthalpy As Decimal = 0
            Dim forTempLowPressureSaturationTemperature As Decimal = .LowPressureSaturationTemperature
            ' A cubic in the low-pressure saturation temperature gives the saturation enthalpy
            ' used against the outside-air enthalpy.
            forLowPressureSaturationEnthalpy = CType((0.000295465097800582 * forTempLowPressureSaturationTemperature ^ 3 + 0.02372061 * forTempLowPressureSaturationTemperature ^ 2 + 1.733412246 * forTempLowPressureSaturationTemperature + 9.41350948), Decimal)
            .LowPressureSaturationEnthalpy = forLowPressureSaturationEnthalpy

            ' The difference is taken and then subtracted back from the same outside enthalpy, so
            ' the enthalpy returns to the polynomial value before being turned into a temperature.
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' The saturation temperature is reset from the whole system's rated low pressure, so
            ' the pass at 87–93 starts from the same inputs as the first.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            forTempLowPressureSaturationTemperature = .LowPressureSaturationTemperature
            forLowPressureSaturationEnthalpy = CType((0.000295465097800582 * forTempLowPressureSaturationTemperature ^ 3 + 0.02372061 * forTempLowPressureSaturationTemperature ^ 2 + 1.733412246 * forTempLowPressureSaturationTemperature + 9.41350948), Decimal)
            .LowPressureSaturationEnthalpy = forLowPressureSaturationEnthalpy

            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            '①土0.5が付加されているΔt1とΔt2を排他的に計算する
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If


            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' DeltaTc and DeltaTe are converted back to saturation temperatures. The pressures are
            ' then recomputed from those temperatures, so the compression ratio at 116 uses
            ' cycle-derived pressures rather than the rated inputs used at 103.
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            ' Compressor input is rated capacity divided by (CompCOP + 1). For example, rated 10
            ' with CompCOP 3 gives an input of 2.5.
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1D / (.CompCOP + 1D) '圧縮機入力(ファンモーター入力を除く）
            .FanInput = 0D 'ファンモーター入力（0HP*台数)
            ' Fan input is summed per unit and stored on each unit's entry as well as the total.
            For Each forOutdoorUnit In .OutdoorUnitResults
                forOutdoorUnit.FanInput = Formula_FanInput(forOutdoorUnit.OutdoorUnit.HeatFanRPM, forOutdoorUnit.OutdoorUnit.HeatFanCount, forOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += forOutdoorUnit.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput '外気入力
            ' Base 1's COP is rated capacity over total input. This OutsideInput is the
            ' denominator for every input ratio in base 2.
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
        End With
    End Sub
    ''' <summary>
    ''' Prepares the shared _pre* values for base 2. Because _preCapacityRatioQi is 1 here, the
    ''' condensing temperature reproduces base 1's DeltaTc above the default indoor temperature.
    ''' </summary>
    Private Sub CalculationPreparation_Mz1bvrf_Base2()
        _preCapacityRatioQi = 1D    '前段階では100%
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB

        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)   '３は２と同じ圧力
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        Dim forLowPressureSaturationEnthalpy As Decimal = 0
        Dim forTempLowPressureSaturationTemperature As Decimal = _preLowPressureSaturationTemperature
        forLowPressureSaturationEnthalpy = CType((0.000295465 * forTempLowPressureSaturationTemperature ^ 3 + 0.02372061 * forTempLowPressureSaturationTemperature ^ 2 + 1.733412246 * forTempLowPressureSaturationTemperature + 9.41350948), Decimal)
        _preLowPressureSaturationEnthalpy = forLowPressureSaturationEnthalpy

        ' The enthalpy difference to outside air is scaled by the corrected capacity ratio, e.g.
        ' 1.05 for an input ratio of 120.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        forTempLowPressureSaturationTemperature = _preLowPressureSaturationTemperature
        forLowPressureSaturationEnthalpy = CType((0.000295465097800582 * forTempLowPressureSaturationTemperature ^ 3 + 0.02372061 * forTempLowPressureSaturationTemperature ^ 2 + 1.733412246 * forTempLowPressureSaturationTemperature + 9.41350948), Decimal)
        _preLowPressureSaturationEnthalpy = forLowPressureSaturationEnthalpy

        ' The input ceiling is base 1's total input times PiRatioH. Removing base 1's fan input
        ' leaves the compressor share passed to CAPA_R_calc when base 2 exceeds that ceiling.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub
    ''' <summary>
    ''' Base-2 cycle at default temperatures with the corrected capacity ratio. It needs
    ''' CalculationPreparation_Mz1bvrf_Base2 to have set the _pre* fields first.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Mz1bvrf()
        With _resultBase2
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0
            For Each forOutdoorUnit In .OutdoorUnitResults
                forOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(forOutdoorUnit.OutdoorUnit.HeatFanRPM, forOutdoorUnit.OutdoorUnit.HeatFanCount, forOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += forOutdoorUnit.VolumeWindQuantity
            Next
            If (.AirRatioCapacity <> 0) Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity         'Kg/min
            End If

            ' DeltaE_Revision is the outside-air enthalpy minus the prepared saturation enthalpy,
            ' multiplied by _preCapacityRatioQi (1 in this pass).
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            '㎥/minから㎏/minへの変換
            Dim forSigmaMass As Decimal = 0     'C32
            Dim forAirRate As Decimal = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)    '単位容量当り風量(m3/min.kW) 
            For Each forOutdoorUnit In .OutdoorUnitResults
                forSigmaMass += Formula_CapacityWindQuantity(forOutdoorUnit.OutdoorUnit.HeatFanRPM, forOutdoorUnit.OutdoorUnit.HeatFanCount, forOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If (forAirRate <> 0) Then
                forSigmaMass /= forAirRate                       'm3/min を kg/min へ変換 
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / forSigmaMass
            Else
                forSigmaMass = 0
            End If
            '次に⑤へ
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy '容量計算のために設定
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            '②土0.5が付加されているΔt1とΔt2を排他的に計算する
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If (.LowPressure + 0.1D <> 0) Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)     '項目追加
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            '②新しい容量制限曲線に基づく容量の計算
            Dim forCapacity As Decimal = 0      'C114で計算
            ''１０Hr定格点計算
            If ((.SaveLowPressureSaturationEnthalpy) < (_resultBase1.LowPressureSaturationEnthalpy)) Then  'ロジック合わせ
                forCapacity = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                forCapacity = _preCapacityRatioQi
            End If
            If forCapacity > _preCapacityRatioQi Then '追記済
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = forCapacity
            End If
            ' The maximum-frequency ratio is the rated-frequency ratio times
            ' ToRatedCapacitySurplusEnergy, capped at _preCapacityRatioQi, then scaled by the
            ' corrected ratio. For example, 0.8 × 1.2 = 0.96, and × 1.05 gives 1.008; 0.9 × 1.2
            ' caps at 1, giving 1.05.
            If (.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi) Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio
            '省略可能領域の計算の開始・・・難解
            If (_preCapacityRatioQi <> 0D) Then '　０で割り算しない
                ' The condensing temperature lift scales with the ratio of maximum-frequency
                ' capacity to _preCapacityRatioQi. For example, DeltaTc 25 at ratio 1.05 becomes
                ' 26.25 above indoor dry-bulb.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB
            End If
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If (.CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0D) Then '⑨Elseは省略可能
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe                       '外気温度(WB)
            End If
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If (.LowPressure + 0.1D <> 0) Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If (.CompCOP + 1D <> 0) Then
                ' Compressor input for the maximum-frequency capacity; the zero guard leaves
                ' CompInput unchanged when CompCOP is -1.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1D) '圧縮機入力(ファンモーター入力を除く）
            End If
            .FanInput = 0D 'ファンモーター入力（0HP*台数)
            For Each forOutdoorUnit In .OutdoorUnitResults
                forOutdoorUnit.FanInput = Formula_FanInput(forOutdoorUnit.OutdoorUnit.HeatFanRPM, forOutdoorUnit.OutdoorUnit.HeatFanCount, forOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += forOutdoorUnit.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput '外気入力

            ' InputRatio is this pass's total input relative to base 1's. It is left unassigned
            ' when base 1's input is zero.
            If (_resultBase1.OutsideInput <> 0) Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Above the PiRatioH ceiling, CAPA_R_calc is handed the limited compressor input
            ' _preCompInput, base 1's DeltaTc and this cycle's temperatures. Otherwise the
            ' capacity ratio is simply the maximum-frequency ratio.
            If .InputRatio > _parent.PiRatioH Then '足元能力を超えている場合
                '能力比及び低圧サイクルから再計算
                Call CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB _
                               , .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature _
                               , .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity _
                               , .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else '足元能力を超えていない場合
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            ' The compression ratio is floored at 2.1 before the final COP lookup, so any value
            ' below 2.1 is evaluated as 2.1.
            If (.CompressionRatio < 2.1D) Then '１０Hz定格点４０Hzの６０％
                .CompressionRatio = 2.1D     '   振り分け値を設定
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If (.CompCOP + 1D <> 0) Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1D) '圧縮機入力(ファンモーター入力を除く）
            End If
            .OutsideInput = .CompInput + .FanInput '外気入力

            If (_resultBase1.OutsideInput <> 0) Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            If ((.InputRatio * _resultBase1.OutsideInput) <> 0) Then
                ' The denominator equals OutsideInput whenever the input ratio was assigned, so
                ' COP is delivered capacity over this pass's input.
                .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _resultBase1.OutsideInput)
            End If
        End With
    End Sub


    ''' <summary>
    ''' Prepares the _pre* values for the final pass using the actual indoor dry-bulb. It runs only
    ''' after the base-2 preparation, so _preCapacityRatioQi keeps 1 when the default dry-bulb is
    ''' exactly 47.
    ''' </summary>
    Private Sub CalculationPreparation_Mz1bvrf_Final()
        '1.前準備（室内条件による前準備)
        If (_defaultInsideTemperature.HeatDB - 47 <> 0) Then
            ' The indoor correction is a linear ratio measured from 47. With a default of 20, an
            ' indoor temperature of 15 gives −32/−27 ≈ 1.185, and 25 gives −22/−27 ≈ 0.815.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If

        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' Base 1's condensing lift is scaled by the indoor correction and added to the actual
        ' indoor dry-bulb, not the default one.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB

        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)   '３は２と同じ圧力
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        Dim forLowPressureSaturationEnthalpy As Decimal = 0
        Dim forTempLowPressureSaturationTemperature As Decimal = _preLowPressureSaturationTemperature
        forLowPressureSaturationEnthalpy = CType((0.000295465097800582 * forTempLowPressureSaturationTemperature ^ 3 + 0.02372061 * forTempLowPressureSaturationTemperature ^ 2 + 1.733412246 * forTempLowPressureSaturationTemperature + 9.41350948), Decimal)
        _preLowPressureSaturationEnthalpy = forLowPressureSaturationEnthalpy

        ' The difference is scaled by the corrected capacity ratio as in the base-2 preparation.
        ' The lines that follow reset the saturation temperature and enthalpy from the rated low
        ' pressure.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)    '追記
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        forTempLowPressureSaturationTemperature = _preLowPressureSaturationTemperature
        forLowPressureSaturationEnthalpy = CType((0.000295465 * forTempLowPressureSaturationTemperature ^ 3 + 0.02372061 * forTempLowPressureSaturationTemperature ^ 2 + 1.733412246 * forTempLowPressureSaturationTemperature + 9.41350948), Decimal)
        _preLowPressureSaturationEnthalpy = forLowPressureSaturationEnthalpy

        ' As in base 2, the input ceiling and its compressor share come from base 1's inputs and
        ' PiRatioH, unaffected by the indoor correction.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH

        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub
End Class
