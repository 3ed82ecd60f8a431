' Computes the heating-mode performance of a set of outdoor units in stages that share state
' through fields of the partial class. CalculationST_Oce7b2way fills _resultBase1 at the default
' inside and outside temperatures: saturation temperatures and pressures, compression ratio,
' compressor and fan input, and COP. A preparation routine then reads _resultBase1 and stores the
' _pre* values. Base2 uses a capacity ratio of 1, and Final scales the ratio from
' _parent.InsideTemperature. CalculationOutsideTemperature6_Oce7b2way fills _resultBase2 from
' those _pre* values and from _resultBase1, so it must run after both. It derives rated-Hz and
' max-Hz capacity ratios, checks the input against _parent.PiRatio, and recomputes input and COP.
Option Strict On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "private fields"

    'ベース計算の前処理のプロパティ（呼出元：　暫定又は最終）


#End Region

#Region "Calculation Procedure"
    'ベース計算
    Private Sub CalculationST_Oce7b2way()
        ' All results of the base case go into _resultBase1. The preparation routines and the
        ' outside-temperature routine read them later.
        Dim resultBase = _resultBase1

        resultBase.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        resultBase.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
        ' The total is reset before summing, so a repeated run does not add onto an earlier total.
        ' The loop also stores each unit's own wind quantity.
        resultBase.OutsideVolumeWindQuantity = 0

        For Each result In resultBase.OutdoorUnitResults
            result.VolumeWindQuantity = Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM,
                                                                      result.OutdoorUnit.HeatFanCount,
                                                                      result.OutdoorUnit.HorsePower,
                                                                      _parent.CalculationMode)
            resultBase.OutsideVolumeWindQuantity += result.VolumeWindQuantity
        Next

        ''外気質量ＷＦｉ
        If resultBase.AirRatioCapacity = 0 Then
        Else
            ' When AirRatioCapacity is zero the division is skipped, and OutsideMassQuantity keeps
            ' whatever value it held before.
            resultBase.OutsideMassQuantity = resultBase.OutsideVolumeWindQuantity / resultBase.AirRatioCapacity
        End If

        ''計算テーブルより、飽和温度目標にする
        resultBase.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
        resultBase.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
        Dim tempLowPressureSaturationEnthalpy As Decimal = 0
        Dim tempLowPressureSaturationTemperature As Decimal = resultBase.LowPressureSaturationTemperature
        ' Saturation enthalpy is a cubic in the saturation temperature. Math.Pow widens the
        ' Decimal, so it is evaluated in Double and converted back with CDec. For example, T = 0
        ' gives 9.41350948 and T = -10 gives about -5.844.
        tempLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * Math.Pow(tempLowPressureSaturationTemperature, 3) + 0.02372061 * Math.Pow(tempLowPressureSaturationTemperature, 2) + 1.733412246 * tempLowPressureSaturationTemperature + 9.41350948)
        resultBase.LowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy


        ''低圧側飽和エンタルピー計算用温度
        resultBase.DeltaE_Revision = resultBase.OutsideTemperatureEnthalpy - resultBase.LowPressureSaturationEnthalpy
        ' DeltaE_Revision was just taken as the difference, so subtracting it from the outside
        ' enthalpy returns the same enthalpy. The temperature is then re-derived from that
        ' enthalpy with the inverse formula, rather than taken from
        ' Formula_LowPressureSaturationTemperature.
        resultBase.LowPressureSaturationEnthalpy = resultBase.OutsideTemperatureEnthalpy - resultBase.DeltaE_Revision
        resultBase.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(resultBase.LowPressureSaturationEnthalpy)

        tempLowPressureSaturationTemperature = resultBase.LowPressureSaturationTemperature
        ' In the second pass the cubic is applied to the re-derived temperature, and below the
        ' temperature is re-derived once more from the result.
        tempLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * Math.Pow(tempLowPressureSaturationTemperature, 3) + 0.02372061 * Math.Pow(tempLowPressureSaturationTemperature, 2) + 1.733412246 * tempLowPressureSaturationTemperature + 9.41350948)
        resultBase.LowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        resultBase.DeltaE_Revision = resultBase.OutsideTemperatureEnthalpy - resultBase.LowPressureSaturationEnthalpy

        resultBase.LowPressureSaturationEnthalpy = resultBase.OutsideTemperatureEnthalpy - resultBase.DeltaE_Revision
        resultBase.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(resultBase.LowPressureSaturationEnthalpy)


        'DeltaTc
        resultBase.DeltaTc = resultBase.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        'DeltaTe
        resultBase.DeltaTe = _defaultOutsideTemperature.HeatWB - resultBase.LowPressureSaturationTemperature
        'DeltaTc/DeltaTe
        If resultBase.DeltaTe = 0 Then
        Else
            ' DeltaTcDivideDeltaTe is left untouched when DeltaTe is zero.
            resultBase.DeltaTcDivideDeltaTe = resultBase.DeltaTc / resultBase.DeltaTe
        End If

        'P..........
        resultBase.LowPressure = Formula_LowPressure(resultBase.LowPressureSaturationTemperature)
        ' This first compression ratio uses the configured HeatHighPressure and adds 0.1 to both
        ' pressures; for example, 2.9 and 0.5 give 3.0 / 0.6 = 5. It is recomputed below from the
        ' derived HighPressure before CompCOP is taken.
        resultBase.CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (resultBase.LowPressure + 0.1D)
        resultBase.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(resultBase.LowPressure)

        'T..........
        resultBase.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(resultBase.LowPressure)
        ' The low side is re-derived from the computed LowPressure, so the temperature and
        ' enthalpy used from here on follow the pressure conversion.
        resultBase.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(resultBase.LowPressureSaturationTemperature)

        'P.............
        resultBase.HighPressureSaturationTemperature = resultBase.DeltaTc + _defaultInsideTemperature.HeatDB
        ' HighPressureSaturationTemperature is rebuilt from DeltaTc plus the inside HeatDB, which
        ' gives back the earlier value. HighPressure is then taken from it for the final
        ' compression ratio.
        resultBase.HighPressure = Formula_HighPressure(resultBase.HighPressureSaturationTemperature)
        resultBase.DeltaTc = resultBase.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        resultBase.DeltaTe = _defaultOutsideTemperature.HeatWB - resultBase.LowPressureSaturationTemperature
        ' Rebuilding the temperature from DeltaTe undoes the subtraction just made. The enthalpy
        ' and pressure are then re-derived from that temperature.
        resultBase.LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - resultBase.DeltaTe
        resultBase.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(resultBase.LowPressureSaturationTemperature)
        resultBase.LowPressure = Formula_LowPressure(resultBase.LowPressureSaturationTemperature)
        'CompressionRatio
        resultBase.CompressionRatio = (resultBase.HighPressure + 0.1D) / (resultBase.LowPressure + 0.1D)
        'CompCOP
        resultBase.CompCOP = Formula_CompCOP(resultBase.CompressionRatio, _parent.CalculationMode)

        '圧縮機入力値
        resultBase.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * 1) / (1 + resultBase.CompCOP)

        'FanInput
        resultBase.FanInput = 0
        ' Fan input is summed per outdoor unit from its heating fan speed, fan count and
        ' horsepower, after the total has been reset to zero.
        For Each result In resultBase.OutdoorUnitResults
            result.FanInput = Formula_FanInput(result.OutdoorUnit.HeatFanRPM,
                                                result.OutdoorUnit.HeatFanCount,
                                                result.OutdoorUnit.HorsePower,
                                                _parent.CalculationMode)
            resultBase.FanInput += result.FanInput
        Next

        'OutsideInput
        resultBase.OutsideInput = resultBase.CompInput + resultBase.FanInput
        ' COP divides the rated capacity by compressor plus fan input. For example, rated capacity
        ' 28 and CompCOP 3 give CompInput 28 / (1 + 3) = 7, and with FanInput 1 the COP is 28 / 8
        ' = 3.5.
        resultBase.COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / resultBase.OutsideInput
    End Sub
