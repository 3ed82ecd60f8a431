' Runs the later stages of a heat-pump performance calculation, working from a baseline result
' (_resultBase1) to a second result at the default outdoor wet-bulb (_resultBase2) and then to a
' final result at the actual indoor and outdoor temperatures (_result).
' CalculationPreparation_Ux6vrf_Final derives the shared _pre* fields (capacity ratio Qi, high and
' low pressure values, compressor input budget) from _resultBase1 and the indoor temperature.
' CalculationOutsideTemperature6_Ux6vrf reads those fields and _resultBase1 to fill _resultBase2.
' CalculationFinal_Ux6vrf reads the _pre* fields, _resultBase1 and _resultBase2 to fill _result,
' so each stage depends on values the one before it writes. Both result stages follow one chain:
' airflow and enthalpy pickup set the evaporating side, the capacity ratio is capped, condensing
' and evaporating temperatures are rescaled, inputs are summed, and a horsepower-based coefficient
' corrects capacity before COP.
Option Strict On
Option Explicit On
Option Infer Off

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase


    ''' <summary>
    ''' Fills _resultBase2 at the default outdoor wet-bulb and default indoor dry-bulb, using the
    ''' _pre* fields set in CalculationPreparation_Ux6vrf_Final and the baseline in _resultBase1.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Ux6vrf()
        With _resultBase2
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            ' Reset before summing, because the loop accumulates each outdoor unit's fan volume
            ' into this total.
            .OutsideVolumeWindQuantity = 0
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += unitResult.VolumeWindQuantity
            Next
            ' When the air rate is zero, OutsideMassQuantity keeps whatever value it held before.
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' Enthalpy pickup across the coil, scaled by the indoor-temperature capacity ratio Qi.
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            Dim massQuantity As Decimal = 0
            Dim airRate As Decimal = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                massQuantity += Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If airRate <> 0 Then
                massQuantity = massQuantity / airRate
                ' Rescales the pickup by the ratio of baseline air mass to this airflow mass, so
                ' less airflow than the baseline gives a larger enthalpy drop; for example, 0.5 ×
                ' 1200 / 1000 gives 0.6. A zero air rate leaves SigmaDeltaE unchanged.
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / massQuantity
            Else
                massQuantity = 0
            End If

            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            ' Keeps the enthalpy-derived value, because LowPressureSaturationEnthalpy is
            ' overwritten below after the round trip through pressure, and the capacity checks
            ' further down need this earlier value.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' DeltaTcDivideDeltaTe keeps the first-pass ratio of condensing lift to evaporating
            ' lift; it is reused below to rebuild DeltaTe when capacity rises above the rated-Hz
            ' ratio.
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 0.1 is added to both pressures before dividing, and the guard skips the division
            ' when the low side would make the denominator zero.
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            ' Re-derives the saturation temperature and enthalpy from the computed pressure,
            ' replacing the values obtained from enthalpy above.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            Dim ratedHzRatio As Decimal = 0
            ' Capa_calc_miniVRF is consulted only when the evaporating enthalpy fell below the
            ' baseline's; otherwise the ratio stays at Qi.
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                ratedHzRatio = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                ratedHzRatio = _preCapacityRatioQi
            End If
            ' Caps the rated-Hz ratio at Qi: with Qi = 1.0, a computed 1.1 becomes 1.0, while 0.9
            ' stays 0.9.
            If ratedHzRatio > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = ratedHzRatio
            End If

            ' Takes the smaller of the surplus-boosted ratio and Qi, then applies
            ' _forCalcCapacityRatio. Example: rated 0.9 × surplus 1.2 = 1.08, which exceeds Qi
            ' 1.0, so 1.0 is used; times 0.8 gives 0.8.
            If .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            If _preCapacityRatioQi <> 0 Then
                ' Scales the condensing lift by the share of Qi actually delivered; when Qi is
                ' zero the previous temperature is kept.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB
            End If
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' When the maximum ratio exceeds the rated-Hz ratio, the evaporating lift is rebuilt
            ' from the new condensing lift so the first-pass DeltaTc/DeltaTe proportion holds.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                ' Compressor input is rated heating capacity times the capacity ratio divided by
                ' (CompCOP + 1).
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If

            ' Fan input depends only on each unit's fan data and the calculation mode, so this
            ' total is reused unchanged after the capacity ratio is reworked below.
            .FanInput = 0
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.FanInput = Formula_FanInput(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += unitResult.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' When the input ratio against the baseline exceeds PiRatioH, CAPA_R_calc is handed
            ' the current state together with the _preCompInput budget; otherwise CapacityRatio is
            ' simply CapacityRatioMaxHz.
            If .InputRatio > _parent.PiRatioH Then
                CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            ' Floors the compression ratio at 1.68 before CompCOP is recalculated for the final
            ' input.
            If .CompressionRatio < 1.68D Then
                .CompressionRatio = 1.68D
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            Dim originalOutsideWB As Decimal = _parent.OriginalOutTemp.HeatWB
            ' Bands on the original outdoor wet-bulb: below -2.5 or above 4 no correction; from
            ' -2.5 up to 0, and above 2 up to 4, half the coefficient's reduction; from 0 to 2 the
            ' full coefficient. With coefficient 0.98, the half band multiplies by 0.98 + 0.02 / 2
            ' = 0.99.
            If originalOutsideWB < -2.5D Then
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf originalOutsideWB > 4 Then
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf originalOutsideWB < 0 Then
                Dim coefficient As Double = CDbl(GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(_parent.OutdoorUnits))
                _resultBase2.CapacityRatio_Correct1 = CDec(CDbl(.CapacityRatio) * (coefficient + (1 - coefficient) / 2))
            ElseIf originalOutsideWB > 2 Then
                Dim coefficient As Double = CDbl(GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(_parent.OutdoorUnits))
                _resultBase2.CapacityRatio_Correct1 = CDec(CDbl(.CapacityRatio) * (coefficient + (1 - coefficient) / 2))
            Else
                Dim coefficient As Double = CDbl(GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(_parent.OutdoorUnits))
                _resultBase2.CapacityRatio_Correct1 = CDec(CDbl(.CapacityRatio) * coefficient)
            End If

            ' The denominator equals OutsideInput whenever the baseline input is non-zero; a zero
            ' baseline makes the product zero and leaves COP unset.
            If .InputRatio * _resultBase1.OutsideInput <> 0 Then
                .COP = _resultBase2.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity / (.InputRatio * _resultBase1.OutsideInput)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets the _pre* fields shared by both result stages; it reads _resultBase1, so that baseline
    ''' must already be filled.
    ''' </summary>
    Private Sub CalculationPreparation_Ux6vrf_Final()
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then
            ' Capacity ratio from indoor dry-bulb distance to 47: with default 20 and actual 22,
            ' Qi = (22 - 47) / (20 - 47) = -25 / -27 ≈ 0.926. A default of exactly 47 leaves Qi at
            ' its previous value.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' Scales the baseline condensing lift by Qi and re-anchors it on the actual indoor
        ' dry-bulb.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB
        ' At the default indoor temperature, the outdoor units' own HeatHighPressure is used
        ' instead of the formula.
        If _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _preHighPressure = _parent.WholeOutdoorUnits.HeatHighPressure
        Else
            _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        End If
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        Dim enthalpy As Decimal = 0
        Dim temperature As Decimal = _preLowPressureSaturationTemperature
        ' Cubic polynomial in saturation temperature, evaluated in Double and converted back to
        ' Decimal.
        enthalpy = CDec(0.000295465 * Math.Pow(CDbl(temperature), 3) + 0.02372061 * Math.Pow(CDbl(temperature), 2) + 1.733412246 * CDbl(temperature) + 9.41350948)
        _preLowPressureSaturationEnthalpy = enthalpy

        ' Shrinks the baseline enthalpy pickup by _forCalcCapacityRatio: with outside enthalpy 20,
        ' saturation enthalpy 10 and ratio 0.8, the pickup is 8 and the new saturation enthalpy is
        ' 12.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        ' The round trip through temperature means the stored enthalpy is the polynomial value at
        ' the temperature the inverse formula returns.
        temperature = _preLowPressureSaturationTemperature
        enthalpy = CDec(0.000295465 * Math.Pow(CDbl(temperature), 3) + 0.02372061 * Math.Pow(CDbl(temperature), 2) + 1.733412246 * CDbl(temperature) + 9.41350948)
        _preLowPressureSaturationEnthalpy = enthalpy

        ' Compressor input budget is the baseline outside input scaled by PiRatioH, less the
        ' baseline fan input.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

    ''' <summary>
    ''' Fills _result at the actual indoor and outdoor temperatures; it mirrors
    ''' CalculationOutsideTemperature6_Ux6vrf but reads several values from _resultBase2, so that
    ''' stage must run first.
    ''' </summary>
    Private Sub CalculationFinal_Ux6vrf()
        With _result
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += unitResult.VolumeWindQuantity
            Next
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' The pickup starts from _resultBase2's outside enthalpy rather than the one just
            ' computed for this result.
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            Dim massQuantity As Decimal = 0
            Dim airRate As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                massQuantity += Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If airRate <> 0 Then
                massQuantity = massQuantity / airRate
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / massQuantity
            Else
                massQuantity = 0
            End If

            ' Uses the saturation-enthalpy formula at the outdoor wet-bulb, not
            ' Formula_OutsideTemperatureEnthalpy. If it returns zero,
            ' LowPressureSaturationEnthalpy and its saved copy keep their previous values.
            Dim outsideEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            If outsideEnthalpy <> 0 Then
                .LowPressureSaturationEnthalpy = outsideEnthalpy - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            ' Below a wet-bulb of 6, the low pressure comes from LPcalc_miniVRF, using
            ' _resultBase2's refrigerant ratio capacity, instead of from the saturation
            ' temperature.
            If _parent.OutsideTemperature.HeatWB < 6 Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            Dim ratedHzRatio As Decimal = 0
            ' Compared against _resultBase2's saved enthalpy, not the baseline's, unlike the
            ' earlier stage.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                ratedHzRatio = Capa_calc_miniVRF(outsideEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                ratedHzRatio = _preCapacityRatioQi
            End If
            If ratedHzRatio > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = ratedHzRatio
            End If

            ' The surplus factor is divided by _forCalcCapacityRatio before
            ' Flowchart_ToRatedCapacitySurplusEnergy maps it. A zero ratio leaves the factor at 0,
            ' which makes CapacityRatioMaxHz 0 whenever Qi is positive.
            _toRatedCapacitySurplusEnergy = 0
            If _forCalcCapacityRatio <> 0 Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
            End If
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            If _preCapacityRatioQi <> 0 Then
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _parent.InsideTemperature.HeatDB
            End If
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If

            .FanInput = 0
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.FanInput = Formula_FanInput(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += unitResult.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Passing a local copy means _preCompInput cannot be changed through this argument.
            Dim compInput As Decimal = _preCompInput
            If .InputRatio > _parent.PiRatioH Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, compInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            If .CompressionRatio < 1.68D Then
                .CompressionRatio = 1.68D
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Same wet-bulb bands and coefficient blending as in
            ' CalculationOutsideTemperature6_Ux6vrf.
            Dim originalOutsideWB As Decimal = _parent.OriginalOutTemp.HeatWB
            If originalOutsideWB < -2.5D Then
                _result.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf originalOutsideWB > 4 Then
                _result.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf originalOutsideWB < 0 Then
                Dim coefficient As Double = CDbl(GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(_parent.OutdoorUnits))
                _result.CapacityRatio_Correct1 = CDec(CDbl(.CapacityRatio) * (coefficient + (1 - coefficient) / 2))
            ElseIf originalOutsideWB > 2 Then
                Dim coefficient As Double = CDbl(GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(_parent.OutdoorUnits))
                _result.CapacityRatio_Correct1 = CDec(CDbl(.CapacityRatio) * (coefficient + (1 - coefficient) / 2))
            Else
                Dim coefficient As Double = CDbl(GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(_parent.OutdoorUnits))
                _result.CapacityRatio_Correct1 = CDec(CDbl(.CapacityRatio) * coefficient)
            End If

            ' Skips COP when either the baseline input or the input ratio is zero.
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = _result.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity / (.InputRatio * _resultBase1.OutsideInput)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Looks up a capacity correction coefficient from the combined horsepower of all outdoor
    ''' units.
    ''' </summary>
    Private Function GetUx6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(outdoorUnits As List(Of PACOutdoorUnit)) As Decimal
        Dim coefficient As Decimal
        Dim totalHorsePower As Integer = 0
        For Each unit As PACOutdoorUnit In outdoorUnits
            ' CInt converts the running total back to Integer after each unit is added. An empty
            ' list leaves the total at 0, which falls to Case Else.
            totalHorsePower = CInt(totalHorsePower + unit.HorsePower)
        Next
        ' Only exact even totals from 8 to 54 match a case; for example, units of 8 and 10
        ' horsepower total 18 and give 0.984.
        Select Case totalHorsePower
            Case 8
                coefficient = 0.99D
            Case 10
                coefficient = 0.98D
            Case 12
                coefficient = 0.98D
            Case 14
                coefficient = 0.97D
            Case 16
                coefficient = 0.99D
            Case 18
                coefficient = 0.984D
            Case 20
                coefficient = 0.98D
            Case 22
                coefficient = 0.98D
            Case 24
                coefficient = 0.98D
            Case 26
                coefficient = 0.975D
            Case 28
                coefficient = 0.986D
            Case 30
                coefficient = 0.981D
            Case 32
                coefficient = 0.99D
            Case 34
                coefficient = 0.98D
            Case 36
                coefficient = 0.98D
            Case 38
                coefficient = 0.976D
            Case 40
                coefficient = 0.984D
            Case 42
                coefficient = 0.98D
            Case 44
                coefficient = 0.987D
            Case 46
                coefficient = 0.984D
            Case 48
                coefficient = 0.99D
            Case 50
                coefficient = 0.983D
            Case 52
                coefficient = 0.983D
            Case 54
                coefficient = 0.98D
            Case Else
                ' Totals not listed here (odd values, below 8, above 54) give 1, which leaves the
                ' capacity ratio uncorrected in every band.
                coefficient = 1
        End Select
        Return coefficient
    End Function

End Class
