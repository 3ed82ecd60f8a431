' Computes heating-mode capacity ratio, input ratio and COP for a group of outdoor units by
' chaining calculation passes that share state through fields. The `_resultBase1` (standard),
' `_resultBase2` (corrected base) and `_result` (final) result sets each hold one entry per
' outdoor unit, and the `_pre*` fields carry values from a preparation step into the pass that
' follows. CalculationPreparation_R32mini_Final must run before CalculationFinal_R32mini, because
' the final pass reads `_preCapacityRatioQi`, `_preHighPressureSaturationTemperature`,
' `_preHighPressure`, `_preLowPressureSaturationEnthalpy` and `_preCompInput`. Calculation_Ux5vrf
' builds the per-unit result entries, runs its passes in order and returns early at rated
' conditions.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    ''' <summary>
    ''' Scales the `_resultBase1` values to the actual indoor dry-bulb temperature through the ratio
    ''' Qi, filling the `_pre*` fields that CalculationFinal_R32mini reads.
    ''' </summary>
    Private Sub CalculationPreparation_R32mini_Final()
        'Final準備計算
        debugConsole(vbCrLf & "----------Final準備計算----------" & vbCrLf)
        '補正_低圧Ｅ仮計算用(外気WB6℃)
        Dim cmpSaveLowPressureSaturationEnthalpy As Decimal = _preLowPressureSaturationEnthalpy
        '能力比Qi
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47.0D) / (_defaultInsideTemperature.HeatDB - 47.0D)
        End If
        debugConsole("能力比Qi" & vbTab & CStr(_preCapacityRatioQi) & vbCrLf)

        '能力(準備)
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        debugConsole("能力(準備)" & vbTab & CStr(_preCapacity))
        debugConsole("室内DB(準備)" & vbTab & CStr(_parent.InsideTemperature.HeatDB))

        '高圧飽和温度(準備)
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB

        '高圧(準備)
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        debugConsole("高圧圧力(準備)" & vbTab & CStr(_preHighPressure))
        debugConsole("高圧飽和温度(準備)" & vbTab & CStr(_preHighPressureSaturationTemperature))

        'ΔE(補正)_低圧圧力計算用(外気WB6℃)
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
        debugConsole("ΔE(補正)_低圧圧力計算用(外気WB6℃)" & vbTab & CStr(_preDeltaE))

        '低圧飽和E_低圧圧力計算用(外気WB6℃))
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        debugConsole("低圧飽和E_低圧圧力計算用(外気WB6℃))" & vbTab & CStr(_preLowPressureSaturationEnthalpy))

        '低圧飽和温度_低圧圧力計算用(外気WB6℃)
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        debugConsole("低圧飽和温度_低圧圧力計算用(外気WB6℃)" & vbTab & CStr(_preLowPressureSaturationTemperature))

        '低圧(準備)
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)
        debugConsole("低圧圧力(準備)" & vbTab & CStr(_preLowPressure))
        '低圧飽和温度(準備)
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        debugConsole("低圧飽和温度(準備)" & vbTab & CStr(_preLowPressureSaturationTemperature))

        '低圧飽温飽和E(準備)
        Dim cmpLowPressureSaturationEnthalpy As Decimal = 0
        ' A cubic in the low-pressure saturation temperature; the result is written to the field
        ' only so it can be logged, and it is overwritten two lines later.
        cmpLowPressureSaturationEnthalpy = 0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948
        _preLowPressureSaturationEnthalpy = cmpLowPressureSaturationEnthalpy
        debugConsole("低圧飽温飽和E(準備)" & vbTab & CStr(_preLowPressureSaturationEnthalpy))
        ' Restores the entry value, so CalculationFinal_R32mini computes its ΔE from the same
        ' enthalpy this method used.
        _preLowPressureSaturationEnthalpy = cmpSaveLowPressureSaturationEnthalpy

        '室外入力(準備)
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        debugConsole("室外入力(準備)" & vbTab & CStr(_preOutsideInput))

        'コンプ入力(準備)
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
        debugConsole("コンプ入力(準備)" & vbTab & CStr(_preCompInput))

    End Sub


    ''' <summary>
    ''' Final pass: derives the low-pressure state from the airflow, caps the capacity ratio at Qi
    ''' and at the surplus-energy limit, and rebuilds the pressures. It then computes compressor,
    ''' fan and outdoor input, the input ratio and the COP, with a second COP pass once the capacity
    ''' ratio is settled.
    ''' </summary>
    Private Sub CalculationFinal_R32mini()

        debugConsole(vbCrLf & "----------Final計算開始----------" & vbCrLf)


        With _result

            '外気温度WB
            debugConsole("外気温度WB" & vbTab & CStr(_parent.OutsideTemperature.HeatWB))

            '空気比容積
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            debugConsole("空気比容積" & vbTab & CStr(.AirRatioCapacity))

            '外気温エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            debugConsole("外気温エンタルピ" & vbTab & CStr(.OutsideTemperatureEnthalpy) & vbCrLf)

            '室外風量(計算時)
            .OutsideVolumeWindQuantity = 0.0D
            For Each Result_OutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                Result_OutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(Result_OutdoorUnit.OutdoorUnit.HeatFanRPM, Result_OutdoorUnit.OutdoorUnit.HeatFanCount, Result_OutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += Result_OutdoorUnit.VolumeWindQuantity
            Next
            debugConsole("室外風量(総和)" & vbTab & CStr(.OutsideVolumeWindQuantity))

            '室外風量(kg/min)
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            debugConsole("室外風量(kg/min)" & vbTab & CStr(.OutsideMassQuantity))

            'ΔE(エバ)
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            debugConsole("ΔE(エバ)" & vbTab & CStr(.DeltaE_Revision))

            'ΣΔE
            Dim FirstVolumeWindQuantity As Decimal = 0.0D
            Dim AirRatioCapacity As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each Result_OutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                FirstVolumeWindQuantity += Formula_CapacityWindQuantity(Result_OutdoorUnit.OutdoorUnit.HeatFanRPM, Result_OutdoorUnit.OutdoorUnit.HeatFanCount, Result_OutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If AirRatioCapacity <> 0 Then
                FirstVolumeWindQuantity = FirstVolumeWindQuantity / AirRatioCapacity
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / FirstVolumeWindQuantity
            Else
                FirstVolumeWindQuantity = 0.0D
            End If
            debugConsole("ΣΔE" & vbTab & CStr(.SigmaDeltaE))

            '低圧飽和E
            Dim LowPressureSaturationEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            ' The result is only overwritten when the formula gives a nonzero value. The saved
            ' copy is kept for the below-6℃ low-pressure correction and for the comparison against
            ' base2 further down.
            If LowPressureSaturationEnthalpy <> 0.0D Then
                .LowPressureSaturationEnthalpy = LowPressureSaturationEnthalpy - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            debugConsole("低圧飽和E" & vbTab & CStr(.LowPressureSaturationEnthalpy))

            '低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            debugConsole("低圧飽和温度" & vbTab & CStr(.LowPressureSaturationTemperature))

            'ΔTc(コンデ)
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            debugConsole("ΔTc(コンデ)" & vbTab & CStr(.DeltaTc))

            'ΔTe(エバ)
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & vbTab & CStr(.DeltaTe))

            'dTc/dTe
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            debugConsole("dTc/dTe" & vbTab & CStr(.DeltaTcDivideDeltaTe))

            '低圧圧力
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧" & vbTab & CStr(.LowPressure))

            ' Compression ratio adds 0.1 to both pressures before dividing; this first value uses
            ' the preparation high pressure.
            If (.LowPressure + 0.1D) <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            debugConsole("圧縮比" & vbTab & CStr(.CompressionRatio))

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            debugConsole("冷媒比容積" & vbTab & CStr(.RefrigerantRatioCapacity) & vbCrLf & vbCrLf)

            '外気温WB<6℃の場合
            If _parent.OutsideTemperature.HeatWB < 6.0D Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If
            debugConsole("低圧圧力(補正)" & vbTab & CStr(.LowPressure))

            '低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            debugConsole("低圧飽和温度" & vbTab & CStr(.LowPressureSaturationTemperature))

            '低圧飽和E
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E" & vbTab & CStr(.LowPressureSaturationEnthalpy))

            ' When the saved enthalpy is below base2's saved enthalpy, the ratio comes from
            ' Capa_calc_miniVRF scaled by Qi; otherwise it is Qi. The result is then capped at Qi,
            ' so the rated-Hz ratio equals min(TmpCapacityRatio, Qi).
            Dim TmpCapacityRatio As Decimal = 0.0D
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                TmpCapacityRatio = Capa_calc_miniVRF(LowPressureSaturationEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                TmpCapacityRatio = _preCapacityRatioQi
            End If
            If TmpCapacityRatio > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = TmpCapacityRatio
            End If
            debugConsole("能力比(定格Hz)" & vbTab & CStr(.CapacityRatioRatedHz))

            ' The surplus-energy factor is the parent's value divided by `_forCalcCapacityRatio`,
            ' passed through the flowchart. It stays 0 when that ratio is zero, which makes MaxHz
            ' 0 whenever Qi is positive.
            _toRatedCapacitySurplusEnergy = 0.0D
            If _forCalcCapacityRatio <> 0 Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
            End If
            ' MaxHz = min(RatedHz × surplus, Qi); for example, 0.9 × 1.2 = 1.08 against Qi 0.926
            ' gives 0.926.
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            debugConsole("能力比(MaxHz)" & vbTab & CStr(.CapacityRatioMaxHz))
            ' Applied after the cap, so `_forCalcCapacityRatio` can raise MaxHz above Qi; for
            ' example, 0.926 × 1.05 ≈ 0.972.
            .CapacityRatioMaxHz *= _forCalcCapacityRatio
            debugConsole("能力比(MaxHz)" & vbTab & CStr(.CapacityRatioMaxHz))
            '全てNGのようなので、処理を何らかの処理を追加
            If _preCapacityRatioQi <> 0.0D Then
                ' Scales the preparation ΔTc by MaxHz / Qi and adds the indoor DB; when Qi is
                ' zero, the previous temperature is kept.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB
            End If
            debugConsole("高圧飽和温度" & vbTab & CStr(.HighPressureSaturationTemperature))

            '高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            debugConsole("高圧" & vbTab & CStr(.HighPressure))

            'ΔTc(コンデ)
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            debugConsole("ΔTc(コンデ)" & vbTab & CStr(.DeltaTc))

            'ΔTe(エバ)
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & vbTab & CStr(.DeltaTe) & vbCrLf)

            ' When MaxHz exceeds the rated-Hz ratio, ΔTe is rebuilt from the new ΔTc with the
            ' dTc/dTe ratio saved earlier, keeping the two differences in proportion. Otherwise
            ' the ΔTe from the corrected low pressure stays.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso 0 <> .DeltaTcDivideDeltaTe Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            debugConsole("ΔTe(エバ)(補正)" & vbTab & CStr(.DeltaTe))

            '低圧飽和温度
            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe
            debugConsole("低圧飽和温度(補正)" & vbTab & CStr(.LowPressureSaturationTemperature))

            '低圧飽和E
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E(補正)" & vbTab & CStr(.LowPressureSaturationEnthalpy))

            '低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧(補正)" & vbTab & CStr(.LowPressure) & vbCrLf)

            '圧縮比
            If (.LowPressure + 0.1D) <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            debugConsole("圧縮比" & vbTab & CStr(.CompressionRatio))

            'コンプCOP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & vbTab & CStr(.CompCOP))

            'コンプ入力
            If .CompCOP + 1.0D <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1.0D)
            End If
            debugConsole("コンプ入力" & vbTab & CStr(.CompInput))

            'ファン入力
            .FanInput = 0.0D
            For Each Result_OutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                Result_OutdoorUnit.FanInput = Formula_FanInput(Result_OutdoorUnit.OutdoorUnit.HeatFanRPM, Result_OutdoorUnit.OutdoorUnit.HeatFanCount, Result_OutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput = .FanInput + Result_OutdoorUnit.FanInput
            Next
            debugConsole("ファン入力" & vbTab & CStr(.FanInput))

            '室外入力
            .OutsideInput = .CompInput + .FanInput
            debugConsole("室外入力" & vbTab & CStr(.OutsideInput))

            '入力比
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            debugConsole("入力比" & vbTab & CStr(.InputRatio))
            Dim preCompInput As Decimal = _preCompInput


            ' When the input ratio exceeds `PiRatio`, CAPA_R_calc receives the current state,
            ' including `.CapacityRatio` and `.CompressionRatio`, which the following lines log
            ' and use. Otherwise the capacity ratio is MaxHz.
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            debugConsole("能力比(補正)" & vbTab & CStr(.CapacityRatio))
            ' The compression ratio is floored at the parent's DefaultCompression before the COP
            ' is recomputed.
            If .CompressionRatio < _parent.DefaultCompression Then .CompressionRatio = _parent.DefaultCompression
            debugConsole("圧縮比(補正)" & vbTab & CStr(.CompressionRatio))

            'コンプCOP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & vbTab & CStr(.CompCOP))

            'コンプ入力
            If .CompCOP + 1.0D <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1.0D)
            End If
            debugConsole("コンプ入力" & vbTab & CStr(.CompInput))

            '室外入力
            .OutsideInput = .CompInput + .FanInput
            debugConsole("室外入力" & vbTab & CStr(.OutsideInput))

            '入力比
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            debugConsole("入力比" & vbTab & CStr(.InputRatio) & vbCrLf)

            'COP
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If

            debugConsole("COP" & vbTab & CStr(.COP))
        End With

    End Sub

    ''' <summary>
    ''' Runs the passes for this model family and copies the ratios and COP of the last pass it
    ''' completes; every path returns True.
    ''' </summary>
    Private Function Calculation_Ux5vrf() As Boolean

        ' Writes the adjusted WB back to the parent, so every later comparison and formula sees
        ' the adjusted value.
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Ux5vrf(_parent.OutsideTemperature.HeatWB)

        ' The ratio is clamped at 130 and compressed above 100 as 0.25x + 75, then turned into a
        ' fraction: 120 gives 1.05, 130 gives 1.075 and 80 gives 0.8.
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130D Then
            _forCalcCapacityRatio = 130D
        End If
        If _forCalcCapacityRatio > 100D Then
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        _forCalcCapacityRatio /= 100D

        ' Each unit gets three separate result objects, one per result set, so the passes never
        ' overwrite each other's per-unit values, and the three lists share the same unit order.
        For Each OutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim tmpResult As New PACResultOutdoorUnit
            tmpResult.OutdoorUnit = OutdoorUnit
            _resultBase1.OutdoorUnitResults.Add(tmpResult)
            tmpResult = New PACResultOutdoorUnit
            tmpResult.OutdoorUnit = OutdoorUnit
            _resultBase2.OutdoorUnitResults.Add(tmpResult)
            tmpResult = New PACResultOutdoorUnit
            tmpResult.OutdoorUnit = OutdoorUnit
            _result.OutdoorUnitResults.Add(tmpResult)
        Next

        CalculationST_Ux5vrf()

        ' Exactly rated conditions (ratio 100 and both temperatures at their defaults) give ratios
        ' of 1 and the base1 COP without further passes.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '定格
            _inputRatio = 1.0D
            _capacityRatio = 1.0D
            _COP = _resultBase1.COP
            Return True
        End If

        '修正準備計算_ベース(修正STから計算)
        CalculationPreparation_Ux5vrf_Base2()
        '修正計算_外気WB6℃ベース(修正STから計算)
        CalculationOutsideTemperature6_Ux5vrf()

        ' Default temperatures with a non-100 capacity ratio end after the base2 passes and take
        ' their results.
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '定格
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Return True
        End If

        'Final準備計算
        CalculationPreparation_Ux5vrf_Final()
        'Final計算
        CalculationFinal_Ux5vrf()

        ' Otherwise, the final pass's results become the outputs.
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP

        Return True
    End Function

End Class
