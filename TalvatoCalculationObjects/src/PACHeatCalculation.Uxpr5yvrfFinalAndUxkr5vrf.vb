' Computes heating performance for a set of outdoor units as a capacity ratio, input ratio and COP
' relative to a base result, for a given inside dry-bulb and outside wet-bulb temperature.
' Calculation_Uxkr5vrf adjusts the outside wet-bulb and the indoor/outdoor capacity ratio, and
' gives each outdoor unit its own result object in _resultBase1, _resultBase2 and _result. It then
' either copies a base result, when conditions match the defaults, or runs its preparation and
' final stages. The Uxpr5yvrf subs form the same kind of chain: a preparation step fills the _pre*
' fields from _resultBase1. CalculationOutsideTemperature6_Uxpr5yvrf (into _resultBase2) and
' CalculationFinal_Uxpr5yvrf (into _result) then read those fields, so _resultBase1 and the _pre*
' fields must be set first, and the final stage also needs _resultBase2.
Option Strict On
Option Explicit On
Option Infer On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "フィールド"

    'CapacityRatioInput計算用変数群
#End Region

#Region "プロパティ"


#End Region

    ''' <summary>
    ''' Evaluates the heating chain at the default outside wet-bulb and default inside dry-bulb and
    ''' stores it in _resultBase2, scaled by _preCapacityRatioQi and _forCalcCapacityRatio. It needs
    ''' _resultBase1 and the _pre* fields already set. CalculationFinal_Uxpr5yvrf later reads this
    ''' result's outside enthalpy, saved low-pressure enthalpy and refrigerant ratio capacity.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Uxpr5yvrf()
        With _resultBase2
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0
            Dim massQuantity, airRateCapacity, capacityRatio As Decimal
            ' Each unit's air volume is stored on its own result and added to the total; with no
            ' outdoor units the total stays 0.
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += unitResult.VolumeWindQuantity
            Next
            ' Mass flow is volume divided by air ratio capacity; when that capacity is 0, the
            ' previous OutsideMassQuantity is kept.
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' Enthalpy gap between outside air and the prepared low-pressure saturation, scaled by
            ' Qi; for example, outside 50, prepared 40 and Qi 0.8 give 8.
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            ' The same mass flow is rebuilt locally so the gap can be rescaled by the ratio of
            ' base1 mass flow to this one: base1 mass 2, this mass 2.5 and revision 8 give
            ' SigmaDeltaE 6.4. When airRateCapacity is 0, SigmaDeltaE keeps its previous value.
            massQuantity = 0
            airRateCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                massQuantity = massQuantity + Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If airRateCapacity <> 0 Then
                massQuantity = massQuantity / airRateCapacity
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / massQuantity
            Else
                massQuantity = 0
            End If
            ' The evaporating enthalpy is the outside enthalpy less the rescaled gap. It is saved
            ' here because the lines below overwrite LowPressureSaturationEnthalpy, and the later
            ' capacity check compares the saved copy.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            ' DeltaTc and DeltaTe are the condensing and evaporating temperature lifts. Their
            ' ratio is kept so that DeltaTe can be rebuilt later from a new DeltaTc; when DeltaTe
            ' is 0, the ratio keeps its previous value.
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' Both pressures are shifted by 0.1 before dividing, so a low pressure of exactly -0.1
            ' is the only value that skips the update.
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            ' Temperature and enthalpy are re-derived from the pressure so that all three stay
            ' consistent with Formula_LowPressure.
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            ' Only when this stage evaporates at a lower enthalpy than base1 is the capacity
            ' reduced through Capa_calc_miniVRF; otherwise it is Qi. Either way the rated-Hz ratio
            ' is capped at Qi, so Qi 0.9 and a computed 0.95 give 0.9.
            capacityRatio = 0
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                capacityRatio = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                capacityRatio = _preCapacityRatioQi
            End If
            If capacityRatio > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = capacityRatio
            End If
            ' The max-Hz ratio raises the rated-Hz ratio by the units' surplus factor, capped at
            ' Qi, and then applies _forCalcCapacityRatio. Example: rated 0.8, surplus 1.2 and Qi 1
            ' give min(0.96, 1) = 0.96, and a ratio of 1.05 makes it 1.008.
            If .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio
            ' The condensing lift is scaled by the share of Qi that the max-Hz ratio delivers:
            ' DeltaTc 25, MaxHz 0.9, Qi 1 and inside 20 give 42.5. If Qi is 0, the previous
            ' temperature is used.
            If _preCapacityRatioQi <> 0 Then
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB
            End If
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' Above rated Hz, DeltaTe is rebuilt from the new DeltaTc using the ratio saved
            ' earlier, which keeps the DeltaTc/DeltaTe proportion. Otherwise DeltaTe stays the
            ' plain wet-bulb gap.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            ' Compressor input is the rated heating capacity at the max-Hz ratio divided by COP+1;
            ' capacity 28, ratio 0.9 and COP 3.2 give 6.
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If
            ' Fan input is recomputed per unit and summed, so it does not depend on the capacity
            ' ratio.
            .FanInput = 0
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.FanInput = Formula_FanInput(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += unitResult.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput
            ' InputRatio compares this input with base1's; when base1 input is 0, it keeps its
            ' previous value.
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' If the input would exceed the PiRatioH limit, CAPA_R_calc receives the temperatures,
            ' the prepared compressor input and the result's CapacityRatio and CompressionRatio.
            ' Otherwise the capacity ratio is simply the max-Hz one.
            If .InputRatio > _parent.PiRatioH Then
                CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            ' The compression ratio is floored at 2.1 before the final COP, so a ratio of 1.8 is
            ' evaluated as 2.1.
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            ' Input and COP are redone with the final capacity ratio. Whenever base1 input is
            ' nonzero, InputRatio times base1 input equals OutsideInput, so the COP is delivered
            ' capacity over total input.
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            If .InputRatio * _resultBase1.OutsideInput <> 0 Then
                .COP = .CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity / (.InputRatio * _resultBase1.OutsideInput)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills the _pre* fields that CalculationFinal_Uxpr5yvrf reads, using _resultBase1 and the
    ''' actual inside temperature. Qi is (actual DB - 47)/(default DB - 47): default 20 and actual
    ''' 25 give -22/-27 ≈ 0.815, so Qi falls as the inside temperature rises. If the default DB is
    ''' 47, Qi keeps its previous value.
    ''' </summary>
    Private Sub CalculationPreparation_Uxpr5yvrf_Final()
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' The base1 condensing lift is scaled by Qi and moved to the actual inside temperature:
        ' base1 45, default 20, Qi 0.815 and actual 25 give about 45.4.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' The low pressure starts from the whole units' heating low pressure.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        Dim enthalpy As Decimal
        enthalpy = 0
        Dim temperature As Decimal = _preLowPressureSaturationTemperature
        ' Enthalpy is a cubic in saturation temperature. The ^ operator works in Double, so the
        ' polynomial is evaluated in Double and converted back with CDec.
        enthalpy = CDec(0.000295465097800582 * temperature ^ 3 + 0.02372061 * temperature ^ 2 + 1.733412246 * temperature + 9.41350948)
        _preLowPressureSaturationEnthalpy = enthalpy
        ' The gap between base1 outside enthalpy and this enthalpy is scaled by
        ' _forCalcCapacityRatio and re-applied: outside 50, enthalpy 40 and ratio 0.8 give a gap
        ' of 8 and an enthalpy of 42. The temperature is then found from that enthalpy, and the
        ' enthalpy is recomputed from the temperature with the same cubic.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        temperature = _preLowPressureSaturationTemperature
        enthalpy = CDec(0.000295465097800582 * temperature ^ 3 + 0.02372061 * temperature ^ 2 + 1.733412246 * temperature + 9.41350948)
        _preLowPressureSaturationEnthalpy = enthalpy
        ' The prepared input is base1 input at the PiRatioH limit, and the compressor share
        ' excludes base1 fan input; for example, 10 × 1.1 − 1 = 10.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

    ''' <summary>
    ''' Repeats the _resultBase2 chain at the actual outside wet-bulb and inside dry-bulb and writes
    ''' _result. It needs the _pre* fields, _resultBase1 and _resultBase2 already set.
    ''' </summary>
    Private Sub CalculationFinal_Uxpr5yvrf()
        With _result
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0
            Dim massQuantity, airRateCapacity, saturationEnthalpy, capacityRatio, compInput As Decimal
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                unitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += unitResult.VolumeWindQuantity
            Next
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' Unlike the base2 stage, the enthalpy gap starts from _resultBase2's outside
            ' enthalpy, not this stage's.
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            massQuantity = 0
            airRateCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each unitResult As PACResultOutdoorUnit In .OutdoorUnitResults
                massQuantity = massQuantity + Formula_CapacityWindQuantity(unitResult.OutdoorUnit.HeatFanRPM, unitResult.OutdoorUnit.HeatFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If airRateCapacity <> 0 Then
                massQuantity = massQuantity / airRateCapacity
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / massQuantity
            Else
                massQuantity = 0
            End If
            ' Here the evaporating enthalpy starts from the saturation enthalpy at the actual
            ' wet-bulb rather than from the outside-air enthalpy. If that is 0, the enthalpy and
            ' its saved copy keep their previous values.
            saturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            If saturationEnthalpy <> 0 Then
                .LowPressureSaturationEnthalpy = saturationEnthalpy - .SigmaDeltaE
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
            ' Below a wet-bulb of 6, the low pressure is replaced by LPcalc_miniVRF, using base2's
            ' refrigerant ratio capacity, before temperature and enthalpy are re-derived.
            If _parent.OutsideTemperature.HeatWB < 6 Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            capacityRatio = 0
            ' The capacity reduction triggers against base2's saved enthalpy, and
            ' Capa_calc_miniVRF receives the wet-bulb saturation enthalpy.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                capacityRatio = Capa_calc_miniVRF(saturationEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                capacityRatio = _preCapacityRatioQi
            End If
            If capacityRatio > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = capacityRatio
            End If
            ' The surplus factor is divided by _forCalcCapacityRatio and passed through
            ' Flowchart_ToRatedCapacitySurplusEnergy. With a ratio of 0 it stays 0, so the max-Hz
            ' ratio becomes 0 whenever Qi is positive.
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
            ' A local copy of _preCompInput is passed, so whatever CAPA_R_calc does with that
            ' argument cannot change the field.
            compInput = _preCompInput
            If .InputRatio > _parent.PiRatioH Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, compInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Entry point for the Uxkr5vrf heating calculation. It always returns True and leaves its
    ''' results in _result, _inputRatio, _capacityRatio and _COP.
    ''' </summary>
    Private Function Calculation_Uxkr5vrf() As Boolean
        ' The raw wet-bulb is kept in OriginalOutTemp before being replaced, and every later
        ' comparison uses the replaced value.
        _parent.OriginalOutTemp.HeatWB = _parent.OutsideTemperature.HeatWB
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Uxpr5vrf(_parent.OutsideTemperature.HeatWB)
        ' The indoor/outdoor capacity ratio is capped at 130, compressed above 100 as 0.25x+75,
        ' and then turned into a fraction: 90 gives 0.9, 120 gives 1.05 and 150 gives 1.075.
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If
        _forCalcCapacityRatio /= 100
        ' Each outdoor unit gets three separate result objects, one per stage, so the per-unit air
        ' volume and fan input written by one stage do not overwrite another's.
        For Each unit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim unitResult As New PACResultOutdoorUnit()
            unitResult.OutdoorUnit = unit
            _resultBase1.OutdoorUnitResults.Add(unitResult)
            unitResult = New PACResultOutdoorUnit()
            unitResult.OutdoorUnit = unit
            _resultBase2.OutdoorUnitResults.Add(unitResult)
            unitResult = New PACResultOutdoorUnit()
            unitResult.OutdoorUnit = unit
            _result.OutdoorUnitResults.Add(unitResult)
        Next
        CalculationST_Uxkr5vrf()
        ' At a ratio of 100 and default temperatures, the base1 result is used unchanged, with
        ' ratios of 1 and capacity differences of 0. And evaluates all three comparisons, which
        ' has no side effect here.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            _result.OutsideInput = _resultBase1.OutsideInput
            _result.InputRatio = _inputRatio
            _result.COP = _COP
            _result.CapacityRatio_Correct1 = _capacityRatio
            _result.CapacityRatio_Correct2 = _capacityRatio
            _result.CapacityDifference1 = 0
            _result.CapacityDifference2 = 0
            Dim maxInput As Decimal
            ' Since CapacityDifference2 is 0, the corrected input equals OutsideInput whatever the
            ' factor. The factor is 1.05 only when the default wet-bulb is below 3 and every unit
            ' is 10 HP, and an empty unit list counts as all 10 HP.
            If _defaultOutsideTemperature.HeatWB < 3 Then
                Dim allTenHorsePower As Boolean = True
                For Each unit As PACOutdoorUnit In _parent.OutdoorUnits
                    If unit.HorsePower <> 10 Then
                        allTenHorsePower = False
                        Exit For
                    End If
                Next
                If allTenHorsePower Then
                    _result.OutsideInput_Collect_Calc = _result.OutsideInput + _result.CapacityDifference2 / _result.COP * 1.05D
                Else
                    _result.OutsideInput_Collect_Calc = _result.OutsideInput + _result.CapacityDifference2 / _result.COP * 1.17D
                End If
            Else
                _result.OutsideInput_Collect_Calc = _result.OutsideInput + _result.CapacityDifference2 / _result.COP
            End If
            ' The corrected input is capped at base1 input times PiRatioH, and Collect2 expresses
            ' it relative to base1 input: base1 10, PiRatioH 1.1 and corrected 11.5 give Collect1
            ' 11 and Collect2 1.1.
            maxInput = _resultBase1.OutsideInput * _parent.PiRatioH
            If _result.OutsideInput_Collect_Calc > maxInput Then
                _result.OutsideInput_Collect1 = maxInput
            Else
                _result.OutsideInput_Collect1 = _result.OutsideInput_Collect_Calc
            End If
            _result.OutsideInput_Collect2 = _result.OutsideInput_Collect1 / _resultBase1.OutsideInput
            Calculation_Uxkr5vrf = True
        Else
            ' Otherwise _resultBase2 is computed. If only the capacity ratio differs from the
            ' default, base2 is the answer and is copied into _result.
            CalculationPreparation_Uxkr5vrf_Base2()
            CalculationOutsideTemperature6_Uxkr5vrf()
            If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio
                _COP = _resultBase2.COP
                _result.OutsideInput = _resultBase2.OutsideInput
                _result.InputRatio = _inputRatio
                _result.COP = _COP
                _result.CapacityRatio_Correct1 = _resultBase2.CapacityRatio_Correct1
                _result.CapacityRatio_Correct2 = _resultBase2.CapacityRatio_Correct2
                _result.CapacityDifference1 = _resultBase2.CapacityDifference1
                _result.CapacityDifference2 = _resultBase2.CapacityDifference2
                _result.OutsideInput_Collect_Calc = _resultBase2.OutsideInput_Collect_Calc
                _result.OutsideInput_Collect1 = _resultBase2.OutsideInput_Collect1
                _result.OutsideInput_Collect2 = _resultBase2.OutsideInput_Collect2
                Calculation_Uxkr5vrf = True
            Else
                ' With non-default temperatures, the final stage runs and its ratios and COP are
                ' published.
                CalculationPreparation_Uxkr5vrf_Final()
                CalculationFinal_Uxkr5vrf()
                _inputRatio = _result.InputRatio
                _capacityRatio = _result.CapacityRatio
                _COP = _result.COP
                Calculation_Uxkr5vrf = True
            End If
        End If
    End Function

End Class
