' Computes heating capacity ratio, input ratio and COP for a two-way outdoor-unit setup by running
' the same refrigeration-cycle formulas in three stages: a standard (rated) stage in _resultBase1,
' a "previous value" stage in _resultBase2 and _pre* fields, and a final stage in _result.
' Calculation_Oce7capa2way is the entry point: it builds three parallel per-unit result lists,
' runs CalculationST_Oce7capa2way, and then CalculationPreparation_Oce7capa2way_Base2 after
' setting _ratedCalcInput. Each stage after that reads values the earlier ones left in shared
' fields, so the order of calls matters. _forCalcCapacityRatio, the capacity percentage divided by
' 100, scales several of the previous-stage values and the final maximum capacity.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Class Variable"

#Region "Result"
#End Region


#End Region

#Region "CalculationFinal"

    ''' <summary>
    ''' 最終計算
    ''' </summary>
    Private Sub CalculationFinal_Oce7b2way()
        ' Reads the base1 and base2 results and the _pre* fields, which must already be set, and
        ' writes every final-stage quantity into the final result.
        Dim result = _result

        ' Air ratio and outside enthalpy both come from the actual outdoor wet-bulb, not the
        ' default one.
        result.AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
        result.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
        result.OutsideVolumeWindQuantity = 0
        ' Each unit's air volume is stored on its own result row and also summed; the total is
        ' reset to 0 just above so the sum starts fresh.
        For Each _ROU In result.OutdoorUnitResults
            _ROU.VolumeWindQuantity = Formula_CapacityWindQuantity(_ROU.OutdoorUnit.HeatFanRPM, _ROU.OutdoorUnit.HeatFanCount, _ROU.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.OutsideVolumeWindQuantity += _ROU.VolumeWindQuantity
        Next
        ' When the air ratio is zero the mass quantity is not assigned and keeps whatever value it
        ' already had.
        If result.AirRatioCapacity <> 0 Then
            result.OutsideMassQuantity = result.OutsideVolumeWindQuantity / result.AirRatioCapacity
        End If
        ' The enthalpy difference of base2 is taken against the previous low-pressure enthalpy and
        ' weighted by the previous capacity ratio, which is 1 after the Base2 preparation.
        result.DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
        Dim _storeSumFanRPM As Decimal = 0
        Dim _airRateCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
        ' Recomputes the same air-volume total as the first loop; dividing it by the air ratio
        ' below turns it into the current mass flow.
        For Each _ROU In result.OutdoorUnitResults
            _storeSumFanRPM += Formula_CapacityWindQuantity(_ROU.OutdoorUnit.HeatFanRPM, _ROU.OutdoorUnit.HeatFanCount, _ROU.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next
        If _airRateCapacity <> 0 Then
            _storeSumFanRPM = _storeSumFanRPM / _airRateCapacity
            ' SigmaDeltaE scales the enthalpy correction by base1 mass over current mass. For
            ' example, DeltaE_Revision 20, base1 mass 5 and current mass 4 give 20*5/4 = 25. When
            ' the air ratio is zero, SigmaDeltaE is left unassigned.
            result.SigmaDeltaE = (result.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / _storeSumFanRPM
        Else
            _storeSumFanRPM = 0
        End If
        Dim _lowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
        ' A zero formula result leaves both the current and the saved low-pressure enthalpy at
        ' their earlier values.
        If _lowPressureSaturationEnthalpy <> 0 Then
            result.LowPressureSaturationEnthalpy = _lowPressureSaturationEnthalpy - result.SigmaDeltaE
            result.SaveLowPressureSaturationEnthalpy = result.LowPressureSaturationEnthalpy
        End If
        result.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(result.LowPressureSaturationEnthalpy)
        ' ΔTc uses the previous high-pressure saturation temperature, so it reflects the base2
        ' stage and not this one.
        result.DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
        result.DeltaTe = _parent.OutsideTemperature.HeatWB - result.LowPressureSaturationTemperature
        If result.DeltaTe <> 0 Then
            result.DeltaTcDivideDeltaTe = result.DeltaTc / result.DeltaTe
        End If
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        ' Both pressures are offset by 0.1 before dividing. For example, high 2.9 and low 0.7 give
        ' 3.0/0.8 = 3.75.
        If result.LowPressure + 0.1D <> 0 Then
            result.CompressionRatio = (_preHighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        result.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(result.LowPressure)

        ' Below a wet-bulb of 6 the low pressure is replaced by LPcalc_miniVRF. The next line then
        ' re-derives the saturation temperature from whichever pressure is in place.
        If _parent.OutsideTemperature.HeatWB < 6 Then
            result.LowPressure = LPcalc_miniVRF(result.OutsideTemperatureEnthalpy, result.SaveLowPressureSaturationEnthalpy, result.SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
        End If
        '温度レファレンスをLowPressureから計算するため、LowPressureSaturationTemperatureを求める
        result.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(result.LowPressure)
        ' Enthalpy is rebuilt from the pressure-derived temperature, so all three low-side values
        ' agree before capacity is limited.
        result.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(result.LowPressureSaturationTemperature)

        Dim _capaRatioQx As Decimal = 0
        ' Capacity is reduced through Capa_calc_miniVRF only when the saved enthalpy is below
        ' base2's. Otherwise the previous ratio Qi carries over unchanged.
        If result.SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
            _capaRatioQx = Capa_calc_miniVRF(_lowPressureSaturationEnthalpy, result.SaveLowPressureSaturationEnthalpy, result.SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
        Else
            _capaRatioQx = _preCapacityRatioQi
        End If

        ' The rated-Hz ratio is capped at Qi, so it is the smaller of Qx and Qi.
        If _capaRatioQx > _preCapacityRatioQi Then
            result.CapacityRatioRatedHz = _preCapacityRatioQi
        Else
            result.CapacityRatioRatedHz = _capaRatioQx
        End If

        ' Reset to 0 so that a zero capacity factor gives a surplus of 0, which in turn drives
        ' CapacityRatioMaxHz to 0 whenever Qi is positive.
        _toRatedCapacitySurplusEnergy = 0
        If _forCalcCapacityRatio <> 0 Then
            _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
            _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
        End If

        ' Takes the smaller of RatedHz times surplus and Qi, then scales by the capacity factor.
        ' For example, 0.9*1.2 = 1.08 is capped to Qi 1 and then multiplied by 0.8 to give 0.8.
        If result.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
            result.CapacityRatioMaxHz = result.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
        Else
            result.CapacityRatioMaxHz = _preCapacityRatioQi
        End If
        result.CapacityRatioMaxHz = result.CapacityRatioMaxHz * _forCalcCapacityRatio
        If _preCapacityRatioQi <> 0 Then
            ' High-side saturation temperature shrinks with capacity. For example, ΔTc 25, MaxHz
            ' 0.8 and Qi 1 with indoor 20 give 25*0.8+20 = 40.
            result.HighPressureSaturationTemperature = (result.DeltaTc * (result.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB
        End If
        result.HighPressure = Formula_HighPressure(result.HighPressureSaturationTemperature)
        ' Recomputed ΔTc equals the scaled ΔTc from the step above whenever Qi is non-zero.
        result.DeltaTc = result.HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB

        'ΔTc/ΔTe(温度伝達率)を使用する
        result.DeltaTe = _parent.OutsideTemperature.HeatWB - result.LowPressureSaturationTemperature
        ' ΔTe is rederived from the stored ΔTc/ΔTe ratio only when the max-Hz capacity exceeds the
        ' rated-Hz one. Otherwise the ΔTe just computed stands.
        If result.CapacityRatioMaxHz > result.CapacityRatioRatedHz Then
            If result.DeltaTcDivideDeltaTe <> 0 Then
                result.DeltaTe = result.DeltaTc / result.DeltaTcDivideDeltaTe
            End If
        End If
        ' The low-side temperature follows the chosen ΔTe, and enthalpy and pressure are then
        ' recalculated from it.
        result.LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - result.DeltaTe

        result.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(result.LowPressureSaturationTemperature)
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        If result.LowPressure + 0.1D <> 0 Then
            result.CompressionRatio = (result.HighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        result.CompCOP = Formula_CompCOP(result.CompressionRatio, _parent.CalculationMode)
        ' Compressor input is rated capacity times MaxHz divided by (COP+1). It is guarded so that
        ' a COP of -1 does not divide by zero.
        If result.CompCOP + 1 <> 0 Then
            result.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * result.CapacityRatioMaxHz) / (result.CompCOP + 1)
        End If

        ' Fan input is summed afresh over every unit using the heating fan speed and count.
        result.FanInput = 0
        For Each _ROU In result.OutdoorUnitResults
            _ROU.FanInput = Formula_FanInput(_ROU.OutdoorUnit.HeatFanRPM, _ROU.OutdoorUnit.HeatFanCount, _ROU.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.FanInput += _ROU.FanInput
        Next

        result.OutsideInput = result.CompInput + result.FanInput

        ' InputRatio compares this stage's outside input with the standard-condition input from
        ' base1.
        If _resultBase1.OutsideInput <> 0 Then
            result.InputRatio = result.OutsideInput / _resultBase1.OutsideInput
        End If

        ' A local copy of the previous compressor input is what gets passed to CAPA_R_calc.
        Dim _preCompInputQomp = _preCompInput

        ' When the input ratio exceeds PiRatio, CAPA_R_calc is given this stage's temperatures,
        ' enthalpy and ratios together with result.CapacityRatio and result.CompressionRatio.
        ' Otherwise the capacity stays at MaxHz.
        If result.InputRatio > _parent.PiRatio Then
            CAPA_R_calc(_parent.InsideTemperature.HeatDB,
                        _parent.OutsideTemperature.HeatWB,
                        result.DeltaTc,
                        result.DeltaTe,
                        _resultBase1.DeltaTc,
                        result.HighPressureSaturationTemperature,
                        result.LowPressureSaturationEnthalpy,
                        _preCompInputQomp,
                        _parent.WholeOutdoorUnits.HeatRatedCapacity,
                        result.CapacityRatio,
                        result.CompressionRatio,
                        _parent.CalculationMode)

        Else
            result.CapacityRatio = result.CapacityRatioMaxHz
        End If

        ' The compression ratio is floored at 2.1 before COP is recomputed, so only the second
        ' compressor input sees the floor.
        If result.CompressionRatio < 2.1D Then
            result.CompressionRatio = 2.1D
        End If

        result.CompCOP = Formula_CompCOP(result.CompressionRatio, _parent.CalculationMode)
        If result.CompCOP + 1 <> 0 Then
            result.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * result.CapacityRatio) / (result.CompCOP + 1)
        End If

        ' Outside input and input ratio are recomputed from the new compressor input, while the
        ' fan input from the first pass is kept.
        result.OutsideInput = result.CompInput + result.FanInput

        If _resultBase1.OutsideInput <> 0 Then
            result.InputRatio = result.OutsideInput / _resultBase1.OutsideInput
        End If

        ' The denominator equals this stage's outside input whenever base1's input is non-zero.
        ' For example, base1 input 10 and ratio 0.9 give 9.
        If _resultBase1.OutsideInput * result.InputRatio <> 0 Then
            result.COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * result.CapacityRatio) / (_resultBase1.OutsideInput * result.InputRatio)
        End If

    End Sub

#End Region

#Region "CalculationCAPA"

    ''' <summary>
    ''' 暖房能力計算
    ''' </summary>
    Private Function Calculation_Oce7capa2way() As Boolean

        'CAPACITY less than 100%
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits > 100 Then
            ' Capacities above 100 percent return zeros. Every path of this function returns True.
            Me._inputRatio = 0
            Me._capacityRatio = 0
            Me._COP = 0
            Return True
        End If

        '流量の端数処理
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB(_parent.OutsideTemperature.HeatWB)

        '補正係数を格納
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits / 100D

        '室外機結果オブジェクト生成
        For Each _ROU In _parent.OutdoorUnits
            ' Three separate result rows are created for each outdoor unit, one per stage, all
            ' pointing at the same unit. This lets each stage store its own air volume and fan
            ' input.
            Dim _resultROU As PACResultOutdoorUnit
            _resultROU = New PACResultOutdoorUnit
            _resultROU.OutdoorUnit = _ROU

            _resultBase1.OutdoorUnitResults.Add(_resultROU)

            _resultROU = New PACResultOutdoorUnit
            _resultROU.OutdoorUnit = _ROU

            _resultBase2.OutdoorUnitResults.Add(_resultROU)

            _resultROU = New PACResultOutdoorUnit
            _resultROU.OutdoorUnit = _ROU

            _result.OutdoorUnitResults.Add(_resultROU)

        Next

        '定格条件の計算

        'for　a2-BASE1
        'for　a2-FINAL
        Me.CalculationST_Oce7capa2way()

        '定格条件で計算するかどうか
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And
           _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And
           _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '暖房負荷側
            Me._inputRatio = 1
            ' At 100 percent capacity and default indoor and outdoor temperatures, the standard
            ' stage is the answer: both ratios are 1 and COP comes from base1.
            Me._capacityRatio = 1
            Me._COP = _resultBase1.COP
            Return True
        End If

        '定格逆算で使用する入力 = 定格条件の外部入力にする
        _ratedCalcInput = _resultBase1.OutsideInput

        '前回初期値の計算
        'for　a2-BASE2
        'for　a2-FINAL
        Me.CalculationPreparation_Oce7capa2way_Base2()

        ' Runs between the Base2 preparation and the check below, which reads _resultBase2.
        CalculationOutsideTemperature6_Oce7capa2way()

        'この計算で最終的な計算が完結とする場合
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso
           _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '能力
            Me._inputRatio = _resultBase2.InputRatio
            ' Reaching this point at default temperatures means the capacity percentage is not
            ' 100, so the base2 result is returned.
            Me._capacityRatio = _resultBase2.CapacityRatio
            Me._COP = _resultBase2.COP
            Return True
        End If

        '2015/9/8 追加 start &
        '2015/11/10 条件変更 End If不足
        _saveResult2DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        ' The final-stage preparation runs only when the indoor dry-bulb differs from the default.
        ' The ΔTc just saved uses the default indoor temperature.
        If _parent.InsideTemperature.HeatDB <> _defaultInsideTemperature.HeatDB Then
            'for　a4-FINAL
            Me.CalculationPreparation_Oce7capa2way_Final()
        End If


        ' The final-stage calculation is called with False, and its _result values become the
        ' outputs below.
        CalculationFinal_Oce7capa2way(False)

        '値を戻す
        Me._inputRatio = _result.InputRatio
        Me._capacityRatio = _result.CapacityRatio

        Me._COP = _result.COP


        Return True

    End Function

    ''' <summary>
    ''' 2.定格条件標準条件
    ''' </summary>
    Private Sub CalculationST_Oce7capa2way()

        'Standard condition
        Dim base1 = _resultBase1

        ' Every standard-stage quantity uses the default outdoor and indoor temperatures, never
        ' the actual ones.
        base1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        base1.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
        base1.OutsideVolumeWindQuantity = 0

        Dim _stTotalCapacityWindQuantity = 0D

        For Each _ROU In base1.OutdoorUnitResults
            ' Air volume is stored per unit and summed before being truncated.
            _ROU.VolumeWindQuantity = Formula_CapacityWindQuantity(_ROU.OutdoorUnit.HeatFanRPM, _ROU.OutdoorUnit.HeatFanCount, _ROU.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _stTotalCapacityWindQuantity += _ROU.VolumeWindQuantity
        Next

        '値を格納
        '風量の切り捨て
        '2015.09.19追加
        base1.OutsideVolumeWindQuantity = Math.Truncate(_stTotalCapacityWindQuantity * 1000000000000D) / 1000000000000D

        ' Volume and mass are truncated to 12 decimal places. For example, 1.23456789012345
        ' becomes 1.234567890123. Mass is left unset when the air ratio is zero.
        If base1.AirRatioCapacity <> 0 Then
            base1.OutsideMassQuantity = Math.Truncate(_stTotalCapacityWindQuantity / base1.AirRatioCapacity * 1000000000000D) / 1000000000000D
        End If

        ' Saturation temperatures start from the rated heating high and low pressures of the
        ' combined outdoor units.
        base1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
        base1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

        '飽和温度に補正する
        Dim wkSALKON As Decimal = 0
        '低圧飽和温度 ENTALFORNT
        wkSALKON = base1.LowPressureSaturationTemperature
        ' Low-side enthalpy is a cubic in the saturation temperature.
        base1.LowPressureSaturationEnthalpy = 0.000295465097800582 * (wkSALKON ^ 3) + 0.02372061 * (wkSALKON ^ 2) + 1.733412246 * wkSALKON + 9.41350948

        ' Subtracting DeltaE back from the outside enthalpy gives the cubic's value again. The
        ' temperature is then re-derived by the inverse formula and the cubic is applied once
        ' more, and this pair repeats below.
        base1.DeltaE_Revision = base1.OutsideTemperatureEnthalpy - base1.LowPressureSaturationEnthalpy
        base1.LowPressureSaturationEnthalpy = base1.OutsideTemperatureEnthalpy - base1.DeltaE_Revision
        base1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(base1.LowPressureSaturationEnthalpy)
        wkSALKON = base1.LowPressureSaturationTemperature
        base1.LowPressureSaturationEnthalpy = 0.000295465097800582 * (wkSALKON ^ 3) + 0.02372061 * (wkSALKON ^ 2) + 1.733412246 * wkSALKON + 9.41350948

        base1.DeltaE_Revision = base1.OutsideTemperatureEnthalpy - base1.LowPressureSaturationEnthalpy

        base1.LowPressureSaturationEnthalpy = base1.OutsideTemperatureEnthalpy - base1.DeltaE_Revision
        base1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(base1.LowPressureSaturationEnthalpy)
        ' ここまで

        base1.DeltaTc = base1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        ' ΔTe is measured against the default outdoor wet-bulb, and the ΔTc/ΔTe ratio is stored
        ' only when ΔTe is non-zero.
        base1.DeltaTe = _defaultOutsideTemperature.HeatWB - base1.LowPressureSaturationTemperature

        If base1.DeltaTe <> 0 Then
            base1.DeltaTcDivideDeltaTe = base1.DeltaTc / base1.DeltaTe
        End If
        base1.LowPressure = Formula_LowPressure(base1.LowPressureSaturationTemperature)
        ' This first compression ratio uses the rated high pressure directly, with the same 0.1
        ' offset on both sides.
        base1.CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (base1.LowPressure + 0.1D)


        ' The low-side temperature and enthalpy are rebuilt from the computed low pressure, and
        ' the high pressure from ΔTc plus the default indoor temperature.
        base1.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(base1.LowPressure)
        base1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(base1.LowPressure)
        base1.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(base1.LowPressureSaturationTemperature)
        base1.HighPressureSaturationTemperature = base1.DeltaTc + _defaultInsideTemperature.HeatDB
        base1.HighPressure = Formula_HighPressure(base1.HighPressureSaturationTemperature)

        base1.DeltaTc = base1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        base1.DeltaTe = _defaultOutsideTemperature.HeatWB - base1.LowPressureSaturationTemperature
        base1.LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - base1.DeltaTe

        base1.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(base1.LowPressureSaturationTemperature)
        base1.LowPressure = Formula_LowPressure(base1.LowPressureSaturationTemperature)

        ' The final standard compression ratio uses the recomputed high pressure. Compressor input
        ' assumes a capacity ratio of exactly 1.
        base1.CompressionRatio = (base1.HighPressure + 0.1D) / (base1.LowPressure + 0.1D)
        base1.CompCOP = Formula_CompCOP(base1.CompressionRatio, _parent.CalculationMode)
        base1.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * 1) / (base1.CompCOP + 1)

        base1.FanInput = 0
        For Each _ROU In base1.OutdoorUnitResults
            _ROU.FanInput = Formula_FanInput(_ROU.OutdoorUnit.HeatFanRPM, _ROU.OutdoorUnit.HeatFanCount, _ROU.OutdoorUnit.HorsePower, _parent.CalculationMode)
            base1.FanInput += _ROU.FanInput
        Next

        base1.OutsideInput = base1.CompInput + base1.FanInput
        ' Standard COP is rated heating capacity over the total of compressor and fan input.
        base1.COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / base1.OutsideInput

    End Sub
#End Region

#Region "CalculationPreparation_Heat_Base2"

    ''' <summary>
    ''' Seeds the previous-stage fields from the rated pressures and the capacity factor. It depends
    ''' on _ratedCalcInput and on base1's enthalpy and fan input having been set beforehand.
    ''' </summary>
    Private Sub CalculationPreparation_Oce7capa2way_Base2()

        ' The previous capacity ratio starts at 1, so _preCapacity is the rated capacity times the
        ' capacity factor.
        _preCapacityRatioQi = 1
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        ' The high-side saturation temperature itself is scaled by the capacity factor. For
        ' example, 45 at a factor of 0.8 gives 36.
        _preHighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure) * _forCalcCapacityRatio

        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        '飽和温度に補正をする
        Dim wkSALKON As Decimal = 0
        '前回低圧飽和エンタルピー
        wkSALKON = _preLowPressureSaturationTemperature
        ' This uses the same cubic as the standard stage.
        _preLowPressureSaturationEnthalpy = 0.000295465097800582 * (wkSALKON ^ 3) + 0.02372061 * (wkSALKON ^ 2) + 1.733412246 * wkSALKON + 9.41350948
        ' The enthalpy gap to the outside air is scaled by the capacity factor. For example,
        ' outside 60 and low side 40 give 20*0.8 = 16, so the low-side enthalpy becomes 44.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        wkSALKON = _preLowPressureSaturationTemperature
        _preLowPressureSaturationEnthalpy = 0.000295465097800582 * (wkSALKON ^ 3) + 0.02372061 * (wkSALKON ^ 2) + 1.733412246 * wkSALKON + 9.41350948
        ' ここまで

        _preOutsideInput = _ratedCalcInput * _parent.PiRatio
        ' Previous compressor input is the scaled rated outside input minus base1's total fan
        ' input.
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

#End Region

End Class