#End Region

#Region "ベース計算（前処理）"
    ''' <summary>
    ''' Prepares the _pre* fields for a run at the default inside temperature, with
    ''' _preCapacityRatioQi fixed at 1. It reads _resultBase1, so CalculationST_Oce7b2way must run
    ''' first. _preCompInput is _resultBase1.OutsideInput times PiRatio minus _resultBase1.FanInput;
    ''' for example, 8 × 1.2 − 0.6 = 9.0.
    ''' </summary>
    Private Sub CalculationPreparation_Oce7b2way_Base2()

        'ベース２計算用
        _preCapacityRatioQi = 1

        ' _forCalcCapacityRatio scales the capacity here and the enthalpy difference below, but
        ' not the high-side temperature.
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' With Qi = 1 this is (T_base1 − HeatDB) + HeatDB, which is
        ' _resultBase1.HighPressureSaturationTemperature unchanged. The Final routine uses the
        ' same form with another Qi and the actual inside HeatDB.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' The low side starts again from the configured HeatLowPressure, not from _resultBase1's
        ' result.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        Dim tempLowPressureSaturationEnthalpy As Decimal = 0
        Dim tempLowPressureSaturationTemperature As Decimal = _preLowPressureSaturationTemperature
        tempLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * Math.Pow(tempLowPressureSaturationTemperature, 3) + 0.02372061 * Math.Pow(tempLowPressureSaturationTemperature, 2) + 1.733412246 * tempLowPressureSaturationTemperature + 9.41350948)
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy


        ' Scaling the enthalpy difference moves the low-side enthalpy toward the outside enthalpy.
        ' For example, outside 20, low 10 and ratio 0.8 give _preDeltaE 8 and a new low enthalpy
        ' of 12; with ratio 1 the enthalpy is unchanged.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        ' The temperature is re-derived from the scaled enthalpy, and the enthalpy is re-evaluated
        ' from that temperature with the same cubic.
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        tempLowPressureSaturationTemperature = _preLowPressureSaturationTemperature
        tempLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * Math.Pow(tempLowPressureSaturationTemperature, 3) + 0.02372061 * Math.Pow(tempLowPressureSaturationTemperature, 2) + 1.733412246 * tempLowPressureSaturationTemperature + 9.41350948)
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        '室外機入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '圧縮機入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub


