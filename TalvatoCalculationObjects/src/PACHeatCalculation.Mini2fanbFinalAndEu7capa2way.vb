' Heating-mode capacity, input and COP calculations for a set of outdoor units, built from a rated
' result and temperature-corrected variants. Calculation_Eu7capa2way is the entry point. It adds
' per-unit result objects to four result sets and runs the rated step. It returns early for a
' ratio above 100 or for rated conditions, and otherwise runs the Eu7capa2way preparation, base
' and final passes, first at 100% when the indoor/outdoor ratio is below 100. The Mini2fanb
' routines share state through the _pre* fields written by CalculationPreparation_Mini2fanb_Final
' and through _forCalcCapacityRatio. The outside-temperature routine fills _resultBase2 and the
' final routine fills _result, and both read _resultBase1 values that must already be set.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "戻り値となる計算結果 #1"
#End Region
#Region "戻り値となる計算結果 #2"
#End Region
#Region "戻り値となる計算結果"
#End Region
#Region "保存用の計算結果"
#End Region
#Region "戻り値となる計算結果 #3"
#End Region

#Region "定格時Input"
#End Region
#Region "結果#2のΔTc保持"
#End Region

    ''' <summary>
    ''' Fills _resultBase2 at the default outside wet-bulb and default inside dry-bulb temperatures,
    ''' scaled by _preCapacityRatioQi. It reads _preHighPressure,
    ''' _preHighPressureSaturationTemperature, _preLowPressureSaturationEnthalpy and _preCompInput,
    ''' so those must be set before it runs.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Mini2fanb()
        With Me._resultBase2
            .AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB)

            ' Reset before summing, so the total covers only this pass's outdoor units.
            .OutsideVolumeWindQuantity = 0
            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorUnitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next
            ' When AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it already
            ' had.
            If .AirRatioCapacity <> 0D Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' Enthalpy gap between outside air and the prepared low-pressure saturation enthalpy,
            ' scaled by the inside-temperature capacity ratio.
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi

            ' The wind quantity is summed again into a local buffer so the mass flow can be
            ' divided into SigmaDeltaE without touching the stored totals.
            Dim buf_OutsideVolumeWindQuantity As Decimal = 0D
            Dim buf_airRatioCapacity As Decimal = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)
            For Each definedOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                buf_OutsideVolumeWindQuantity += Formula_CapacityWindQuantity(definedOutdoorUnit.OutdoorUnit.HeatFanRPM, definedOutdoorUnit.OutdoorUnit.HeatFanCount, definedOutdoorUnit.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Next
            If buf_airRatioCapacity <> 0D Then
                buf_OutsideVolumeWindQuantity = buf_OutsideVolumeWindQuantity / buf_airRatioCapacity
                ' Rescales the enthalpy gap by the rated-to-current mass flow ratio. Example:
                ' DeltaE_Revision 4, base1 mass 100, current mass 80 gives 5. When the air ratio
                ' is zero, SigmaDeltaE is left unchanged.
                .SigmaDeltaE = (.DeltaE_Revision * Me._resultBase1.OutsideMassQuantity) / buf_OutsideVolumeWindQuantity
            Else
                buf_OutsideVolumeWindQuantity = 0D
            End If

            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            ' The pre-rounding enthalpy is kept so the capacity-ratio branch below compares it,
            ' not the value recomputed from LowPressure.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' DeltaTc uses the prepared high-pressure temperature; its ratio to DeltaTe is stored
            ' so DeltaTe can later be rebuilt from a new DeltaTc.
            .DeltaTc = Me._preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0D Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' The 0.1 is added to both pressures before dividing, and the guard skips the ratio
            ' when the shifted denominator is zero.
            If .LowPressure + 0.1D <> 0D Then
                .CompressionRatio = (Me._preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            .RefrigerantRatioCapacity = Me.Formula_RefrigerantRatioCapacity(.LowPressure)

            ' Temperature and enthalpy are recomputed from LowPressure so all three low-side
            ' values come from the same formulas.
            .LowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Me.Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)


            ' 能力比率（定格Hz）
            Dim buf_capacityRatio As Decimal = 0D
            ' Only when the low-side enthalpy has fallen below the rated one is Capa_calc_miniVRF
            ' applied. Otherwise the ratio is Qi itself, and either way the result is capped at
            ' Qi.
            If .SaveLowPressureSaturationEnthalpy < Me._resultBase1.LowPressureSaturationEnthalpy Then
                buf_capacityRatio = Me.Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase1.RefrigerantRatioCapacity) * Me._preCapacityRatioQi
            Else
                buf_capacityRatio = Me._preCapacityRatioQi
            End If
            If buf_capacityRatio > Me._preCapacityRatioQi Then
                .CapacityRatioRatedHz = Me._preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = buf_capacityRatio
            End If

            ' Boosted rated-Hz ratio, capped at Qi. Example: RatedHz 0.9, surplus 1.2 gives 1.08,
            ' capped to Qi 1.0.
            If .CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < Me._preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = Me._preCapacityRatioQi
            End If

            ' Scaled by the indoor/outdoor ratio, so 1.0 at 80% becomes 0.8.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * Me._forCalcCapacityRatio

            If Me._preCapacityRatioQi <> 0D Then
                ' High-side temperature rise shrinks in proportion to MaxHz/Qi. Example: DeltaTc
                ' 25, MaxHz 0.8, Qi 1 gives 20 above inside HeatDB. Skipped when Qi is zero.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / Me._preCapacityRatioQi)) + Me._defaultInsideTemperature.HeatDB
            End If

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' DeltaTc is recomputed from the new high-side temperature, replacing the value used
            ' for the stored ratio.
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' Only when MaxHz exceeds RatedHz is DeltaTe rebuilt from the stored ratio. Example:
            ' ratio 2, DeltaTc 20 gives DeltaTe 10.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0D Then
                .DeltaTe = (.DeltaTc / .DeltaTcDivideDeltaTe)
            End If

            '最終低圧
            .LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - .DeltaTe
            ' The final low-side temperature is taken from DeltaTe, then enthalpy and pressure are
            ' derived from it.
            .LowPressureSaturationEnthalpy = Me.Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)

            If .LowPressure + 0.1D <> 0D Then
                ' The compression ratio now uses this pass's HighPressure instead of
                ' _preHighPressure.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            '関係式（4.23）
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            If .CompCOP + 1D <> 0D Then
                ' Compressor input is capacity divided by (COP + 1). Example: rated 10, MaxHz 0.8,
                ' CompCOP 3 gives 2.
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1D)
            End If

            '最大FanInput
            .FanInput = 0D
            ' Each unit's fan input is written on its own result object in this set, and their sum
            ' forms FanInput.
            For Each item As PACResultOutdoorUnit In .OutdoorUnitResults
                item.FanInput = Me.Formula_FanInput(item.OutdoorUnit.HeatFanRPM, item.OutdoorUnit.HeatFanCount, item.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += item.FanInput
            Next

            '最大Input
            .OutsideInput = .CompInput + .FanInput

            'Input比率
            If Me._resultBase1.OutsideInput <> 0D Then
                ' InputRatio is relative to the rated outside input and keeps its previous value
                ' when that input is zero.
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            ' When the input ratio exceeds the parent's PiRatio, CAPA_R_calc is given the
            ' temperatures, DeltaTc/DeltaTe, the rated DeltaTc and the _preCompInput limit,
            ' together with CapacityRatio and CompressionRatio.
            If .InputRatio > Me._parent.PiRatio Then
                ' Input上限を超える場合、能力比率と圧縮比を再計算
                CAPA_R_calc(Me._defaultInsideTemperature.HeatDB, _
                        Me._defaultOutsideTemperature.HeatWB, _
                        .DeltaTc, _
                        .DeltaTe, _
                        Me._resultBase1.DeltaTc, _
                        .HighPressureSaturationTemperature, _
                        .LowPressureSaturationEnthalpy, _
                        Me._preCompInput, _
                        Me._parent.WholeOutdoorUnits.HeatRatedCapacity, _
                        .CapacityRatio, _
                        .CompressionRatio, _
                        Me._parent.CalculationMode)
            Else
                ' Within the limit, the capacity ratio is the maximum-Hz ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            '圧縮比が2.1未満の場合、圧縮比 = 2.1として扱う
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If

            ' 圧縮比と能力比率からInputとCOPを再計算
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            ' Input, input ratio and COP are recomputed from the final capacity ratio and the
            ' floored compression ratio; FanInput is reused from above.
            If .CompCOP + 1D <> 0D Then
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1D)
            End If

            .OutsideInput = .CompInput + .FanInput

            If Me._resultBase1.OutsideInput <> 0D Then
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            If (.InputRatio * Me._resultBase1.OutsideInput) <> 0D Then
                ' COP is capacity over absolute input, since InputRatio × rated input equals
                ' OutsideInput.
                .COP = (.CapacityRatio * Me._parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * Me._resultBase1.OutsideInput)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Sets the _pre* fields used by both Mini2fanb passes from _resultBase1 and the parent's
    ''' inside temperature. It ends by setting _preOutsideInput to the rated input × PiRatio and
    ''' _preCompInput to that limit minus the rated fan input.
    ''' </summary>
    Private Sub CalculationPreparation_Mini2fanb_Final()
        If (Me._defaultInsideTemperature.HeatDB - 47D) <> 0D Then
            ' Ratio of the actual to the default inside dry-bulb, each offset by 47. Example:
            ' default 20 and actual 25 give -22/-27 ≈ 0.815, and equal temperatures give 1. When
            ' the default is 47 the field keeps its prior value.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.HeatDB - 47D) / (Me._defaultInsideTemperature.HeatDB - 47D)
        End If
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio

        ' Shifts the rated high-side rise by Qi onto the actual inside temperature. Example: rated
        ' 45, default 20, Qi 0.815, inside 25 gives about 45.37.
        Me._preHighPressureSaturationTemperature = ((Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * Me._preCapacityRatioQi) + Me._parent.InsideTemperature.HeatDB

        Me._preHighPressure = Me.Formula_HighPressure(Me._preHighPressureSaturationTemperature)

        '低圧初期値
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure

        Me._preLowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperature(Me._preLowPressure)


        '低圧飽和エンタルピー
        Dim h As Decimal = 0D
        Dim x As Decimal = Me._preLowPressureSaturationTemperature
        ' Cubic polynomial in the saturation temperature, computed in Double through Math.Pow and
        ' converted back by CDec, which raises OverflowException if the result is outside the
        ' Decimal range.
        h = CDec((0.000295465097800582 * Math.Pow(x, 3D)) + (0.02372061 * Math.Pow(x, 2D)) + (1.733412246 * x) + 9.41350948)
        Me._preLowPressureSaturationEnthalpy = h

        ' The outside-to-low-side enthalpy gap is scaled by the capacity ratio, which moves the
        ' low side toward the outside enthalpy. Example: 30 and 20 at 0.5 give a gap of 5 and a
        ' new enthalpy of 25.
        Me._preDeltaE = (Me._resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio
        Me._preLowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE
        Me._preLowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy)
        x = Me._preLowPressureSaturationTemperature
        ' The temperature is recomputed from enthalpy and the same polynomial is applied again, so
        ' the stored enthalpy matches the polynomial at that temperature.
        h = CDec((0.000295465097800582 * Math.Pow(x, 3D)) + (0.02372061 * Math.Pow(x, 2D)) + (1.733412246 * x) + 9.41350948)
        Me._preLowPressureSaturationEnthalpy = h

        '上限値
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatio
        '上限
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput
    End Sub

    ''' <summary>
    ''' Fills _result at the parent's actual outside and inside temperatures. It follows the same
    ''' steps as the default-temperature pass, but compares against _resultBase2, uses a
    ''' flowchart-adjusted surplus factor and may override the low pressure below 6.
    ''' </summary>
    Private Sub CalculationFinal_Mini2fanb()
        With Me._result
            .AirRatioCapacity = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._parent.OutsideTemperature.HeatWB)

            '風量の計算
            '風量合計
            .OutsideVolumeWindQuantity = 0D
            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorUnitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next

            '風量合計から質量風量を求める
            If .AirRatioCapacity <> 0D Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' The enthalpy gap starts from _resultBase2's outside enthalpy, not the one just
            ' computed for the actual temperature.
            .DeltaE_Revision = (Me._resultBase2.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi

            Dim buf_OutsideVolumeWindQuantity As Decimal = 0D
            Dim buf_airRatioCapacity As Decimal = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)
            For Each definedOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                buf_OutsideVolumeWindQuantity += Formula_CapacityWindQuantity(definedOutdoorUnit.OutdoorUnit.HeatFanRPM, definedOutdoorUnit.OutdoorUnit.HeatFanCount, definedOutdoorUnit.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Next
            If buf_airRatioCapacity <> 0D Then
                buf_OutsideVolumeWindQuantity = buf_OutsideVolumeWindQuantity / buf_airRatioCapacity

                'Δe（風量修正）
                .SigmaDeltaE = (.DeltaE_Revision * Me._resultBase1.OutsideMassQuantity) / buf_OutsideVolumeWindQuantity
            Else
                buf_OutsideVolumeWindQuantity = 0D
            End If

            ' The low-side start point is the saturation enthalpy at the outside wet-bulb. If that
            ' is zero, LowPressureSaturationEnthalpy and its saved copy keep earlier values.
            Dim EnthalpyOX As Decimal = Formula_LowPressureSaturationEnthalpy(Me._parent.OutsideTemperature.HeatWB)
            If EnthalpyOX <> 0D Then
                .LowPressureSaturationEnthalpy = EnthalpyOX - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            '最大ΔTc（高圧（飽和）温度 - 室内温度）
            .DeltaTc = Me._preHighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB

            '最大ΔTe（外気温度 - 低圧（飽和）温度）
            .DeltaTe = Me._parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0D Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            If .LowPressure + 0.1D <> 0D Then
                .CompressionRatio = (Me._preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            .RefrigerantRatioCapacity = Me.Formula_RefrigerantRatioCapacity(.LowPressure)

            ' Below an outside wet-bulb of 6, LPcalc_miniVRF replaces LowPressure, after
            ' CompressionRatio and RefrigerantRatioCapacity were already computed from the earlier
            ' value.
            If Me._parent.OutsideTemperature.HeatWB < 6D Then
                .LowPressure = Me.LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity)
            End If

            .LowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Me.Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 能力比率（定格Hz）
            Dim buf_capacityRatio As Decimal = 0D
            ' The reference is _resultBase2's saved enthalpy, so this pass is compared against the
            ' default-temperature pass.
            If .SaveLowPressureSaturationEnthalpy < Me._resultBase2.SaveLowPressureSaturationEnthalpy Then
                buf_capacityRatio = Me.Capa_calc_miniVRF(EnthalpyOX, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity) * Me._preCapacityRatioQi
            Else
                buf_capacityRatio = Me._preCapacityRatioQi
            End If
            If buf_capacityRatio > Me._preCapacityRatioQi Then
                .CapacityRatioRatedHz = Me._preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = buf_capacityRatio
            End If


            ' The surplus factor is divided by the capacity ratio and passed through
            ' Flowchart_ToRatedCapacitySurplusEnergy. Example: 1.2 at 0.8 gives 1.5 before the
            ' flowchart. With a zero ratio it stays 0, which makes the product below 0.
            Me._toRatedCapacitySurplusEnergy = 0D
            If Me._forCalcCapacityRatio <> 0D Then
                Me._toRatedCapacitySurplusEnergy = Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / Me._forCalcCapacityRatio
                Me._toRatedCapacitySurplusEnergy = Me.Flowchart_ToRatedCapacitySurplusEnergy(Me._toRatedCapacitySurplusEnergy)
            End If

            ' The flowchart-adjusted surplus factor boosts RatedHz, with the result capped at Qi
            ' and then scaled by _forCalcCapacityRatio.
            If .CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy < Me._preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = Me._preCapacityRatioQi
            End If

            .CapacityRatioMaxHz = .CapacityRatioMaxHz * Me._forCalcCapacityRatio

            If Me._preCapacityRatioQi <> 0D Then
                ' As in the default pass: DeltaTc × MaxHz/Qi above the actual inside temperature.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / Me._preCapacityRatioQi)) + Me._parent.InsideTemperature.HeatDB
            End If

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            .DeltaTc = .HighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB
            .DeltaTe = Me._parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' DeltaTe is rebuilt from the stored DeltaTc/DeltaTe ratio only when MaxHz exceeds
            ' RatedHz and that ratio is nonzero.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0D Then
                .DeltaTe = (.DeltaTc / .DeltaTcDivideDeltaTe)
            End If

            '最終低圧
            .LowPressureSaturationTemperature = Me._parent.OutsideTemperature.HeatWB - .DeltaTe
            ' Final low side derived from the actual wet-bulb minus DeltaTe.
            .LowPressureSaturationEnthalpy = Me.Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)

            If .LowPressure + 0.1D <> 0D Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            '関係式（4.23）
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            If .CompCOP + 1D <> 0D Then
                ' Compressor input at maximum Hz, before the PiRatio check.
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1D)
            End If

            '最大FanInput
            .FanInput = 0D
            For Each item As PACResultOutdoorUnit In .OutdoorUnitResults
                item.FanInput = Me.Formula_FanInput(item.OutdoorUnit.HeatFanRPM, item.OutdoorUnit.HeatFanCount, item.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += item.FanInput
            Next

            '最大Input
            .OutsideInput = .CompInput + .FanInput

            'Input比率
            If Me._resultBase1.OutsideInput <> 0D Then
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            ' Local copies of the input ratio, compressor-input limit and PiRatio are used for the
            ' limit check and the CAPA_R_calc call.
            Dim buf_inputRatio As Decimal = .InputRatio


            Dim buf_preCompInput As Decimal = Me._preCompInput
            Dim buf_PiRatio As Decimal = Me._parent.PiRatio

            If buf_inputRatio > buf_PiRatio Then
                ' Input上限を超える場合、能力比率と圧縮比を再計算
                CAPA_R_calc(Me._parent.InsideTemperature.HeatDB, _
                        Me._parent.OutsideTemperature.HeatWB, _
                        .DeltaTc, _
                        .DeltaTe, _
                        Me._resultBase1.DeltaTc, _
                        .HighPressureSaturationTemperature, _
                        .LowPressureSaturationEnthalpy, _
                        buf_preCompInput, _
                        Me._parent.WholeOutdoorUnits.HeatRatedCapacity, _
                        .CapacityRatio, _
                        .CompressionRatio, _
                        Me._parent.CalculationMode)
            Else
                ' No limit hit: the capacity ratio is the maximum-Hz ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            '圧縮比が2.1未満の場合、圧縮比 = 2.1として扱う
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If

            ' 圧縮比と能力比率からInputとCOPを再計算
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            If .CompCOP + 1D <> 0D Then
                ' Recomputed from the final capacity ratio and the compression ratio floored at
                ' 2.1.
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1D)
            End If

            .OutsideInput = .CompInput + .FanInput

            If Me._resultBase1.OutsideInput <> 0D Then
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            If (Me._resultBase1.OutsideInput * .InputRatio) <> 0D Then
                ' COP from final capacity over absolute input; left unchanged if that input is
                ' zero.
                .COP = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (Me._resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Runs the heating calculation for the Eu7capa2way family and copies the chosen results into
    ''' the output fields. Every path returns True.
    ''' </summary>
    Private Function Calculation_Eu7capa2way() As Boolean
        ' Above 100 the ratio, capacity and COP outputs are zeroed and nothing else is computed,
        ' not even the result lists.
        If Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits > 100D Then
            Me._inputRatio = 0D
            Me._capacityRatio = 0D
            Me._COP = 0D
            Return True
        End If

        ' The parent's outside wet-bulb is overwritten in place by a mode-specific flowchart;
        ' other modes keep it unchanged.
        If Me._parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Eu7capa2way Then
            Me._parent.OutsideTemperature.HeatWB = Me.Flowchart_HeatWB(Me._parent.OutsideTemperature.HeatWB)
        ElseIf Me._parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Eu7capa3way Then
            Me._parent.OutsideTemperature.HeatWB = Me.Flowchart_HeatWB_Eu7b3way(Me._parent.OutsideTemperature.HeatWB)
        End If

        ' Calc内の計算の間で値を共有するフィールドをFieldに退避
        Me._forCalcCapacityRatio = Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits / 100D

        ' 用意された結果オブジェクトに各室外機の結果オブジェクトを追加する
        For Each definedOutdoorUnit As PACOutdoorUnit In Me._parent.OutdoorUnits
            ' Each unit gets four separate result objects, one per result set, so per-unit wind
            ' and fan values of one pass do not overwrite another's.
            Dim result As New PACResultOutdoorUnit()
            result.OutdoorUnit = definedOutdoorUnit
            Me._resultBase1.OutdoorUnitResults.Add(result)

            result = New PACResultOutdoorUnit()
            result.OutdoorUnit = definedOutdoorUnit
            Me._resultBase2.OutdoorUnitResults.Add(result)

            result = New PACResultOutdoorUnit()
            result.OutdoorUnit = definedOutdoorUnit
            Me._resultBase3.OutdoorUnitResults.Add(result)

            result = New PACResultOutdoorUnit()
            result.OutdoorUnit = definedOutdoorUnit
            Me._result.OutdoorUnitResults.Add(result)
        Next

        ' The rated step runs here, and _resultBase1 is read immediately afterwards.
        Me.CalculationST_Eu7capa2way()

        ' Exactly rated conditions (100%, default outside and inside temperatures) return ratios
        ' of 1 and the rated input and COP. All three comparisons are evaluated because And does
        ' not short-circuit.
        If Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D And Me._parent.OutsideTemperature.HeatWB = Me._defaultOutsideTemperature.HeatWB And Me._parent.InsideTemperature.HeatDB = Me._defaultInsideTemperature.HeatDB Then
            Me._inputRatio = 1D
            Me._capacityRatio = 1D
            Me._COP = Me._resultBase1.COP
            Me._capacityRatio_Revice2 = 1D
            Me._outsideInput = Me._resultBase1.OutsideInput
            Me._outsideInput_Revice1 = Me._resultBase1.OutsideInput
            Me._outsideInput_Revice2 = Me._resultBase1.OutsideInput
            Return True
        End If

        Me._ratedCalcInput = Me._resultBase1.OutsideInput

        ' Below 100%, a full-capacity pass runs first with the ratio temporarily set to 100 and
        ' the factor to 1. Both are restored afterwards, so 80 returns to 0.8.
        If Me._forCalcCapacityRatio < 1D Then
            Dim save_HeatCapacityRatioIndoorAndOutdoorUnits As Decimal = Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits

            Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D
            Me._forCalcCapacityRatio = 1D

            Me.CalculationPreparation_Eu7capa2way_Base2()
            Me.CalculationOutsideTemperature6_Eu7capa2way()

            ' The high-side rise at the default inside temperature is kept after the base
            ' preparation, before the final preparation can change
            ' _preHighPressureSaturationTemperature.
            Me._saveResult2DeltaTc = Me._preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            ' The final preparation runs only when the inside temperature differs from the
            ' default; otherwise the _pre* values from the base preparation carry over.
            If Me._parent.InsideTemperature.HeatDB <> Me._defaultInsideTemperature.HeatDB Then
                Me.CalculationPreparation_Eu7capa2way_Final()
            End If
            Me.CalculationFinal_Eu7capa2way(True)

            Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits = save_HeatCapacityRatioIndoorAndOutdoorUnits
            Me._forCalcCapacityRatio = save_HeatCapacityRatioIndoorAndOutdoorUnits / 100D
        End If

        ' Base preparation and default-temperature pass are run again at the real ratio, and their
        ' results decide the return values below.
        Me.CalculationPreparation_Eu7capa2way_Base2()
        Me.CalculationOutsideTemperature6_Eu7capa2way()

        ' At default temperatures the outputs come from _resultBase2; otherwise the final pass
        ' supplies them from _result.
        If Me._parent.OutsideTemperature.HeatWB = Me._defaultOutsideTemperature.HeatWB AndAlso Me._parent.InsideTemperature.HeatDB = Me._defaultInsideTemperature.HeatDB Then
            Me._capacityRatio = Me._resultBase2.CapacityRatio
            Me._capacityRatio_Revice2 = Me._resultBase2.CapacityRatio_Correct1
            Me._outsideInput = Me._resultBase2.OutsideInput
            Me._outsideInput_Revice1 = Me._resultBase2.OutsideInput_Collect1
            Me._outsideInput_Revice2 = Me._resultBase2.OutsideInput_Collect2
            Me._inputRatio = Me._resultBase2.InputRatio
            Me._COP = Me._resultBase2.COP
            Return True
        Else

            Me._saveResult2DeltaTc = Me._preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            If Me._parent.InsideTemperature.HeatDB <> Me._defaultInsideTemperature.HeatDB Then
                Me.CalculationPreparation_Eu7capa2way_Final()
            End If

            ' The False argument marks this as the pass at the real ratio; the full-capacity pass
            ' above passes True.
            Me.CalculationFinal_Eu7capa2way(False)
            Me._capacityRatio = Me._result.CapacityRatio
            Me._capacityRatio_Revice2 = Me._result.CapacityRatio_Correct1
            Me._outsideInput = Me._result.OutsideInput
            Me._outsideInput_Revice1 = Me._result.OutsideInput_Collect1
            Me._outsideInput_Revice2 = Me._result.OutsideInput_Collect2
            Me._inputRatio = Me._result.InputRatio
            Me._COP = Me._result.COP
            Return True
        End If
    End Function

End Class
