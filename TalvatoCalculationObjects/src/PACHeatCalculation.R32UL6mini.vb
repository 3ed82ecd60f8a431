' Computes a heating operating point for the outdoor-air condition in two steps that share state
' through the class's `_pre…` fields. `CalculationPreparation_R32UL6mini_Final` derives the
' capacity ratio Qi from the inside dry-bulb and scales `_resultBase1` figures by it into those
' fields. `CalculationOutsideTemperature6_R32UL6mini` reads the fields together with
' `_resultBase1` and fills `_resultBase2` in order: air-side enthalpy and mass flow, low-pressure
' side, capacity ratios, high-pressure side, corrected low side, compressor and fan input, then
' COP. Preparation has to run first, or the calculation reads stale `_pre` values. Each
' intermediate value is written to `debugConsole` as it is produced.
Option Strict On
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    ' R32用　輸送冷凍コンテナ用　6mini用
    Private Sub CalculationOutsideTemperature6_R32UL6mini()
        debugConsole(vbCrLf & "----------Base2計算開始----------" & vbCrLf)

        ' Every value below is written through `result`, and the later steps read back values that
        ' earlier steps stored there.
        Dim result As PACCalculationHeatResultBase2 = _resultBase2

        result.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        debugConsole("空気比容積" & vbTab & result.AirRatioCapacity)

        result.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
        debugConsole("外気温エンタルピ" & vbTab & result.OutsideTemperatureEnthalpy & vbCrLf)

        ' The total is reset before the loop so that running the calculation again does not add
        ' onto an old sum.
        result.OutsideVolumeWindQuantity = 0

        For Each outdoorunit As PACResultOutdoorUnit In result.OutdoorUnitResults

            ' Each unit keeps its own wind quantity, and the sum across all units is the outdoor
            ' volume flow.
            outdoorunit.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorunit.OutdoorUnit.HeatFanRPM, outdoorunit.OutdoorUnit.HeatFanCount, outdoorunit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.OutsideVolumeWindQuantity += outdoorunit.VolumeWindQuantity

        Next
        debugConsole("室外風量(総和)" & vbTab & result.OutsideVolumeWindQuantity)

        ' With a zero specific volume the division is skipped, and `OutsideMassQuantity` keeps
        ' whatever value it already held.
        If result.AirRatioCapacity <> 0 Then
            result.OutsideMassQuantity = result.OutsideVolumeWindQuantity / result.AirRatioCapacity
        End If
        ' ΔE scales the gap between the outside enthalpy and `_preLowPressureSaturationEnthalpy`
        ' by Qi. After preparation that field holds the value it had when preparation was entered.
        debugConsole("室外風量(kg/min)" & vbTab & result.OutsideMassQuantity)

        ' ΔE
        result.DeltaE_Revision = (result.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
        debugConsole("ΔE(エバ)" & vbTab & result.DeltaE_Revision)

        ' 外気温の比容積
        Dim airRatioCapa As Decimal
        ' The wind sum and specific volume are worked out again into locals. ΣΔE then scales ΔE by
        ' the ratio of base1 mass flow to this mass flow. For example, ΔE 10, base1 mass 50 and
        ' current mass 40 give 12.5. When the specific volume is zero, ΣΔE is left as it was.
        Dim outsideWindQuantity As Decimal = 0
        airRatioCapa = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        For Each outdoorunit As PACResultOutdoorUnit In result.OutdoorUnitResults
            outsideWindQuantity += Formula_CapacityWindQuantity(outdoorunit.OutdoorUnit.HeatFanRPM, outdoorunit.OutdoorUnit.HeatFanCount, outdoorunit.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next
        If airRatioCapa <> 0 Then
            outsideWindQuantity = outsideWindQuantity / airRatioCapa
            result.SigmaDeltaE = (result.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / outsideWindQuantity
        Else
            outsideWindQuantity = Nothing
        End If
        debugConsole("ΣΔE" & vbTab & result.SigmaDeltaE)

        ' 低圧飽和エンタルピ
        result.LowPressureSaturationEnthalpy = result.OutsideTemperatureEnthalpy - result.SigmaDeltaE
        ' The first, enthalpy-based estimate is saved because `LowPressureSaturationEnthalpy` is
        ' overwritten later, while the rated-Hz check below compares this saved value with base1.
        result.SaveLowPressureSaturationEnthalpy = result.LowPressureSaturationEnthalpy
        debugConsole("低圧飽和E" & vbTab & result.LowPressureSaturationEnthalpy)

        ' 低圧飽和温度
        result.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(result.LowPressureSaturationEnthalpy)
        debugConsole("低圧飽和温度" & vbTab & result.LowPressureSaturationTemperature)

        ' ΔTc 
        result.DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        debugConsole("ΔTc(コンデ)" & vbTab & result.DeltaTc)

        ' ΔTe 
        result.DeltaTe = _defaultOutsideTemperature.HeatWB - result.LowPressureSaturationTemperature
        debugConsole("ΔTe(エバ)" & vbTab & result.DeltaTe)

        ' dTc/dTe
        If result.DeltaTe <> 0 Then
            ' The dTc/dTe ratio taken here is reused further down to rescale ΔTe. If ΔTe is zero,
            ' the ratio keeps its previous value.
            result.DeltaTcDivideDeltaTe = result.DeltaTc / result.DeltaTe
        End If
        debugConsole("dTc/dTe" & vbTab & result.DeltaTcDivideDeltaTe)

        ' 低圧
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        debugConsole("低圧" & vbTab & result.LowPressure)

        ' 圧縮比
        If result.LowPressure + 0.1D <> 0 Then
            ' Both pressures get 0.1 added before dividing. For example, (2.0+0.1)/(0.6+0.1) = 3.
            ' This ratio is replaced after the high side is corrected.
            result.CompressionRatio = (_preHighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        debugConsole("圧縮比" & vbTab & result.CompressionRatio)

        ' 冷媒比容積
        result.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(result.LowPressure)
        debugConsole("冷媒比容積" & vbTab & result.RefrigerantRatioCapacity & vbCrLf & vbCrLf)

        ' 低圧圧力(補正)
        debugConsole("低圧圧力(補正)" & vbTab & result.LowPressure)

        ' Saturation temperature is derived again from the pressure, and enthalpy from that
        ' temperature. This replaces the enthalpy-based estimate with values consistent with the
        ' pressure formula.
        result.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(result.LowPressure)
        debugConsole("低圧飽和温度" & vbTab & result.LowPressureSaturationTemperature)

        result.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(result.LowPressureSaturationTemperature)
        debugConsole("低圧飽和E" & vbTab & result.LowPressureSaturationEnthalpy)

        ' 能力比(定格Hz)
        Dim CapacityRatioRatedHz As Decimal = 0D
        ' Only when the saved enthalpy is below base1's does `Capa_calc_miniVRF` decide the
        ' rated-Hz ratio. Otherwise the ratio is Qi. Either way it is capped at Qi, so with Qi 1.2
        ' a helper result of 1.1 gives 1.32, which is cut back to 1.2.
        If result.SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
            CapacityRatioRatedHz = Capa_calc_miniVRF(result.OutsideTemperatureEnthalpy, result.SaveLowPressureSaturationEnthalpy, result.SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
        Else
            CapacityRatioRatedHz = _preCapacityRatioQi
        End If
        If CapacityRatioRatedHz > _preCapacityRatioQi Then
            result.CapacityRatioRatedHz = _preCapacityRatioQi
        Else
            result.CapacityRatioRatedHz = CapacityRatioRatedHz
        End If
        debugConsole("能力比(定格Hz)" & vbTab & result.CapacityRatioRatedHz)

        ' 能力比(MaxHz)
        If result.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
            result.CapacityRatioMaxHz = result.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
        Else
            result.CapacityRatioMaxHz = _preCapacityRatioQi
        End If
        debugConsole("能力比(MaxHz)" & vbTab & result.CapacityRatioMaxHz)

        ' This factor is applied after the cap, so the max-Hz ratio can end up above Qi.
        result.CapacityRatioMaxHz *= _forCalcCapacityRatio
        debugConsole("能力比(MaxHz)" & vbTab & result.CapacityRatioMaxHz)


        ' 高圧飽和温度
        If _preCapacityRatioQi <> 0 Then
            ' ΔTc is scaled by MaxHz/Qi and added to the default inside DB. For example, ΔTc 20
            ' with ratio 0.5 and DB 20 gives 30. When Qi is zero, the earlier temperature stays.
            result.HighPressureSaturationTemperature = result.DeltaTc * (result.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB
        End If
        debugConsole("高圧飽和温度" & vbTab & result.HighPressureSaturationTemperature)

        ' 高圧
        result.HighPressure = Formula_HighPressure(result.HighPressureSaturationTemperature)
        debugConsole("高圧" & vbTab & result.HighPressure)

        ' ΔTc 
        result.DeltaTc = result.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        debugConsole("ΔTc(コンデ)" & vbTab & result.DeltaTc)

        ' ΔTe 
        result.DeltaTe = _defaultOutsideTemperature.HeatWB - result.LowPressureSaturationTemperature
        debugConsole("ΔTe(エバ)" & vbTab & result.DeltaTe & vbCrLf)

        ' ΔTe(エバ)(補正)
        If result.CapacityRatioMaxHz > result.CapacityRatioRatedHz AndAlso result.DeltaTcDivideDeltaTe <> 0 Then
            result.DeltaTe = result.DeltaTc / result.DeltaTcDivideDeltaTe
        End If
        debugConsole("ΔTe(エバ)(補正)" & vbTab & result.DeltaTe)

        ' 低圧飽和温度(補正)
        result.LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - result.DeltaTe
        debugConsole("低圧飽和温度(補正)" & vbTab & result.LowPressureSaturationTemperature)

        ' 低圧飽和E(補正)
        result.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(result.LowPressureSaturationTemperature)
        debugConsole("低圧飽和E(補正)" & vbTab & result.LowPressureSaturationEnthalpy)


        ' 低圧(補正)
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        debugConsole("低圧(補正)" & vbTab & result.LowPressure & vbCrLf)

        ' 圧縮比
        If result.LowPressure + 0.1D <> 0 Then
            result.CompressionRatio = (result.HighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        debugConsole("圧縮比" & vbTab & result.CompressionRatio)


        ' コンプCOP
        result.CompCOP = Formula_CompCOP(result.CompressionRatio, _parent.CalculationMode)
        debugConsole("コンプCOP" & vbTab & result.CompCOP)

        ' コンプ入力
        If result.CompCOP + 1 <> 0 Then
            result.CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * result.CapacityRatioMaxHz / (result.CompCOP + 1)
        End If
        debugConsole("コンプ入力" & vbTab & result.CompInput)

        ' ファン入力
        result.FanInput = 0D
        For Each unit As PACResultOutdoorUnit In result.OutdoorUnitResults
            unit.FanInput = Formula_FanInput(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.FanInput += unit.FanInput
        Next
        debugConsole("ファン入力" & vbTab & result.FanInput)

        ' 室外入力
        result.OutsideInput = result.CompInput + result.FanInput
        debugConsole("室外入力" & vbTab & result.OutsideInput)

        ' 入力比
        If _resultBase1.OutsideInput <> 0 Then
            result.InputRatio = result.OutsideInput / _resultBase1.OutsideInput
        End If
        debugConsole("入力比" & vbTab & result.InputRatio)

        ' 能力比(補正)
        If result.InputRatio > _parent.PiRatio Then
            Call Me.CAPA_R_calc(_defaultInsideTemperature.HeatDB,
                                _defaultOutsideTemperature.HeatWB,
                                result.DeltaTc,
                                result.DeltaTe,
                                _resultBase1.DeltaTc,
                                result.HighPressureSaturationTemperature,
                                result.LowPressureSaturationEnthalpy,
                                _preCompInput,
                                _parent.WholeOutdoorUnits.HeatRatedCapacity,
                                result.CapacityRatio,
                                result.CompressionRatio,
                                _parent.CalculationMode)
        Else
            result.CapacityRatio = result.CapacityRatioMaxHz
        End If

        debugConsole("能力比(補正)" & vbTab & result.CapacityRatio)

        ' 圧縮比(補正)
        If result.CompressionRatio < _parent.DefaultCompression Then
            result.CompressionRatio = _parent.DefaultCompression
        End If
        debugConsole("圧縮比(補正)" & vbTab & result.CompressionRatio)

        ' コンプCOP
        result.CompCOP = Formula_CompCOP(result.CompressionRatio, _parent.CalculationMode)
        debugConsole("コンプCOP" & vbTab & result.CompCOP)

        ' コンプ入力
        If result.CompCOP + 1 <> 0 Then
            ' Compressor input is recomputed with the corrected capacity ratio, while the fan
            ' input from above is kept.
            result.CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * result.CapacityRatio / (result.CompCOP + 1)
        End If
        debugConsole("コンプ入力" & vbTab & result.CompInput)

        ' 室外入力
        result.OutsideInput = result.CompInput + result.FanInput
        debugConsole("室外入力" & vbTab & result.OutsideInput)

        ' 入力比
        If _resultBase1.OutsideInput <> 0 Then
            result.InputRatio = result.OutsideInput / _resultBase1.OutsideInput
        End If
        debugConsole("入力比" & vbTab & result.InputRatio & vbCrLf)

        ' COP
        If result.InputRatio * _resultBase1.OutsideInput <> 0 Then
            result.COP = result.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity / (result.InputRatio * _resultBase1.OutsideInput)
        End If
        debugConsole("COP" & vbTab & result.COP)

        ' This clears only the local reference, and `_resultBase2` keeps the computed values.
        result = Nothing

    End Sub

    ' 計算準備(Final) R32用　輸送冷蔵コンテナ用　6mini用
    Private Sub CalculationPreparation_R32UL6mini_Final()
        debugConsole(vbCrLf & "----------Final準備計算----------" & vbCrLf)
        ' The entry value is kept because the low-pressure chain below overwrites the field step
        ' by step and restores it at the end. `CalculationOutsideTemperature6_R32UL6mini` then
        ' reads the entry value.
        Dim saveEnthalpy As Decimal = _preLowPressureSaturationEnthalpy

        ' 能力比(Qi)
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then
            ' Qi compares both inside temperatures with 47. For example, inside DB 20 and default
            ' 27 give (20-47)/(27-47) = 1.35. When the default equals 47, Qi keeps its previous
            ' value.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If
        debugConsole("能力比Qi" & vbTab & _preCapacityRatioQi & vbCrLf)

        ' 能力(準備)
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        debugConsole("能力(準備)" & vbTab & _preCapacity)

        ' The prepared high saturation temperature scales base1's condensing temperature
        ' difference by Qi and adds the actual inside DB. For example, base1 45, default DB 20, Qi
        ' 1.2 and inside DB 19 give 25 × 1.2 + 19 = 49.
        debugConsole("室内DB(準備)" & vbTab & _parent.InsideTemperature.HeatDB)

        ' 計算高圧飽和温度
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB

        ' 計算高圧
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        debugConsole("高圧圧力(準備)" & vbTab & _preHighPressure)

        ' 計算高圧飽和温度
        debugConsole("高圧飽和温度(準備)" & vbTab & _preHighPressureSaturationTemperature)

        ' ΔE(補正)_低圧圧力計算用(外気WB6℃)
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
        ' ΔE uses the entry enthalpy saved above. Low saturation enthalpy, temperature and
        ' pressure then follow from it in turn, each step feeding the next.
        debugConsole("ΔE(補正)_低圧圧力計算用(外気WB6℃)" & vbTab & _preDeltaE)

        ' 低圧飽和E_低圧圧力計算用(外気WB6℃))
        _preLowPressureSaturationEnthalpy = (_resultBase1.OutsideTemperatureEnthalpy - _preDeltaE)
        debugConsole("低圧飽和E_低圧圧力計算用(外気WB6℃))" & vbTab & _preLowPressureSaturationEnthalpy)

        ' 低圧飽和温度_低圧圧力計算用(外気WB6℃)
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        debugConsole("低圧飽和温度_低圧圧力計算用(外気WB6℃)" & vbTab & _preLowPressureSaturationTemperature)

        ' 計算低圧
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)
        debugConsole("低圧圧力(準備)" & vbTab & _preLowPressure)

        ' 計算低圧飽和温度
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        debugConsole("低圧飽和温度(準備)" & vbTab & _preLowPressureSaturationTemperature)

        ' 計算低圧飽和E
        Dim saturationTemperature As Decimal = _preLowPressureSaturationTemperature
        ' The cubic is evaluated in Double and converted back with `CDec`, since `^` on Decimal
        ' yields Double under `Option Strict`.
        _preLowPressureSaturationEnthalpy = CDec(0.000295465097800582 * CDbl(saturationTemperature) ^ 3 + 0.02372061 * CDbl(saturationTemperature) ^ 2 + 1.733412246 * CDbl(saturationTemperature) + 9.41350948)
        debugConsole("低圧飽温飽和E(準備)" & vbTab & _preLowPressureSaturationEnthalpy)
        _preLowPressureSaturationEnthalpy = saveEnthalpy

        ' 計算室外入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        ' Prepared outdoor input scales base1's input by `PiRatio`, and base1's fan input is
        ' subtracted to get the compressor share passed to `CAPA_R_calc`. For example, 10 × 1.1 −
        ' 0.5 = 10.5.
        debugConsole("室外入力(準備)" & vbTab & _preOutsideInput)

        ' 計算コンプ入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
        debugConsole("コンプ入力(準備)" & vbTab & _preCompInput)

    End Sub

End Class