#End Region

#Region "Outside Temp ６℃（WB）"
    'Outside Temp６℃（WB）
    Private Sub CalculationOutsideTemperature6_Oce7b2way()
        ' Fills _resultBase2 at the default outside temperature. It relies on _resultBase1 and on
        ' the _pre* fields set by one of the preparation routines.
        Dim resultBase = _resultBase2

        resultBase.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        resultBase.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

        ' The total is reset before summing, as in the base case.
        resultBase.OutsideVolumeWindQuantity = 0
        For Each result In resultBase.OutdoorUnitResults
            result.VolumeWindQuantity = Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM,
                                                                      result.OutdoorUnit.HeatFanCount,
                                                                      result.OutdoorUnit.HorsePower,
                                                                      _parent.CalculationMode)
            resultBase.OutsideVolumeWindQuantity += result.VolumeWindQuantity
        Next

        '外気質量ＷＦｉ
        If resultBase.AirRatioCapacity = 0 Then
        Else
            resultBase.OutsideMassQuantity = resultBase.OutsideVolumeWindQuantity / resultBase.AirRatioCapacity
        End If

        ' The difference to the prepared low-side enthalpy is scaled by _preCapacityRatioQi, which
        ' is 1 after Base2 and the temperature ratio after Final.
        resultBase.DeltaE_Revision = (resultBase.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

        ' sum repeats the wind-quantity total and divides it by the air ratio capacity, which
        ' gives this case's outside mass again as a local value.
        Dim sum As Decimal = 0
        Dim airRatioCapacity As Decimal = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        For Each result In resultBase.OutdoorUnitResults
            sum += Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM,
                                                 result.OutdoorUnit.HeatFanCount,
                                                 result.OutdoorUnit.HorsePower,
                                                 _parent.CalculationMode)
        Next
        If airRatioCapacity <> 0 Then
            sum = sum / airRatioCapacity
            ' SigmaDeltaE rescales the enthalpy difference by the ratio of _resultBase1's outside
            ' mass to this case's mass; for example, DeltaE 10, base mass 100 and this mass 125
            ' give 8. When airRatioCapacity is zero, SigmaDeltaE is not assigned and keeps its
            ' earlier value.
            resultBase.SigmaDeltaE = (resultBase.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / sum
        Else
            sum = 0
        End If
        resultBase.LowPressureSaturationEnthalpy = resultBase.OutsideTemperatureEnthalpy - resultBase.SigmaDeltaE
        ' This enthalpy is kept in SaveLowPressureSaturationEnthalpy because
        ' LowPressureSaturationEnthalpy is overwritten below. The capacity-ratio check compares
        ' the saved value with _resultBase1's.
        resultBase.SaveLowPressureSaturationEnthalpy = resultBase.LowPressureSaturationEnthalpy
        resultBase.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(resultBase.LowPressureSaturationEnthalpy)

        'DeltaTc
        resultBase.DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        'DeltaTe
        resultBase.DeltaTe = _defaultOutsideTemperature.HeatWB - resultBase.LowPressureSaturationTemperature
        'DeltaTc/DeltaTe
        If resultBase.DeltaTe = 0 Then
        Else
            ' This ratio is kept and later used to rescale DeltaTe when the max-Hz capacity ratio
            ' exceeds the rated-Hz one. It keeps its old value if DeltaTe is zero.
            resultBase.DeltaTcDivideDeltaTe = resultBase.DeltaTc / resultBase.DeltaTe
        End If
        'P.............
        resultBase.LowPressure = Formula_LowPressure(resultBase.LowPressureSaturationTemperature)
        ' The compression ratio here uses the prepared high pressure. The guard leaves the
        ' previous value when LowPressure is -0.1.
        If resultBase.LowPressure + 0.1D <> 0 Then
            resultBase.CompressionRatio = (_preHighPressure + 0.1D) / (resultBase.LowPressure + 0.1D)
        End If
        resultBase.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(resultBase.LowPressure)

        'T...........
        resultBase.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(resultBase.LowPressure)
        ' As in the base case, the low-side temperature and enthalpy are re-derived from the
        ' pressure.
        resultBase.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(resultBase.LowPressureSaturationTemperature)

        '新Capa_calc_miniVRF 1.584.11 
        Dim dblCapacityRatioMiniVRF As Decimal = 0
        ' Capa_calc_miniVRF is consulted only when the saved low-side enthalpy is below
        ' _resultBase1's. Otherwise the ratio is simply _preCapacityRatioQi.
        If resultBase.SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
            dblCapacityRatioMiniVRF = Capa_calc_miniVRF(resultBase.OutsideTemperatureEnthalpy, resultBase.SaveLowPressureSaturationEnthalpy, resultBase.SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
        Else
            dblCapacityRatioMiniVRF = _preCapacityRatioQi
        End If
        'Rev.1-0-4
        If dblCapacityRatioMiniVRF > _preCapacityRatioQi Then
            ' CapacityRatioRatedHz ends up as the smaller of that ratio and _preCapacityRatioQi.
            resultBase.CapacityRatioRatedHz = _preCapacityRatioQi
        Else
            resultBase.CapacityRatioRatedHz = dblCapacityRatioMiniVRF
        End If

        ' CapacityRatioMaxHz is RatedHz times ToRatedCapacitySurplusEnergy, capped at
        ' _preCapacityRatioQi and then scaled by _forCalcCapacityRatio. For example, RatedHz 0.8,
        ' surplus 1.15, Qi 1 and ratio 0.9 give min(0.92, 1) × 0.9 = 0.828.
        If (resultBase.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy) < (_preCapacityRatioQi) Then
            resultBase.CapacityRatioMaxHz = resultBase.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
        Else
            resultBase.CapacityRatioMaxHz = (_preCapacityRatioQi)
        End If
        resultBase.CapacityRatioMaxHz = resultBase.CapacityRatioMaxHz * _forCalcCapacityRatio

        'P
        If _preCapacityRatioQi <> 0 Then
            ' DeltaTc is scaled by MaxHz / Qi, so the high-side temperature's rise above the
            ' inside HeatDB follows the capacity ratio. When Qi is zero, the previous
            ' HighPressureSaturationTemperature is used.
            resultBase.HighPressureSaturationTemperature = resultBase.DeltaTc * (resultBase.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB
        End If
        resultBase.HighPressure = Formula_HighPressure(resultBase.HighPressureSaturationTemperature)
        resultBase.DeltaTc = resultBase.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        resultBase.DeltaTe = _defaultOutsideTemperature.HeatWB - resultBase.LowPressureSaturationTemperature

        ' When MaxHz exceeds RatedHz, DeltaTe is set from the new DeltaTc so that the earlier
        ' DeltaTc/DeltaTe ratio holds; for example, DeltaTc 12 and ratio 2 give DeltaTe 6.
        ' Otherwise DeltaTe stays as computed from the re-derived low-side temperature.
        If resultBase.CapacityRatioMaxHz > resultBase.CapacityRatioRatedHz AndAlso resultBase.DeltaTcDivideDeltaTe <> 0 Then
            resultBase.DeltaTe = resultBase.DeltaTc / resultBase.DeltaTcDivideDeltaTe
        End If

        ' The low side is rebuilt from DeltaTe: first the temperature, then the enthalpy and
        ' pressure. These feed the compression ratio and CompCOP.
        resultBase.LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - resultBase.DeltaTe
        resultBase.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(resultBase.LowPressureSaturationTemperature)
        resultBase.LowPressure = Formula_LowPressure(resultBase.LowPressureSaturationTemperature)
        If resultBase.LowPressure + 0.1D <> 0 Then
            resultBase.CompressionRatio = (resultBase.HighPressure + 0.1D) / (resultBase.LowPressure + 0.1D)
        End If
        resultBase.CompCOP = Formula_CompCOP(resultBase.CompressionRatio, _parent.CalculationMode)
        '圧縮機入力値
        If resultBase.CompCOP + 1 <> 0 Then
            ' Compressor input is the capacity at the max-Hz ratio divided by 1 + CompCOP. The
            ' step is skipped, keeping the old value, if CompCOP is -1.
            resultBase.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * resultBase.CapacityRatioMaxHz) / (1 + resultBase.CompCOP)
        End If

        'FanInput
        resultBase.FanInput = 0
        For Each result In resultBase.OutdoorUnitResults
            result.FanInput = Formula_FanInput(result.OutdoorUnit.HeatFanRPM,
                                                result.OutdoorUnit.HeatFanCount,
                                                result.OutdoorUnit.HorsePower,
                                                _parent.CalculationMode)
            resultBase.FanInput += result.FanInput
        Next

        'OutsideInput
        resultBase.OutsideInput = resultBase.CompInput + resultBase.FanInput
        '入力比
        If _resultBase1.OutsideInput <> 0 Then
            ' InputRatio compares this case's input with the base case's. When
            ' _resultBase1.OutsideInput is zero, it keeps its previous value.
            resultBase.InputRatio = resultBase.OutsideInput / _resultBase1.OutsideInput
        End If
        ' CAPA_R_calc is called with the base values and _preCompInput only when the input ratio
        ' exceeds _parent.PiRatio. Otherwise CapacityRatio takes the max-Hz ratio directly.
        If resultBase.InputRatio > _parent.PiRatio Then
            CAPA_R_calc(_defaultInsideTemperature.HeatDB,
                        _defaultOutsideTemperature.HeatWB,
                        resultBase.DeltaTc,
                        resultBase.DeltaTe,
                        _resultBase1.DeltaTc,
                        resultBase.HighPressureSaturationTemperature,
                        resultBase.LowPressureSaturationEnthalpy,
                        _preCompInput,
                        _parent.WholeOutdoorUnits.HeatRatedCapacity,
                        resultBase.CapacityRatio,
                        resultBase.CompressionRatio,
                        _parent.CalculationMode)
        Else
            resultBase.CapacityRatio = resultBase.CapacityRatioMaxHz
        End If

        ' The compression ratio is floored at 2.1 before the final CompCOP, whichever branch ran
        ' above.
        If resultBase.CompressionRatio < 2.1D Then
            resultBase.CompressionRatio = 2.1D
        End If
        resultBase.CompCOP = Formula_CompCOP(resultBase.CompressionRatio, _parent.CalculationMode)
        If resultBase.CompCOP + 1 <> 0 Then
            ' Compressor input, outside input and InputRatio are recomputed with the chosen
            ' CapacityRatio.
            resultBase.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * resultBase.CapacityRatio) / (1 + resultBase.CompCOP)
        End If
        resultBase.OutsideInput = resultBase.CompInput + resultBase.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            resultBase.InputRatio = resultBase.OutsideInput / _resultBase1.OutsideInput
        End If
        If resultBase.InputRatio * _resultBase1.OutsideInput <> 0 Then
            ' InputRatio × _resultBase1.OutsideInput equals OutsideInput whenever the base input
            ' is nonzero. COP is therefore CapacityRatio × rated capacity over total input.
            resultBase.COP = (resultBase.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (resultBase.InputRatio * _resultBase1.OutsideInput)
        End If
    End Sub
#End Region

#Region "ベース計算（前処理）"

    ''' <summary>
    ''' Prepares the _pre* fields for the actual inside temperature. It matches the Base2
    ''' preparation except that _preCapacityRatioQi comes from the inside temperatures and the
    ''' high-side temperature is anchored at _parent.InsideTemperature.HeatDB. It reads
    ''' _resultBase1, so CalculationST_Oce7b2way must run first.
    ''' </summary>
    Private Sub CalculationPreparation_Oce7b2way_Final()
        ''計算テーブルより、圧力飽和温度求める
        If _defaultInsideTemperature.HeatDB - 47 = 0 Then
        Else
            ' Qi = (actual HeatDB − 47) / (default HeatDB − 47); for example, default 20 and
            ' actual 22 give −25 / −27 ≈ 0.926. When the default is 47, Qi is not assigned and
            ' keeps its previous value.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If

        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' The base-case rise above the default HeatDB is scaled by Qi and added to the actual
        ' HeatDB. For example, 45, 20, Qi 0.926 and actual 22 give 25 × 0.926 + 22 ≈ 45.15.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        Dim tempLowPressureSaturationEnthalpy As Decimal = 0
        Dim tempLowPressureSaturationTemperature As Decimal = _preLowPressureSaturationTemperature
        tempLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * Math.Pow(tempLowPressureSaturationTemperature, 3) + 0.02372061 * Math.Pow(tempLowPressureSaturationTemperature, 2) + 1.733412246 * tempLowPressureSaturationTemperature + 9.41350948)
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        ' The enthalpy scaling is the same as in the Base2 preparation; the low side does not
        ' depend on Qi here.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        tempLowPressureSaturationTemperature = _preLowPressureSaturationTemperature
        tempLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * Math.Pow(tempLowPressureSaturationTemperature, 3) + 0.02372061 * Math.Pow(tempLowPressureSaturationTemperature, 2) + 1.733412246 * tempLowPressureSaturationTemperature + 9.41350948)
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        '室外機入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '圧縮機入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

#End Region

End Class
