' Computes heating performance for this unit type in stages that share fields of
' PACHeatCalculation. CalculationST_Ulr5vrf fills _resultBase1 with rated-condition pressures,
' saturation temperatures, compressor and fan inputs, and COP. A preparation method then derives
' the _pre* working values from _resultBase1, the whole outdoor-unit data and
' _forCalcCapacityRatio. The Base2 preparation fixes the capacity ratio at 1, while the Final
' preparation scales it by the actual indoor temperature. CalculationOutsideTemperature6_Ulr5vrf
' reads those values to fill _resultBase2 with capacity ratio, input ratio and COP at the given
' outside condition. Each stage reads fields written by the stage before it, so they must be
' called in that order.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    ''' <summary>low-vec5VRFの計算</summary>
    Private Sub CalculationST_Ulr5vrf()
        ' 22.外気温計算ルーチン
        With _resultBase1
            ' 外気状態のエンタルピー算定
            .AirRatioCapacity = Me.Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            ' Enthalpy and AirRatioCapacity both come from the default outside wet-bulb
            ' temperature; AirRatioCapacity is the divisor that turns the total volume flow into a
            ' mass flow below.
            .OutsideTemperatureEnthalpy = Me.Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            ' The total is reset before summing so that a repeated call does not add onto an
            ' earlier total; the loop also overwrites each unit's own VolumeWindQuantity.
            .OutsideVolumeWindQuantity = 0

            ' 合計の風量を計算
            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Each unit's flow depends on its heating fan speed, fan count and horsepower
                ' under the current calculation mode.
                outdoorUnitResult.VolumeWindQuantity =
                    Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM,
                                                 outdoorUnitResult.OutdoorUnit.HeatFanCount,
                                                 outdoorUnitResult.OutdoorUnit.HorsePower,
                                                 _parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next

            ' 空気重量流量 kg/h
            If .AirRatioCapacity <> 0 Then
                ' If AirRatioCapacity is zero, the division is skipped and OutsideMassQuantity
                ' keeps whatever value it held before.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' 需要のエンタルピーを計算する
            ' 飽和圧力温度[(°C)]
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)

            ' 低圧エンタルピー計算
            ' 低圧力飽和温度[(°C)]
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            ' 低圧力エンタルピー[(kcal/kg)]
            Dim Tm As Decimal = 0
            Dim X As Decimal = .LowPressureSaturationTemperature
            ' This cubic in the low-pressure saturation temperature gives enthalpy in kcal/kg; for
            ' example, X = -10 gives about -0.2955 + 2.3721 - 17.3341 + 9.4135 = -5.844. The ^
            ' operator yields Double, and Option Strict Off lets that result narrow into the
            ' Decimal Tm implicitly.
            Tm = 0.000295465097800582 * X ^ 3 + 0.02372061 * X ^ 2 + 1.733412246 * X + 9.41350948
            ' Storing DeltaE_Revision and then subtracting it from the outside enthalpy gives back
            ' Tm, so the temperature-from-enthalpy call receives the polynomial value.
            .LowPressureSaturationEnthalpy = Tm

            ' 温度差(室外)[(kcal/kg)]
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' 低圧力エンタルピー[(kcal/kg)]
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' 低圧力飽和温度[(°C)]
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' The temperature recovered from the enthalpy goes through the same polynomial again,
            ' so the stored enthalpy, difference and temperature are consistent with the inverse
            ' formula.
            X = .LowPressureSaturationTemperature
            Tm = 0.000295465097800582 * X ^ 3 + 0.02372061 * X ^ 2 + 1.733412246 * X + 9.41350948
            .LowPressureSaturationEnthalpy = Tm

            ' 温度差(室外)[(kcal/kg)]
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' 低圧力エンタルピー[(kcal/kg)]
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' 低圧力飽和温度[(°C)]
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ΔTc = 需要飽和圧力温度[(°C)] - defaultInsideTemperature.HeatDB（室内吸込温度(室温)はデフォルト20℃
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTe = defaultOutsideTemperature.HeatWB（外気湿球温度） - 吸込蒸発圧力飽和温度[(°C)]
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' ΔTc / ΔTe = ΔTc / 定格吸込蒸発圧力飽和温度差
            If .DeltaTe <> 0 Then
                ' A zero DeltaTe leaves the ratio at its previous value; DeltaTc and DeltaTe are
                ' recomputed further down, but this ratio is not.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' 定格吸込圧力  [MPa]
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 定格圧縮比 = (最終吐出圧力（最終吐出圧力）+定数0.1) / (定格吸込圧力  [MPa]+定数0.1)
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 定格冷媒比容量
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' 定格喫込蒸発圧力飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ' 定格吸込想定エンタルピー
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 定格需要飽和事項温度
            ' =ΔTc + 定格室内吸込温度
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            ' 定格高圧力  [MPa]
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' ΔTc = 需要飽和圧力温度[(°C)] - 室内吸込温度(室温)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTe = 外気湿球温度 - 吸込蒸発圧力飽和温度[(°C)]
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' 定格吸込蒸発圧力飽和温度
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            ' The saturation temperature is rebuilt from DeltaTe, which was itself taken from the
            ' temperature derived from LowPressure, so enthalpy and LowPressure are re-derived
            ' from that same value. The compression ratio then uses the HighPressure of the rated
            ' high-side temperature: for example, HighPressure 2.9 and LowPressure 0.6 give 3.0 /
            ' 0.7 ≈ 4.29.
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 定格吸込圧力  [MPa]
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 定格圧縮比 = (最終吐出圧力（最終吐出圧力）+定数0.1) / (定格吸込圧力  [MPa]+定数0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 外気温COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' 定格圧縮機入力=(定格能力*1)/(外気温COP+1)
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1D / (.CompCOP + 1)

            ' 外気状態が20(デフォルト条件)　ではないので22のルーチンを外気20での実効として計算
            ' 室外機ファン入力
            .FanInput = 0
            ' Fan input uses the same speed, count, horsepower and mode as the wind quantity, and
            ' the total is reset first so it covers only this call's units.
            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += outdoorUnitResult.FanInput
            Next

            ' 外気入力 =定格圧縮機入力+室外機ファン入力
            .OutsideInput = .CompInput + .FanInput

            ' COP = 定格能力/外気入力()
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
        End With
    End Sub

    ''' <summary>low-vec5VRFの計算（計算準備）</summary>
    Private Sub CalculationPreparation_Ulr5vrf_Base2()
        ' With the ratio fixed at 1, the high-side saturation temperature below reduces to
        ' _resultBase1's value, and _preCapacity becomes rated capacity times
        ' _forCalcCapacityRatio.
        _preCapacityRatioQi = 1

        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' The low side starts from the whole-unit heating low pressure, not from the low pressure
        ' computed into _resultBase1.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        Dim Tm As Decimal = 0
        Dim X As Decimal = _preLowPressureSaturationTemperature
        Tm = 0.000295465 * X ^ 3 + 0.02372061 * X ^ 2 + 1.733412246 * X + 9.41350948
        _preLowPressureSaturationEnthalpy = Tm
        ' Only the enthalpy difference is scaled by _forCalcCapacityRatio; for example, outside
        ' enthalpy 10, polynomial value 5 and ratio 0.8 give _preDeltaE 4 and a low-side enthalpy
        ' of 6, from which the saturation temperature is recovered.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        ' Passing the recovered temperature through the polynomial again makes
        ' _preLowPressureSaturationEnthalpy match _preLowPressureSaturationTemperature; the
        ' outside-temperature stage reads this enthalpy.
        X = _preLowPressureSaturationTemperature
        Tm = 0.000295465097800582 * X ^ 3 + 0.02372061 * X ^ 2 + 1.733412246 * X + 9.41350948
        _preLowPressureSaturationEnthalpy = Tm
        ' Rated total input scaled by PiRatioH sets the input limit; removing the rated fan input
        ' leaves the compressor share that is later passed to CAPA_R_calc.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

    ''' <summary>low-vec5VRFの計算（外気6℃（雪害考慮））</summary>
    Private Sub CalculationOutsideTemperature6_Ulr5vrf()
        ' Reads _pre* values set by a preparation method and _resultBase1 set by
        ' CalculationST_Ulr5vrf, and writes only into _resultBase2 and its unit results.
        With _resultBase2
            ' 役33．外気6度計算ルーチン
            ' 空気密度 kg/m3

            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            ' 外気状態のエンタルピー算定
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            ' 外気の風量を合計する
            .OutsideVolumeWindQuantity = 0
            ' As in the rated stage, each unit's VolumeWindQuantity is overwritten and added to
            ' the reset total.
            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorUnitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM,
                                                                                    outdoorUnitResult.OutdoorUnit.HeatFanCount,
                                                                                    outdoorUnitResult.OutdoorUnit.HorsePower,
                                                                                    _parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next

            ' 空気重量流量 kg/h
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' 需要のエンタルピーを計算する

            ' 温度差(室外)[(kcal/kg)]
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            ' The wind total is summed again with a fresh AirRatioCapacity, which gives the same
            ' mass flow as OutsideMassQuantity for unchanged inputs; it rescales the enthalpy
            ' difference by the ratio of the rated mass flow to this one.
            Dim sumWindQuantity As Decimal = 0
            Dim airCapacity As Decimal = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                sumWindQuantity += Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next

            ' For example, DeltaE_Revision 4, a _resultBase1 mass flow of 10000 and this mass flow
            ' of 12500 give SigmaDeltaE 3.2. With a zero airCapacity, SigmaDeltaE is not assigned
            ' and keeps its earlier value.
            If airCapacity <> 0 Then
                sumWindQuantity = sumWindQuantity / airCapacity

                ' 温度差(室外)のΣ  [(kcal/kg)]
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / sumWindQuantity
            Else
                sumWindQuantity = 0
            End If

            ' 低圧力エンタルピー[(kcal/kg)]
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE

            ' 仮LowPressureSaturationEnthalpyを待避
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            ' 低圧力飽和温度[(°C)]
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ΔTc = 需要飽和圧力温度[(°C)] - 室内吸込温度(室温)
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTe = 外気湿球温度 - 低圧力飽和温度[(°C)]
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' ΔTc / ΔTe = ΔTc / 定格吸込蒸発圧力飽和温度差
            If .DeltaTe <> 0 Then
                ' A zero DeltaTe leaves the ratio unchanged; the ratio kept here later shrinks
                ' DeltaTe in step with DeltaTc when the max-Hz ratio exceeds the rated-Hz ratio.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' 低圧力   [MPa]
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比 = (最終吐出圧力（最終吐出圧力）+定数0.1) / (定格吸込圧力  [MPa]+定数0.1)
            If (.LowPressure + 0.1D) <> 0 Then
                ' The high side here is the prepared _preHighPressure; a zero denominator leaves
                ' CompressionRatio unchanged.
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            ' 冷媒比容量
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' 吸込蒸発圧力飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ' 吸込想定エンタルピー
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' capacityRatioQiHz holds the capacity ratio at rated frequency before it is capped.
            Dim capacityRatioQiHz As Decimal = 0

            ' The saved enthalpy is the one taken before LowPressure re-derived it. Only when it
            ' is below the rated low-side enthalpy does the unit-specific capacity calculation
            ' run; otherwise the prepared ratio is used as is.
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                ' 外気温の条件で能力を計算
                capacityRatioQiHz = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                ' 5℃Upの時の能力
                capacityRatioQiHz = _preCapacityRatioQi
            End If

            ' 定格Hzの能力比
            ' 5℃Up時より15℃時の能力比が高い場合、5℃Up時の値を編集　'S15M-23
            If capacityRatioQiHz > _preCapacityRatioQi Then
                ' This keeps CapacityRatioRatedHz equal to the smaller of capacityRatioQiHz and
                ' _preCapacityRatioQi.
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = capacityRatioQiHz
            End If

            ' 最大Hzの能力比
            If (.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy) < _preCapacityRatioQi Then
                ' The max-Hz ratio is the rated-Hz ratio times the surplus factor, capped at
                ' _preCapacityRatioQi and then multiplied by _forCalcCapacityRatio; for example,
                ' 0.8 × 1.15 = 0.92 stays under 1 and becomes 0.828 with a factor of 0.9.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If

            ' 外気比を掛ける
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            ' 高圧力飽和温度[(°C)]

            If _preCapacityRatioQi <> 0 Then
                ' The condensing temperature difference is scaled by the max-Hz ratio relative to
                ' _preCapacityRatioQi; for example, DeltaTc 25, ratio 0.828 and HeatDB 20 give
                ' 20.7 + 20 = 40.7 °C. A zero _preCapacityRatioQi leaves the previous temperature.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB
            End If

            ' 高圧力   [MPa]
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' ΔTc = 需要飽和圧力温度[(°C)] - 室内吸込温度(室温)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTe = 外気湿球温度 - 低圧力飽和温度[(°C)]
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' ΔTc / ΔTe = ΔTc / 定格吸込蒸発圧力飽和温度差　　4.2.6.1式3
            ' 機種ごとに設定した圧力比率を比較し、送風温度差の拡大の条件を計算
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                ' Holding DeltaTc/DeltaTe at the ratio found earlier makes a smaller DeltaTc give
                ' a proportionally smaller DeltaTe; otherwise DeltaTe stays the wet-bulb
                ' temperature minus the saturation temperature derived from LowPressure.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' 定格喫込蒸発圧力飽和温度
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe

            ' 定格吸込想定エンタルピー
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 低圧力   [MPa]
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比 = (最終吐出圧力（最終吐出圧力）+定数0.1) / (定格吸込圧力  [MPa]+定数0.1)
            If (.LowPressure + 0.1D) <> 0 Then
                ' This ratio uses the HighPressure of the scaled high-side temperature instead of
                ' _preHighPressure.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            ' 外気温COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' 圧縮機入力=(定格能力*最大Hzの能力比)/(外気温COP+1)
            If (.CompCOP + 1) <> 0 Then
                ' This first compressor input uses the max-Hz ratio and only feeds the InputRatio
                ' test; it is recomputed once the capacity ratio is settled.
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1)
            End If

            ' 外気状態が6(デフォルト6度条件)　ではないので22のルーチンを外気条件での実効として計算
            ' 室外機ファン入力
            .FanInput = 0
            ' The fan input computed here is kept and reused in the final OutsideInput.
            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += outdoorUnitResult.FanInput
            Next

            ' 外気入力 =定格圧縮機入力+室外機ファン入力
            .OutsideInput = .CompInput + .FanInput

            ' 名定格p2hに対する外気入力比
            ' → 外気入力割合 =外気入力/名定格p2h(2算定値)
            If _resultBase1.OutsideInput <> 0 Then
                ' InputRatio compares this input with the rated input from _resultBase1; a zero
                ' rated input leaves the previous ratio.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Above PiRatioH, CAPA_R_calc receives the current temperature differences, the rated
            ' DeltaTc, _preCompInput and the rated capacity along with .CapacityRatio and
            ' .CompressionRatio; otherwise the capacity ratio is simply the max-Hz ratio.
            If .InputRatio > _parent.PiRatioH Then
                ' 飽和温度最大計算 4.2.6.3（2）式
                CAPA_R_calc(_defaultInsideTemperature.HeatDB,
                            _defaultOutsideTemperature.HeatWB,
                            .DeltaTc,
                            .DeltaTe,
                            _resultBase1.DeltaTc,
                            .HighPressureSaturationTemperature,
                            .LowPressureSaturationEnthalpy,
                            _preCompInput,
                            _parent.WholeOutdoorUnits.HeatRatedCapacity,
                            .CapacityRatio,
                            .CompressionRatio,
                            _parent.CalculationMode)
            Else
                ' 能力比  →最大能力Qc＝Qc’＊ΔTcmax/ΔTcに置き換える
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            ' 外気6℃補正
            Dim outsideWetBulb As Decimal = _parent.OriginalOutTemp.HeatWB
            ' The correction applies only when the whole HorsePower is exactly 10; other sizes
            ' keep their capacity ratio. outsideWetBulb holds the original outside wet-bulb
            ' temperature.
            If (_parent.WholeOutdoorUnits.HorsePower = 10) Then
                ' At 5 °C or above the factor is 1. Between -1 and 5 °C the first quadratic
                ' applies, so 2 °C gives 0.0068 + 0.02 + 0.9233 = 0.9501. At -1 °C or below the
                ' second applies, so -5 °C gives 0.01 - 0.073 + 0.9293 = 0.8663.
                If (5 <= _parent.OriginalOutTemp.HeatWB) Then
                    ' 外気6℃のみの場合に実施(外気6℃補正(室内2・3[室]個同時運転)は実施しない)
                    .CapacityRatio = .CapacityRatio * 1D
                ElseIf (-1 < _parent.OriginalOutTemp.HeatWB) Then
                    ' 2級　y = 0.0017x^2 + 0.01x + 0.9233
                    .CapacityRatio = .CapacityRatio * (0.0017 * outsideWetBulb ^ 2 + 0.01 * outsideWetBulb + 0.9233)
                Else
                    ' 3級　y = 0.0004x^2 + 0.0146x + 0.9293
                    .CapacityRatio = .CapacityRatio * (0.0004 * outsideWetBulb ^ 2 + 0.0146 * outsideWetBulb + 0.9293)
                End If
            End If

            ' 圧力比は最低2.1に補正する
            If .CompressionRatio < 2.1D Then
                ' The floor is applied after the capacity ratio is set, so only the COP and inputs
                ' below see it; for example, 1.8 becomes 2.1.
                .CompressionRatio = 2.1D
            End If

            ' 外気温COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' 圧縮機入力=(定格能力*能力比)/(外気温COP+1)
            If (.CompCOP + 1) <> 0 Then
                ' The compressor input is recomputed with the final capacity ratio, while the fan
                ' input from the loop above is reused.
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1)
            End If

            ' 外気入力 =定格圧縮機入力+室外機ファン入力
            .OutsideInput = .CompInput + .FanInput

            ' 名定格p2hに対する外気入力比
            ' → 外気入力割合 =外気入力/名定格p2h(2算定値)
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' COP
            If (.InputRatio * _resultBase1.OutsideInput) <> 0 Then
                ' When _resultBase1.OutsideInput is nonzero, InputRatio times it equals
                ' OutsideInput, so COP is capacity ratio times rated capacity divided by
                ' OutsideInput.
                .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _resultBase1.OutsideInput)
            End If
        End With
    End Sub


    ''' <summary>low-vec5VRFの計算（計算準備）</summary>
    Private Sub CalculationPreparation_Ulr5vrf_Final()
        ' The capacity ratio follows the indoor temperature relative to 47; for example, a default
        ' of 20 and an actual 22 give (-25) / (-27) ≈ 0.926. A default of exactly 47 leaves the
        ' previous ratio.
        If (_defaultInsideTemperature.HeatDB - 47) <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If

        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' The rated condensing difference is scaled by the ratio and added to the actual indoor
        ' temperature; for example, 45, 20, 0.926 and 22 give 25 × 0.926 + 22 ≈ 45.15 °C.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' From here on the steps mirror the Base2 preparation, using the whole-unit low pressure
        ' and the same polynomial.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        Dim Tm As Decimal = 0
        Dim X As Decimal = _preLowPressureSaturationTemperature
        Tm = 0.000295465097800582 * X ^ 3 + 0.02372061 * X ^ 2 + 1.733412246 * X + 9.41350948
        _preLowPressureSaturationEnthalpy = Tm
        ' As in Base2, only the enthalpy difference is scaled by _forCalcCapacityRatio before the
        ' saturation temperature is recovered.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        X = _preLowPressureSaturationTemperature
        Tm = 0.000295465097800582 * X ^ 3 + 0.02372061 * X ^ 2 + 1.733412246 * X + 9.41350948
        _preLowPressureSaturationEnthalpy = Tm

        ' The input limit and compressor share are computed exactly as in Base2 and do not depend
        ' on the temperature-based ratio.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

End Class
