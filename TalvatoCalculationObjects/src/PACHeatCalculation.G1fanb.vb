' Heating-mode performance calculation for the G1fanb path, run as three passes over shared state.
' A rated pass fills _resultBase1 from the input pressures, the default outside wet-bulb and the
' default indoor dry-bulb. A preparation pass then fills the _pre* fields. An off-rated pass fills
' _resultBase2 with capacity ratio, inputs and COP. There are two preparations: one fixes the
' capacity ratio Qi at 1, the other derives Qi from the actual indoor dry-bulb. Both preparations
' and the off-rated pass read _resultBase1, and the off-rated pass reads the _pre* values, so the
' rated pass must run first and one preparation must precede the off-rated pass.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region " Fields "

#End Region


#Region " Private Methods "


#Region " 次世代G1fanb,VHH3,H3i "

    ''' <summary>
    ''' Rated pass: builds the reference cycle and writes it to _resultBase1, whose input, fan
    ''' input, mass flow, low-side enthalpy, refrigerant specific volume and spreads the later
    ''' passes read. Compressor input inverts capacity = input × (CompCOP + 1); for example, rated
    ''' capacity 10 with CompCOP 4 gives input 2. The final COP divides by OutsideInput with no
    ''' guard, so compressor plus fan input must be nonzero.
    ''' </summary>
    Private Sub CalculationST_G1fanb()

        With _resultBase1

            ' 空気比容積
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            ' 外気温度エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            '-----------------------------------------------------------------------------
            ' 室外風量(総和)
            '-----------------------------------------------------------------------------
            .OutsideVolumeWindQuantity = 0

            ' Each unit's airflow comes from its heating fan speed, fan count and horsepower under
            ' the current calculation mode. The unit keeps its own value and adds it to the system
            ' total, so an empty unit list leaves the total at 0, and then the mass flow is 0
            ' whenever the air specific volume is nonzero.
            For Each result In .OutdoorUnitResults

                result.VolumeWindQuantity = Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += result.VolumeWindQuantity

            Next


            ' 室外風量(kg/min)
            If (.AirRatioCapacity <> 0) Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            ' 高圧飽和温度
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            ' 低圧飽和E
            Dim tempLowPressureSaturationEnthalpy As Decimal = 0

            ' Low-side saturation enthalpy is a cubic fit in saturation temperature. The ^
            ' operator evaluates it in Double, and the result is stored through a Decimal local.
            ' The same coefficients recur in every method of this file, so changing the fit means
            ' changing each copy.
            tempLowPressureSaturationEnthalpy = 0.000295465097800582 * .LowPressureSaturationTemperature ^ 3 + 0.02372061 * .LowPressureSaturationTemperature ^ 2 + 1.733412246 * .LowPressureSaturationTemperature + 9.41350948
            .LowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

            ' ΔE
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' 低圧飽和E
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' 低圧飽和E
            tempLowPressureSaturationEnthalpy = 0.000295465097800582 * .LowPressureSaturationTemperature ^ 3 + 0.02372061 * .LowPressureSaturationTemperature ^ 2 + 1.733412246 * .LowPressureSaturationTemperature + 9.41350948
            ' This repeats the enthalpy, ΔE and temperature round, so the saturation temperature
            ' carried forward is the one given by the enthalpy-to-temperature formula.
            .LowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

            ' ΔE
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' 低圧飽和E
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ΔTc(コンデ)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTe(エバ)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' dTc/dTe
            If (.DeltaTe <> 0) Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 冷媒比容積
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' 低圧飽和温度(補正)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ' 低圧飽和E(補正)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 高圧飽和温度
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB

            ' 高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' ΔTc(コンデ)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTe(エバ)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe

            ' 低圧飽和E
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' コンプCOP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' コンプ入力
            .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * 1D) / (.CompCOP + 1D)

            ' ファン入力
            .FanInput = 0

            ' By this point the low side has been rebuilt from the pressure formulas, and the
            ' compression ratio uses the formula-derived HighPressure instead of the input high
            ' pressure. The fan loop mirrors the airflow loop: each unit stores its share before
            ' it is added to the total.
            For Each result In .OutdoorUnitResults

                result.FanInput = Formula_FanInput(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += result.FanInput

            Next

            ' 室外入力
            .OutsideInput = .CompInput + .FanInput

            ' COP
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

        End With

    End Sub
#End Region


#Region " 次世代G1fanb,VHH3,H3i Base1 Base2 "

    ''' <summary>
    ''' Preparation with Qi fixed at 1. The high-side saturation temperature stays at the rated
    ''' value, since (Tc − DB) × 1 + DB = Tc. The low side is rebuilt from the input low pressure,
    ''' and its enthalpy spread to outside air is scaled by _forCalcCapacityRatio.
    ''' </summary>
    Private Sub CalculationPreparation_G1fanb_Base2()

        '------------------------------------------------
        ' 能力比Qi計算
        '------------------------------------------------
        _preCapacityRatioQi = 1D

        ' 現在能力
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        ' Scales the rated condenser spread by Qi around the default indoor dry-bulb. The
        ' resulting _preHighPressure feeds the first compression ratio of the off-rated pass.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB


        ' 高圧
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        ' 低圧
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        ' 低圧飽和温度
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        ' 低圧飽和E
        Dim tempLowPressureSaturationEnthalpy As Decimal = 0

        tempLowPressureSaturationEnthalpy = 0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948
        ' ΔE below scales the gap to outside enthalpy: outside 60 and low side 40 with a ratio of
        ' 0.5 give ΔE 10, which moves the low-side enthalpy to 50 before it is converted to a
        ' temperature.
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        ' ΔE
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio

        ' 低圧飽和E
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE

        ' 低圧飽和温度
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        '-----------------------------------------------------------------------------
        ' 低圧飽和E
        '-----------------------------------------------------------------------------
        tempLowPressureSaturationEnthalpy = 0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948

        ' The off-rated pass subtracts this enthalpy from outside enthalpy to get its ΔE. The
        ' budget after it is rated outdoor input × PiRatio − rated fan input, e.g. 3 × 1.2 − 0.2 =
        ' 3.4. It is passed to the capacity correction when the off-rated input ratio exceeds
        ' PiRatio.
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        '-----------------------------------------------------------------------------
        ' 外気入力(Pi後)
        '-----------------------------------------------------------------------------
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio


        '-----------------------------------------------------------------------------
        ' コンプ入力(Pi後)
        '-----------------------------------------------------------------------------
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

    ''' <summary>
    ''' Off-rated pass into _resultBase2. It starts from the prepared low-side enthalpy and
    ''' high-side temperature, finds the capacity ratio reachable at rated and at maximum frequency,
    ''' and rebuilds the cycle at that ratio. If the resulting input ratio exceeds PiRatio, it hands
    ''' the state to CAPA_R_calc. Each guarded step that is skipped leaves its property with
    ''' whatever value _resultBase2 already held.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_G1fanb()

        ' Each intermediate value goes to debugConsole with its label, in calculation order.
        debugConsole(vbCrLf & "----------Base2計算開始----------" & vbCrLf)

        With _resultBase2

