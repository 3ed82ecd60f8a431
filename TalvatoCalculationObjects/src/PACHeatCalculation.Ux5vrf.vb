' Computes heating performance figures for a group of outdoor units in three stages that share
' state through fields. CalculationST_Ux5vrf fills _resultBase1 at the default indoor and outdoor
' temperatures, working from fan air flow, pressures, saturation temperatures and enthalpies
' through to compressor input and COP. The two CalculationPreparation_Ux5vrf methods read
' _resultBase1 and set the _pre* fields, so they depend on the base1 pass having run first.
' CalculationOutsideTemperature6_Ux5vrf then fills _resultBase2 from those _pre* values and
' compares its results against _resultBase1. The two preparation methods differ only in how the
' capacity ratio and the indoor temperature are chosen.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase


    ' ************************************************************
    '		   	ｽｸﾛｰﾙ室外ｘ台計算base1計算
    ' ************************************************************
    Private Sub CalculationST_Ux5vrf()

        ' Every value below is written into _resultBase1 at the default indoor and outdoor
        ' temperatures. The later stages read AirRatioCapacity, OutsideTemperatureEnthalpy,
        ' OutsideMassQuantity, HighPressureSaturationTemperature, LowPressureSaturationEnthalpy,
        ' DeltaTc, RefrigerantRatioCapacity, FanInput and OutsideInput from here, so these must be
        ' set before either preparation method runs.
        With Me._resultBase1

            ' ************************************************************
            '	容量換算風量・定格時・外気
            ' ************************************************************
            .AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)

            ' ************************************************************
            '	定格時・定格外気温度（気温・湿度条件）の外気比エンタルピー
            ' ************************************************************
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB)

            ' ************************************************************
            '	外気風量
            ' ************************************************************
            .OutsideVolumeWindQuantity = Decimal.Zero

            ' The total is reset to zero just above, so running this again does not add to an
            ' earlier sum. Each unit's air volume is stored on its own result, and the sum over
            ' all units becomes the outside air volume.
            For Each workResult As PACResultOutdoorUnit In .OutdoorUnitResults
                workResult.VolumeWindQuantity = Me.Formula_CapacityWindQuantity( _
                        workResult.OutdoorUnit.HeatFanRPM _
                        , workResult.OutdoorUnit.HeatFanCount _
                        , workResult.OutdoorUnit.HorsePower _
                        , Me._parent.CalculationMode _
                    )
                .OutsideVolumeWindQuantity += workResult.VolumeWindQuantity
            Next

            ' ************************************************************
            '	外気質量流量
            ' ************************************************************
            If (.AirRatioCapacity <> 0) Then
                ' The mass flow is the total volume divided by the capacity-converted air ratio.
                ' When that ratio is zero, OutsideMassQuantity keeps whatever value it already
                ' held.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' ************************************************************
            '	高圧飽和温度
            ' ************************************************************
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatHighPressure)

            ' ************************************************************
            '		   	低圧飽和温度
            ' ************************************************************
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatLowPressure)


            ' ************************************************************
            '	低圧飽和温度の飽和エンタルピー
            ' ************************************************************
            Dim calc1 As Decimal = Decimal.Zero
            ' The first low-pressure saturation temperature comes from the whole-unit
            ' HeatLowPressure. The cubic below is evaluated in Double through Math.Pow and then
            ' converted back to Decimal.
            Dim lowTemp As Decimal = .LowPressureSaturationTemperature
            calc1 = CDec(0.000295465097800582 * Math.Pow(CDbl(lowTemp), 3) + 0.02372061 * Math.Pow(CDbl(lowTemp), 2) + 1.733412246 * CDbl(lowTemp) + 9.41350948)

            ' The ΔE below is the outside-air enthalpy minus this enthalpy. It is then used to
            ' derive a corrected enthalpy and evaporating temperature.
            .LowPressureSaturationEnthalpy = calc1

            ' ************************************************************
            '	ΔE
            ' ************************************************************
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' ************************************************************
            '	ΔEの値を用いてEteを修正する
            ' ************************************************************
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' ************************************************************
            '	Eteから蒸発温度を修正する
            ' ************************************************************
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ************************************************************
            '	低圧飽和温度の飽和エンタルピー
            ' ************************************************************
            lowTemp = .LowPressureSaturationTemperature
            ' Same cubic as above, now evaluated at the temperature that was derived back from the
            ' enthalpy.
            calc1 = CDec(0.000295465097800582 * Math.Pow(CDbl(lowTemp), 3) + 0.02372061 * Math.Pow(CDbl(lowTemp), 2) + 1.733412246 * CDbl(lowTemp) + 9.41350948)

            .LowPressureSaturationEnthalpy = calc1

            ' ************************************************************
            '	ΔE
            ' ************************************************************
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' ************************************************************
            '	ΔEの値を用いてEteを修正する
            ' ************************************************************
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' ************************************************************
            '	Eteから蒸発温度を修正する
            ' ************************************************************
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ************************************************************
            '	ΔTｃ
            ' ************************************************************
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            ' ************************************************************
            '	ΔTｅ
            ' ************************************************************
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' ************************************************************
            '	ΔTｃ/ΔTｅ
            ' ************************************************************
            If .DeltaTe <> 0 Then
                ' The ratio is stored only when ΔTe is nonzero. Otherwise DeltaTcDivideDeltaTe
                ' keeps its previous value, and the base2 stage reads that value again.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' ************************************************************
            '	定格時・低圧
            ' ************************************************************
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	圧縮比
            ' ************************************************************
            .CompressionRatio = (Me._parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' ************************************************************
            '	定格時・冷媒比容量
            ' ************************************************************
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' ************************************************************
            '	低圧飽和温度
            ' ************************************************************
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ' ************************************************************
            '	低圧飽和エンタルピー
            ' ************************************************************
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	高圧飽和温度
            ' ************************************************************
            .HighPressureSaturationTemperature = .DeltaTc + Me._defaultInsideTemperature.HeatDB

            ' ************************************************************
            '	高圧［MPaG]
            ' ************************************************************
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' ************************************************************
            '	ΔTｃ
            ' ************************************************************
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            ' ************************************************************
            '	ΔTｅ
            ' ************************************************************
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' ************************************************************
            '	低圧Me飽和温度[℃]
            ' ************************************************************
            .LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - .DeltaTe

            ' ************************************************************
            '	低圧Me飽和エンタルピー[kJ/kg]
            ' ************************************************************
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	定格時・低圧
            ' ************************************************************
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	圧縮比
            ' ************************************************************
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' ************************************************************
            '	圧縮機成績係数
            ' ************************************************************
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            ' ************************************************************
            '	圧縮機入力
            ' ************************************************************
            .CompInput = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)

            ' ************************************************************
            '	送風機入力
            ' ************************************************************
            .FanInput = Decimal.Zero

            ' Mirrors the air-volume loop. Each unit gets its own FanInput, and FanInput was reset
            ' to zero just above so the total is not doubled on a rerun. Example: two units at
            ' 0.15 each give a total of 0.30.
            For Each workResult As PACResultOutdoorUnit In .OutdoorUnitResults
                workResult.FanInput = Me.Formula_FanInput( _
                        workResult.OutdoorUnit.HeatFanRPM _
                        , workResult.OutdoorUnit.HeatFanCount _
                        , workResult.OutdoorUnit.HorsePower _
                        , Me._parent.CalculationMode _
                    )
                ' The total fan input is added to compressor input for OutsideInput. The base2
                ' preparation also subtracts it from the scaled input.
                .FanInput += workResult.FanInput
            Next

            ' ************************************************************
            '	外気入力
            ' ************************************************************
            .OutsideInput = .CompInput + .FanInput

            ' ************************************************************
            '	外気成績係数
            ' ************************************************************
            .COP = Me._parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
        End With
    End Sub

    ''' <summary>
    ''' Base2 preparation fixes the capacity ratio at 1 and keeps the default indoor temperature. It
    ''' needs _resultBase1 to be filled already, because it reads its high-pressure saturation
    ''' temperature, outside enthalpy, OutsideInput and FanInput.
    ''' </summary>
    Private Sub CalculationPreparation_Ux5vrf_Base2()
        ' With Qi at 1, the scalings below leave the base1 temperature difference unchanged.
        Me._preCapacityRatioQi = 1D

        ' Example: a rated capacity of 14 with Qi 1 and _forCalcCapacityRatio 0.5 gives a
        ' _preCapacity of 7.
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio


        ' The base1 condensing difference (ΔTc) is scaled by Qi and added back onto the default
        ' indoor temperature. With Qi = 1 this reproduces the base1 high-pressure saturation
        ' temperature.
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * Me._preCapacityRatioQi + Me._defaultInsideTemperature.HeatDB

        Me._preHighPressure = Formula_HighPressure(Me._preHighPressureSaturationTemperature)

        ' The low side starts again from the whole-unit HeatLowPressure, not from the corrected
        ' base1 low pressure.
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure

        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._preLowPressure)

        Dim calc1 As Decimal = Decimal.Zero
        Dim lowTemp As Decimal = Me._preLowPressureSaturationTemperature
        ' Same cubic form as in the base1 pass, evaluated at the saturation temperature for
        ' _preLowPressure.
        calc1 = CDec(0.000295465 * Math.Pow(CDbl(lowTemp), 3) + 0.02372061 * Math.Pow(CDbl(lowTemp), 2) + 1.733412246 * CDbl(lowTemp) + 9.41350948)
        Me._preLowPressureSaturationEnthalpy = calc1

        ' ΔE is scaled by _forCalcCapacityRatio. Example: outside enthalpy 40 and low enthalpy 30
        ' with a ratio of 0.5 give ΔE 5.
        Me._preDeltaE = (Me._resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio

        ' Continuing the example, the corrected enthalpy is 40 − 5 = 35. It is converted to a
        ' temperature next, and the cubic is then re-evaluated at that temperature.
        Me._preLowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE

        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy)

        lowTemp = Me._preLowPressureSaturationTemperature
        calc1 = CDec(0.000295465097800582 * Math.Pow(CDbl(lowTemp), 3) + 0.02372061 * Math.Pow(CDbl(lowTemp), 2) + 1.733412246 * CDbl(lowTemp) + 9.41350948)
        Me._preLowPressureSaturationEnthalpy = calc1

        ' The allowed outside input is the base1 input scaled by PiRatioH. Example: 4.0 × 1.2 =
        ' 4.8.
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatioH

        ' The fan share comes off to leave the compressor's budget. Continuing the example, 4.8 −
        ' 0.3 = 4.5. This value is passed to CAPA_R_calc when the input ratio exceeds PiRatioH.
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput
    End Sub

    ''' <summary>
    ''' Reads the _pre* fields set by a preparation method and the _resultBase1 values, and writes
    ''' everything into _resultBase2.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Ux5vrf()

        ' Note that _resultBase2 has its own OutdoorUnitResults, and their per-unit
        ' VolumeWindQuantity and FanInput are overwritten below.
        With Me._resultBase2
            ' ************************************************************
            '	容量換算風量・定格時・外気
            ' ************************************************************
            .AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)

            ' ************************************************************
            '	定格時・定格外気温度（気温・湿度条件）の外気比エンタルピー
            ' ************************************************************
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB)

            ' ************************************************************
            '	外気風量
            ' ************************************************************
            .OutsideVolumeWindQuantity = Decimal.Zero

            ' Same per-unit volume summation as in the base1 pass, stored on _resultBase2's unit
            ' results.
            For Each workResult As PACResultOutdoorUnit In .OutdoorUnitResults
                workResult.VolumeWindQuantity = Me.Formula_CapacityWindQuantity( _
                        workResult.OutdoorUnit.HeatFanRPM _
                        , workResult.OutdoorUnit.HeatFanCount _
                        , workResult.OutdoorUnit.HorsePower _
                        , Me._parent.CalculationMode _
                    )
                .OutsideVolumeWindQuantity += workResult.VolumeWindQuantity
            Next

            ' ************************************************************
            '	外気質量流量
            ' ************************************************************
            If (.AirRatioCapacity <> 0) Then
                ' If AirRatioCapacity is zero, OutsideMassQuantity is left as it was.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' ************************************************************
            '	外気のエンタルピー変化量
            ' ************************************************************
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi

            ' ************************************************************
            '	容量換算風量・定格時・外気
            ' ************************************************************
            Dim airRatioCapacitySum As Decimal = Decimal.Zero
            ' This recomputes the same capacity-converted air ratio as AirRatioCapacity, from the
            ' same default wet-bulb temperature. It is used to turn the summed volume below into a
            ' mass flow.
            Dim airRatioCapacityDefault As Decimal = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)

            ' The per-unit volumes are summed again without being stored. After the division this
            ' sum plays the role of this pass's mass flow.
            For Each workResult As PACResultOutdoorUnit In .OutdoorUnitResults
                airRatioCapacitySum += Me.Formula_CapacityWindQuantity( _
                        workResult.OutdoorUnit.HeatFanRPM _
                        , workResult.OutdoorUnit.HeatFanCount _
                        , workResult.OutdoorUnit.HorsePower _
                        , Me._parent.CalculationMode _
                    )
            Next

            ' SigmaDeltaE rescales ΔE by the ratio of base1 mass flow to this pass's mass flow.
            ' Example: ΔE 8 with base1 mass 2 and this mass 2 stays at 8. When the divisor is
            ' zero, SigmaDeltaE is not assigned and keeps its earlier value.
            If airRatioCapacityDefault <> 0 Then
                airRatioCapacitySum = airRatioCapacitySum / airRatioCapacityDefault
                .SigmaDeltaE = .DeltaE_Revision * Me._resultBase1.OutsideMassQuantity / airRatioCapacitySum
            Else
                airRatioCapacitySum = Decimal.Zero
            End If

            ' ************************************************************
            '	低圧飽和エンタルピー
            ' ************************************************************
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE

            ' The enthalpy is saved before it is replaced by the pressure-derived value further
            ' down. The comparison with base1 later in this method uses this saved value.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            ' ************************************************************
            '	低圧飽和温度
            ' ************************************************************
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ************************************************************
            '	ΔTｃ
            ' ************************************************************
            .DeltaTc = Me._preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            ' ************************************************************
            '	ΔTｅ
            ' ************************************************************
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' ************************************************************
            '	ΔTｃ/ΔTｅ
            ' ************************************************************
            If .DeltaTe <> 0 Then
                ' Stored only when ΔTe is nonzero. The ratio is read again later to rebuild ΔTe
                ' when the max-Hz ratio exceeds the rated-Hz ratio.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' ************************************************************
            '	定格時・低圧
            ' ************************************************************
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	圧縮比
            ' ************************************************************
            If .LowPressure + 0.1D <> 0 Then
                ' Uses the prepared high pressure. The +0.1 offsets appear in every compression
                ' ratio here. Example: (2.8 + 0.1) / (0.6 + 0.1) ≈ 4.14.
                .CompressionRatio = (Me._preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            ' ************************************************************
            '	定格時・冷媒比容量
            ' ************************************************************
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' ************************************************************
            '	低圧飽和温度
            ' ************************************************************
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ' ************************************************************
            '	低圧飽和エンタルピー
            ' ************************************************************
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' The rated-Hz capacity ratio is derived first and then clamped, so it never exceeds
            ' _preCapacityRatioQi.
            Dim workCapacityRatioRatedHz As Decimal = Decimal.Zero

            ' Capa_calc_miniVRF is consulted only when the saved enthalpy is below base1's
            ' low-pressure enthalpy. Otherwise the ratio is simply Qi.
            If .SaveLowPressureSaturationEnthalpy < Me._resultBase1.LowPressureSaturationEnthalpy Then
                workCapacityRatioRatedHz = Me.Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase1.RefrigerantRatioCapacity) * Me._preCapacityRatioQi

            Else
                workCapacityRatioRatedHz = Me._preCapacityRatioQi
            End If

            ' Clamp to at most Qi. Example: 1.05 with Qi 1 becomes 1.
            If workCapacityRatioRatedHz > Me._preCapacityRatioQi Then
                .CapacityRatioRatedHz = Me._preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = workCapacityRatioRatedHz
            End If

            ' The max-Hz ratio is the rated-Hz ratio times ToRatedCapacitySurplusEnergy, capped at
            ' Qi. Example: 0.8 × 1.1 = 0.88, which is below 1 and so is kept.
            If .CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < Me._preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = Me._preCapacityRatioQi
            End If

            ' The cap to Qi is applied before this scaling, so with _forCalcCapacityRatio above 1
            ' the result can exceed Qi.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * Me._forCalcCapacityRatio

            ' The condensing difference is scaled by the share of Qi that is reached. Example: ΔTc
            ' 20, max-Hz 0.8, Qi 1 and indoor 20 give 36. When Qi is zero, the high-pressure
            ' saturation temperature keeps its earlier value.
            If Me._preCapacityRatioQi <> 0 Then
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / Me._preCapacityRatioQi) + Me._defaultInsideTemperature.HeatDB
            End If

            ' ************************************************************
            '	高圧［MPaG]
            ' ************************************************************
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' ************************************************************
            '	ΔTｃ
            ' ************************************************************
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            ' ************************************************************
            '	ΔTｅ
            ' ************************************************************
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' When the max-Hz ratio exceeds the rated-Hz ratio, ΔTe is rebuilt from the new ΔTc
            ' using the stored ΔTc/ΔTe ratio. Example: ΔTc 16 with a ratio of 2 gives ΔTe 8. The
            ' low-side temperature, enthalpy and pressure below then follow from that ΔTe.
            If (.CapacityRatioMaxHz > .CapacityRatioRatedHz) AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' ************************************************************
            '	低圧Me飽和温度[℃]
            ' ************************************************************
            .LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - .DeltaTe

            ' ************************************************************
            '	低圧Me飽和エンタルピー[kJ/kg]
            ' ************************************************************
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	定格時・低圧
            ' ************************************************************
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' ************************************************************
            '	圧縮比
            ' ************************************************************
            If (.LowPressure + 0.1D) <> 0 Then
                ' Skipped when the denominator is zero, in which case the earlier compression
                ' ratio stays.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            ' ************************************************************
            '	圧縮機成績係数
            ' ************************************************************
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            ' ************************************************************
            '	圧縮機入力
            ' ************************************************************
            If .CompCOP + 1 <> 0 Then
                ' This first compressor input is based on the max-Hz capacity ratio. Example:
                ' rated 10 × 0.9 with a COP of 4 gives 9 / 5 = 1.8.
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1)
            End If

            ' ************************************************************
            '	送風機入力
            ' ************************************************************
            .FanInput = Decimal.Zero

            ' Fan input is summed per unit, exactly as in the base1 pass, from a zero start.
            For Each workResult As PACResultOutdoorUnit In .OutdoorUnitResults
                workResult.FanInput = Me.Formula_FanInput( _
                        workResult.OutdoorUnit.HeatFanRPM _
                        , workResult.OutdoorUnit.HeatFanCount _
                        , workResult.OutdoorUnit.HorsePower _
                        , Me._parent.CalculationMode _
                    )
                ' FanInput is not recomputed after the cycle branch below, so both outside-input
                ' sums use this total.
                .FanInput += workResult.FanInput
            Next

            ' ************************************************************
            '	外気入力
            ' ************************************************************
            .OutsideInput = .CompInput + .FanInput

            ' ************************************************************
            '	投入比
            ' ************************************************************
            If Me._resultBase1.OutsideInput <> 0 Then
                ' The input ratio compares this pass's input with base1's. Example: 4.4 / 4.0 =
                ' 1.1. It decides the branch below and is computed again after the capacity ratio
                ' is settled.
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            ' ************************************************************
            '	投入比によるサイクル計算
            ' ************************************************************
            If .InputRatio > Me._parent.PiRatioH Then
                ' Taken only when the input ratio exceeds PiRatioH, receiving the base1 ΔTc and
                ' the prepared compressor budget. The steps after this branch read .CapacityRatio
                ' and .CompressionRatio as they stand once it finishes.
                Me.CAPA_R_calc( _
                    Me._defaultInsideTemperature.HeatDB _
                    , Me._defaultOutsideTemperature.HeatWB _
                    , .DeltaTc _
                    , .DeltaTe _
                    , Me._resultBase1.DeltaTc _
                    , .HighPressureSaturationTemperature _
                    , .LowPressureSaturationEnthalpy _
                    , Me._preCompInput _
                    , Me._parent.WholeOutdoorUnits.HeatRatedCapacity _
                    , .CapacityRatio _
                    , .CompressionRatio _
                    , Me._parent.CalculationMode _
                )
            Else
                ' Within the allowed input, the capacity ratio is simply the max-Hz ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            ' Floor on the compression ratio before COP is recomputed. Example: 1.8 becomes 2.1,
            ' while 3.0 is kept.
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If
            ' ************************************************************
            '	圧縮機成績係数
            ' ************************************************************
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            ' ************************************************************
            '	圧縮機入力
            ' ************************************************************
            If .CompCOP + 1 <> 0 Then
                ' Recomputed with the settled CapacityRatio rather than the max-Hz ratio. The
                ' FanInput total from the loop above is reused.
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1)
            End If

            ' ************************************************************
            '	外気入力
            ' ************************************************************
            .OutsideInput = .CompInput + .FanInput

            ' ************************************************************
            '	投入比
            ' ************************************************************
            If Me._resultBase1.OutsideInput <> 0 Then
                ' The input ratio is updated from the final outside input. When base1's input is
                ' zero, the earlier ratio stays.
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            ' ************************************************************
            '	定格時・成績係数
            ' ************************************************************
            If .InputRatio * Me._resultBase1.OutsideInput <> 0 Then
                ' The denominator is InputRatio times base1 OutsideInput, which equals this pass's
                ' OutsideInput. Example: capacity ratio 0.9 × 10 over 2.25 gives a COP of 4.
                .COP = (.CapacityRatio * Me._parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * Me._resultBase1.OutsideInput)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Final preparation works like Base2 preparation, but the capacity ratio follows the actual
    ''' indoor temperature instead of being fixed at 1. It also needs _resultBase1 to be filled.
    ''' </summary>
    Private Sub CalculationPreparation_Ux5vrf_Final()
        ' When the default indoor temperature equals 47, the division is skipped and
        ' _preCapacityRatioQi keeps whatever value it held before, for example 1 from the Base2
        ' preparation.
        If (Me._defaultInsideTemperature.HeatDB - 47D) = 0 Then
        Else
            ' Qi is the ratio of the distances of the actual and default indoor temperatures from
            ' 47. Example: actual 25 and default 20 give −22 / −27 ≈ 0.815, and equal temperatures
            ' give 1.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.HeatDB - 47D) / (Me._defaultInsideTemperature.HeatDB - 47D)
        End If

        ' Example: rated 14 × Qi 0.815 × _forCalcCapacityRatio 1 ≈ 11.4.
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio

        ' Unlike the Base2 preparation, the scaled ΔTc is added onto the actual indoor
        ' temperature. Example: base1 ΔTc 20 × 0.815 + 25 ≈ 41.3.
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * Me._preCapacityRatioQi + Me._parent.InsideTemperature.HeatDB

        Me._preHighPressure = Formula_HighPressure(Me._preHighPressureSaturationTemperature)

        ' The low side again starts from the whole-unit HeatLowPressure and does not depend on Qi.
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure

        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._preLowPressure)

        Dim calc1 As Decimal = Decimal.Zero
        Dim lowTemp As Decimal = Me._preLowPressureSaturationTemperature
        calc1 = CDec(0.000295465097800582 * Math.Pow(CDbl(lowTemp), 3) + 0.02372061 * Math.Pow(CDbl(lowTemp), 2) + 1.733412246 * CDbl(lowTemp) + 9.41350948)
        Me._preLowPressureSaturationEnthalpy = calc1

        ' As in the Base2 preparation, ΔE is scaled by _forCalcCapacityRatio but not by Qi.
        Me._preDeltaE = (Me._resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio

        Me._preLowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE

        ' The temperature is derived back from the corrected enthalpy, and the cubic is then
        ' re-evaluated at that temperature for the stored enthalpy.
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy)

        lowTemp = Me._preLowPressureSaturationTemperature
        calc1 = CDec(0.000295465097800582 * Math.Pow(CDbl(lowTemp), 3) + 0.02372061 * Math.Pow(CDbl(lowTemp), 2) + 1.733412246 * CDbl(lowTemp) + 9.41350948)
        Me._preLowPressureSaturationEnthalpy = calc1

        ' The input budget uses the same PiRatioH scaling of the base1 input, independent of Qi.
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatioH

        ' The compressor budget is the scaled input minus the base1 fan total. Example: 4.8 − 0.3
        ' = 4.5.
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput
    End Sub

End Class