#Region " 外気温度(DB/WB) "
            '----------------------------------------------------------------------------
            ' 空気比容積
            '----------------------------------------------------------------------------
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            debugConsole("空気比容積" & vbTab & .AirRatioCapacity)

            '----------------------------------------------------------------------------
            ' 外気温エンタルピー
            '----------------------------------------------------------------------------
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            debugConsole("外気温エンタルピ" & vbTab & .OutsideTemperatureEnthalpy & vbCrLf)

            '----------------------------------------------------------------------------
            ' 室外風量(総和)
            '----------------------------------------------------------------------------
            .OutsideVolumeWindQuantity = 0D

            ' Airflow total and mass flow are rebuilt for this pass as in the rated pass.
            ' OutsideMassQuantity is not assigned when the air specific volume is zero.
            For Each result In .OutdoorUnitResults

                result.VolumeWindQuantity = Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += result.VolumeWindQuantity

            Next

            debugConsole("室外風量(総和)" & vbTab & .OutsideVolumeWindQuantity)

            '-----------------------------------------------------------------------------
            ' 室外風量(kg/min)
            '-----------------------------------------------------------------------------
            If (.AirRatioCapacity <> 0) Then .OutsideMassQuantity = (.OutsideVolumeWindQuantity) / .AirRatioCapacity

            debugConsole("室外風量(kg/min)" & vbTab & .OutsideMassQuantity)

            '-----------------------------------------------------------------------------
            ' ΔE
            '-----------------------------------------------------------------------------
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi


            ' ΔE starts from the prepared low-side enthalpy rather than from a value computed in
            ' this pass, and is multiplied by Qi.
            debugConsole("ΔE(エバ)" & vbTab & .DeltaE_Revision)

            ' ΣΔE = ΔE(SD) 
            ' 外気風量比計算用
            Dim tempSigmaVolumeWindQuantity As Decimal = 0
            Dim tempAirRatioCapacity As Decimal = 0

            ' The airflow total is computed again with the same fan formula and wet-bulb, held in
            ' locals so the result's own totals are left as set above.
            tempAirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            For Each result In .OutdoorUnitResults
                tempSigmaVolumeWindQuantity += Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next

            ' Scales ΔE by rated mass flow over this pass's mass flow, so less air needs a larger
            ' enthalpy drop per kilogram. For example, ΔE 10, rated 100 kg/min and current 80
            ' kg/min give ΣΔE 12.5. With a zero air specific volume, SigmaDeltaE is not assigned
            ' and keeps its earlier value.
            If (tempAirRatioCapacity <> 0) Then
                tempSigmaVolumeWindQuantity = tempSigmaVolumeWindQuantity / tempAirRatioCapacity
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / tempSigmaVolumeWindQuantity
            Else
                tempSigmaVolumeWindQuantity = 0D
            End If

            debugConsole("ΣΔE" & vbTab & .SigmaDeltaE)

            '-----------------------------------------------------------------------------
            ' 低圧飽和E
            '-----------------------------------------------------------------------------
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE

            ' 低圧飽和Eの保存
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            ' The enthalpy was copied before the low side is recomputed from pressure, because the
            ' rated-frequency capacity test compares this pre-correction value with the rated
            ' pass.
            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            '-----------------------------------------------------------------------------
            ' 低圧飽和温度
            '-----------------------------------------------------------------------------
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)


            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            '----------------------------------------------------------------------------
            ' ΔTc(コンデ)
            '----------------------------------------------------------------------------
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' ΔTc comes from the prepared high-side temperature, so it carries the Qi scaling of
            ' whichever preparation ran.
            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc)

            '----------------------------------------------------------------------------
            ' ΔTe(エバ)
            '----------------------------------------------------------------------------
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe)

            '----------------------------------------------------------------------------
            ' dTc/dTe
            '----------------------------------------------------------------------------
            If (.DeltaTe <> 0) Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            ' dTc/dTe is assigned only when ΔTe is nonzero. It is read again only by the ΔTe
            ' correction, which restores this spread ratio after the high side is rescaled.
            debugConsole("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe)

            ' Def SH18.2 -> G1fanb 2018 
            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            debugConsole("低圧" & vbTab & .LowPressure)

            ' 圧縮比
            If (.LowPressure + 0.1D) <> 0 Then .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' This compression ratio pairs the prepared high pressure with the ΣΔE-based low
            ' pressure. Both pressures and the ratio are recomputed once the capacity ratio is
            ' known.
            debugConsole("圧縮比" & vbTab & .CompressionRatio)

            ' 冷媒比容積
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            debugConsole("冷媒比容積" & vbTab & .RefrigerantRatioCapacity & vbCrLf & vbCrLf)


            '----------------------------------------------------------------------------
            ' 低圧飽和温度(補正)
            '----------------------------------------------------------------------------
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            '----------------------------------------------------------------------------
            ' 低圧飽和E
            '----------------------------------------------------------------------------
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            '----------------------------------------------------------------------------
            ' 能力比(定格Hz)
            '----------------------------------------------------------------------------
            Dim tempCapacityRatioRatedHz As Decimal = 0D


            ' The rated-frequency ratio is reduced only when the saved low-side enthalpy lies
            ' below the rated pass's value; otherwise it stays at Qi. Capa_calc_miniVRF receives
            ' outside enthalpy, that saved enthalpy, ΣΔE and the rated refrigerant specific
            ' volume, and its result is multiplied by Qi.
            If (.SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy) Then
                tempCapacityRatioRatedHz = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                tempCapacityRatioRatedHz = _preCapacityRatioQi
            End If

            ' Caps the ratio at Qi, so the rated-frequency ratio never exceeds it even when the
            ' scaled helper result is larger.
            .CapacityRatioRatedHz = If(tempCapacityRatioRatedHz > _preCapacityRatioQi, _preCapacityRatioQi, tempCapacityRatioRatedHz)

            debugConsole("能力比(定格Hz)" & vbTab & .CapacityRatioRatedHz)

            '----------------------------------------------------------------------------
            ' 能力比(MaxHz)
            '----------------------------------------------------------------------------
            .CapacityRatioMaxHz = If((.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy) < _preCapacityRatioQi, .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy, _preCapacityRatioQi)

            ' The maximum-frequency ratio multiplies the rated-frequency ratio by
            ' ToRatedCapacitySurplusEnergy, capped at Qi. With Qi 1, 0.8 × 1.15 gives 0.92, while
            ' 0.9 × 1.15 = 1.035 is capped at 1.
            debugConsole("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz)

            ' _forCalcCapacityRatio is applied after the cap, so 0.92 with a factor of 0.5 becomes
            ' 0.46. Every later step, including the ΔTe correction test, sees this scaled value.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            debugConsole("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz)

            '----------------------------------------------------------------------------
            ' 高圧飽和温度
            '----------------------------------------------------------------------------
            If (_preCapacityRatioQi <> 0) Then
                ' Rescales the prepared condenser spread by MaxHz/Qi: spread 20, ratio 0.9, Qi 1
                ' and indoor 20 give 18 + 20 = 38. With Qi zero the assignment is skipped and the
                ' temperature keeps its earlier value.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _defaultInsideTemperature.HeatDB
            End If

            debugConsole("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)

            '----------------------------------------------------------------------------
            ' 高圧
            '----------------------------------------------------------------------------
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            debugConsole("高圧" & vbTab & .HighPressure)

            '----------------------------------------------------------------------------
            ' ΔTc(コンデ)
            '----------------------------------------------------------------------------
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc)

            '----------------------------------------------------------------------------
            ' ΔTe(エバ)
            '----------------------------------------------------------------------------
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature


            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe & vbCrLf)

            '----------------------------------------------------------------------------
            ' ΔTe(エバ)_補正
            '----------------------------------------------------------------------------
            If (.CapacityRatioMaxHz > .CapacityRatioRatedHz) Then
                ' When maximum-frequency capacity exceeds the rated-frequency value, ΔTe is reset
                ' so ΔTc/ΔTe keeps its earlier ratio; for example, ΔTc 18 and ratio 2 give ΔTe 9.
                ' Otherwise ΔTe stays as derived from the pressure-based low side.
                If (.DeltaTcDivideDeltaTe <> 0) Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' From this ΔTe the low side is rebuilt in order: saturation temperature, enthalpy,
            ' pressure, then the compression ratio with the rescaled high pressure.
            debugConsole("ΔTe(エバ)(補正)" & vbTab & .DeltaTe)

            '-----------------------------------------------------------------------------
            ' 低圧飽和温度_補正
            '-----------------------------------------------------------------------------
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe

            debugConsole("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)

            '-----------------------------------------------------------------------------
            ' 低圧飽和E
            '-----------------------------------------------------------------------------
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            debugConsole("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)

            '----------------------------------------------------------------------------
            ' 低圧_補正
            '----------------------------------------------------------------------------
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            debugConsole("低圧(補正)" & vbTab & .LowPressure & vbCrLf)

            '----------------------------------------------------------------------------
            ' 圧縮比
            '----------------------------------------------------------------------------
            If (.LowPressure + 0.1D) <> 0 Then .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            debugConsole("圧縮比" & vbTab & .CompressionRatio)

            '----------------------------------------------------------------------------
            ' コンプCOP 計算
            '----------------------------------------------------------------------------
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            debugConsole("コンプCOP" & vbTab & .CompCOP)

            '----------------------------------------------------------------------------
            ' コンプ入力
            '----------------------------------------------------------------------------
            If (.CompCOP + 1D) <> 0 Then .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1D)

            ' The first compressor input is rated capacity × maximum-frequency ratio over CompCOP
            ' + 1, e.g. 10 × 0.9 / 4.5 = 2.
            debugConsole("コンプ入力" & vbTab & .CompInput)

            '----------------------------------------------------------------------------
            ' ファン入力
            '----------------------------------------------------------------------------
            .FanInput = 0

            ' Fan input uses the same per-unit formula and arguments as the rated pass, so it does
            ' not change with the capacity ratio.
            For Each result In .OutdoorUnitResults

                result.FanInput = Formula_FanInput(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += result.FanInput

            Next


            debugConsole("ファン入力" & vbTab & .FanInput)

            ' 室外入力
            .OutsideInput = .CompInput + .FanInput


            debugConsole("室外入力" & vbTab & .OutsideInput)

            ' 入力比
            If (_resultBase1.OutsideInput <> 0) Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput


            debugConsole("入力比" & vbTab & .InputRatio)

            ' The input ratio is this pass's outdoor input over the rated one. Above PiRatio,
            ' CAPA_R_calc receives the current spreads, high-side temperature, low-side enthalpy,
            ' rated ΔTc and the prepared compressor budget, along with CapacityRatio and
            ' CompressionRatio, which the steps below read. At or below PiRatio, e.g. 3.3 / 3 =
            ' 1.1 against 1.2, the maximum-frequency ratio is used as is.
            If (.InputRatio > _parent.PiRatio) Then
                ' 能力比(補正)
                CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            ' With the capacity ratio settled, the compression ratio is floored at
            ' DefaultCompression before CompCOP, compressor input, outdoor input and input ratio
            ' are recomputed. For example, 1.5 against a floor of 2 is evaluated as 2.
            debugConsole("能力比(補正)" & vbTab & .CapacityRatio)

            ' 圧縮比(補正)
            If (.CompressionRatio < _parent.DefaultCompression) Then .CompressionRatio = _parent.DefaultCompression

            debugConsole("圧縮比(補正)" & vbTab & .CompressionRatio)

            ' コンプCOP 計算(補正)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            debugConsole("コンプCOP" & vbTab & .CompCOP)

            ' コンプ入力(補正)
            If (.CompCOP + 1D) <> 0 Then .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1D)

            debugConsole("コンプ入力" & vbTab & .CompInput)

            ' 室外入力(補正)
            .OutsideInput = .CompInput + .FanInput

            debugConsole("室外入力" & vbTab & .OutsideInput)

            ' 入力比
            If (_resultBase1.OutsideInput <> 0) Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput

            debugConsole("入力比" & vbTab & .InputRatio & vbCrLf)

#Region " COP "
            '----------------------------------------------------------------------------
            ' COP 計算
            '----------------------------------------------------------------------------
            If .InputRatio * _resultBase1.OutsideInput <> 0 Then
                ' Because InputRatio was just set to OutsideInput over the rated input, this
                ' denominator equals this pass's OutsideInput whenever the rated input is nonzero.
                ' If the product is zero, COP is not assigned.
                .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _resultBase1.OutsideInput)
            End If

            debugConsole("COP" & vbTab & .COP)

#End Region

#End Region

        End With


    End Sub

    ''' <summary>
    ''' Preparation from the actual indoor dry-bulb. The high side is the rated condenser spread
    ''' scaled by Qi plus the actual indoor temperature, while the off-rated pass still measures its
    ''' spreads against the default indoor temperature.
    ''' </summary>
    Private Sub CalculationPreparation_G1fanb_Final()

        '-----------------------------------------------------------------------------
        '能力比Qi計算
        '-----------------------------------------------------------------------------
        If (_defaultInsideTemperature.HeatDB - 47D) <> 0 Then
            ' Qi falls linearly to zero as the actual indoor temperature approaches 47: default 20
            ' and actual 25 give (25 − 47)/(20 − 47) ≈ 0.815. A default of 47 skips the assignment
            ' and keeps the previous Qi.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47D) / (_defaultInsideTemperature.HeatDB - 47D)
        End If

        '-----------------------------------------------------------------------------
        ' 現在能力
        '-----------------------------------------------------------------------------
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        '-----------------------------------------------------------------------------
        ' 高圧飽和温度
        '-----------------------------------------------------------------------------
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB

        '-----------------------------------------------------------------------------
        ' 高圧
        '-----------------------------------------------------------------------------
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '-----------------------------------------------------------------------------
        ' 低圧
        '-----------------------------------------------------------------------------
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        '-----------------------------------------------------------------------------
        ' 低圧飽和温度
        '-----------------------------------------------------------------------------
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        '-----------------------------------------------------------------------------
        ' 低圧飽和E
        '-----------------------------------------------------------------------------
        Dim tempLowPressureSaturationEnthalpy As Decimal = 0D

        ' The low side is built as in the Qi = 1 preparation and does not depend on Qi; only
        ' _forCalcCapacityRatio scales its enthalpy spread.
        tempLowPressureSaturationEnthalpy = 0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        '-----------------------------------------------------------------------------
        ' ΔE
        '-----------------------------------------------------------------------------
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio

        '-----------------------------------------------------------------------------
        '低圧飽和E
        '-----------------------------------------------------------------------------
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE

        '-----------------------------------------------------------------------------
        ' 低圧飽和温度
        '-----------------------------------------------------------------------------
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        '-----------------------------------------------------------------------------
        ' 低圧飽和E
        '-----------------------------------------------------------------------------
        tempLowPressureSaturationEnthalpy = 0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948

        ' The off-rated pass multiplies its ΔE by Qi. The compressor budget below follows the same
        ' PiRatio rule as in the Qi = 1 preparation.
        _preLowPressureSaturationEnthalpy = tempLowPressureSaturationEnthalpy

        '-----------------------------------------------------------------------------
        ' 外気入力(Pi後)
        '-----------------------------------------------------------------------------
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '-----------------------------------------------------------------------------
        ' コンプ入力(Pi後)
        '-----------------------------------------------------------------------------
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

#End Region


#End Region

End Class
