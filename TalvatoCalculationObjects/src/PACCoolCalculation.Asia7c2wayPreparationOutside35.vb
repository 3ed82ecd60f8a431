' Estimates cooling performance of a two-way outdoor-unit system in three stages that share state
' through fields. CalculationST_Asia7c2way fills _resultBase1 at the default temperatures from
' measured pressures, fan data and rated capacity. CalculationPreparation_Asia7c2way scales that
' baseline by an inside wet-bulb ratio and _forCalcCapacityRatio into the _pre fields.
' CalculationOutsideTemperature35_Asia7c2way then fills _resultBase2 from those values, applies
' pressure floors, flowchart corrections and limits, and derives capacity ratio, fan speeds,
' inputs and COP. Each stage reads fields written by the one before, so the code needs them run in
' that order.
Imports OM.Logic
Imports Talvato.CalculationObjects.AirConditioners
Imports Talvato.CalculationObjects.Pumps
Imports Talvato.CalculationObjects.RefrigerationDevices
Imports Talvato.CalculationObjects.SolarWaterHeaters
Imports Talvato.Framework
Imports System.Runtime.CompilerServices

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    ''' <summary>
    ''' Baseline pass: all saturation temperatures, deltas and inputs written here are read later by
    ''' the preparation and outside-35 passes.
    ''' </summary>
    Private Sub CalculationST_Asia7c2way()
        ' Air ratio capacity comes from the default outside dry-bulb, not the actual one, so the
        ' baseline always describes the default condition.
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase1.OutsideVolumeWindQuantity = Decimal.Zero
        ' Per-unit values are keyed by 1-based position in OutdoorUnits, so the key follows
        ' enumeration order and not any unit identifier.
        Dim volumeWindQuantities As New Dictionary(Of Integer, Decimal)()
        Dim unitNo As Integer = 1
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim volumeWindQuantity As Decimal = Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
            volumeWindQuantities.Add(unitNo, volumeWindQuantity)
            _resultBase1.OutsideVolumeWindQuantity += volumeWindQuantity
            unitNo += 1
        Next
        If _resultBase1.AirRatioCapacity <> Decimal.Zero Then
            ' Divides by the air ratio capacity to turn total airflow volume into a mass quantity;
            ' if that capacity is zero, OutsideMassQuantity keeps its previous value.
            _resultBase1.OutsideMassQuantity = _resultBase1.OutsideVolumeWindQuantity / _resultBase1.AirRatioCapacity
        End If
        ' Condensing saturation temperature is derived from the whole system's measured cooling
        ' high pressure, not from any single unit.
        _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
        _resultBase1.DeltaTc = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        _resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
        ' DeltaTe measures the evaporating-side approach against the default inside wet-bulb; for
        ' example 19 minus a saturation temperature of 5 gives 14.
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB - _resultBase1.LowPressureSaturationTemperature
        If _resultBase1.DeltaTe <> Decimal.Zero Then
            _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe
        End If
        ' Rebuilds the high saturation temperature as outside dry-bulb plus DeltaTc, the same form
        ' the outside-35 pass uses at its own step.
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        Dim highPressureSaturationTemperature As Decimal = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        _resultBase1.HighPressure = Formula_HighPressure(highPressureSaturationTemperature)
        ' Both pressures get 0.1 added before dividing, the same offset used everywhere else a
        ' compression ratio or the 2.1 floor pressure is computed.
        _resultBase1.CompressionRatio = (_resultBase1.HighPressure + 0.1D) / (Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature) + 0.1D)
        _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)
        If _resultBase1.CompCOP <> Decimal.Zero Then
            ' Compressor input is rated cooling capacity divided by compressor COP; when COP is
            ' zero, CompInput keeps its previous value.
            _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP
        End If
        _resultBase1.FanInput = Decimal.Zero
        Dim fanInputs As New Dictionary(Of Integer, Decimal)()
        Dim fanUnitNo As Integer = 1
        For Each fanOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim fanInput As Decimal = Formula_FanInput(fanOutdoorUnit.CoolFanRPM, fanOutdoorUnit.CoolFanCount, fanOutdoorUnit.HorsePower, _parent.CalculationMode)
            fanInputs.Add(fanUnitNo, fanInput)
            _resultBase1.FanInput += fanInput
            fanUnitNo += 1
        Next
        ' Outside input is compressor plus fan input, and it is the denominator for every
        ' InputRatio and for the final COP in the outside-35 pass.
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput
        If _resultBase1.OutsideInput <> Decimal.Zero Then
            _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput
        End If
    End Sub

    ''' <summary>
    ''' Turns the baseline into scaled targets (_pre fields) for the outside-35 pass, using the
    ''' actual inside wet-bulb and the capacity ratio.
    ''' </summary>
    Private Sub CalculationPreparation_Asia7c2way()
        ' Qi compares wet-bulb minus 4 for actual and default conditions; for example actual 23
        ' and default 19 give 19/15, about 1.27. If the default is exactly 4, _preCapacityRatioQi
        ' keeps its previous value.
        If _defaultInsideTemperature.CoolWB - 4 <> Decimal.Zero Then
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If
        ' Capacity target is rated capacity times Qi times the capacity ratio; for example 10 ×
        ' 1.2 × 0.9 = 10.8.
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        If Convert.ToDouble(_forCalcCapacityRatio) = 0.9 And _parent.OutsideTemperature.CoolDB = 40 And (_parent.InsideTemperature.CoolWB = 25 Or _parent.InsideTemperature.CoolWB = 23) Then
            _forCalcCapacityRatio = 0.9D
        End If
        ' Scales only the excess of the baseline condensing temperature over 35; for example
        ' baseline 50, Qi 1.2, ratio 0.9 gives (15 × 1.08) + 35 = 51.2.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35
        _result.HighPressureSaturationTemperature_Recalculation = _preHighPressureSaturationTemperature
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' Scales the baseline evaporating approach measured from 19 and subtracts it from the
        ' actual wet-bulb; for example wet-bulb 19, baseline 5, factor 1.08 gives 19 − 15.12 =
        ' 3.88.
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi * _forCalcCapacityRatio
        _result.LowPressureSaturationTemperature_Recalculation = _preLowPressureSaturationTemperature
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)
        ' Target outside input is the baseline outside input scaled by the parent's PiRatio, and
        ' it later bounds the compressor input.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        ' Pressure that gives a compression ratio of exactly 2.1 against the target low pressure;
        ' for example low 0.8 gives 2.1 × 0.9 − 0.1 = 1.79, and (1.79 + 0.1)/(0.8 + 0.1) = 2.1.
        _preHighPressure_Ratio2point1 = 2.1D * (_preLowPressure + 0.1D) - 0.1D
    End Sub

    ''' <summary>
    ''' Fills _resultBase2 from the prepared targets, then repeatedly adjusts the saturation
    ''' temperatures and resyncs DeltaTc, DeltaTe and their ratio after each change.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_Asia7c2way()
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase2.OutsideVolumeWindQuantity = Decimal.Zero
        ' Per-unit airflow is stored on each result unit and serves later as the base that the
        ' revised mass quantity scales.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            resultOutdoorUnit.VolumeWindQuantity = Formula_VolumeWindQuantity(resultOutdoorUnit.OutdoorUnit.CoolFanRPM, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += resultOutdoorUnit.VolumeWindQuantity
        Next
        If _resultBase2.AirRatioCapacity <> Decimal.Zero Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If
        ' DeltaTc starts from the prepared condensing temperature; its value here is kept in
        ' deltaTc so it can be restored if no later correction moves the temperature.
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Dim deltaTc As Decimal = _resultBase2.DeltaTc
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        ' DeltaTe is stored only at the default inside wet-bulb; otherwise the field keeps the
        ' value from an earlier run and is used as that reference.
        If _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _nowCapacityST_DeltaTe1 = _resultBase2.DeltaTe
        End If
        If _resultBase2.DeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        Dim highPressureSaturationTemperature As Decimal = _resultBase2.HighPressureSaturationTemperature
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        If _preLowPressure + 0.1D <> Decimal.Zero Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> Decimal.Zero Then
            ' First compressor input estimate uses the prepared capacity, not the rated one.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If
        _resultBase2.FanInput = Decimal.Zero
        For Each resultOutdoorUnit2 As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            resultOutdoorUnit2.FanInput = Formula_FanInput(resultOutdoorUnit2.OutdoorUnit.CoolFanRPM, resultOutdoorUnit2.OutdoorUnit.CoolFanCount, resultOutdoorUnit2.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += resultOutdoorUnit2.FanInput
        Next
        ' Compressor input budget is the target outside input minus the fan input just summed.
        _preCompInput = _preOutsideInput - _resultBase2.FanInput
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> Decimal.Zero Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If
        ' High pressure is floored at the 2.1-ratio pressure, and SaveHighPressure keeps the
        ' floored value for the mass-quantity check further down.
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure
        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> Decimal.Zero Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        ' Condensing temperature is re-read from the floored pressure only below 100 capacity
        ' ratio or off the default inside wet-bulb; otherwise the earlier value stands.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits < 100 OrElse _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
            _result.HighPressureSaturationTemperature_Recalculation = _resultBase2.HighPressureSaturationTemperature
        End If
        Dim highPressureSaturationTemperature2 As Decimal = _resultBase2.HighPressureSaturationTemperature
        ' Correction needs both deltas non-zero. When compressor input exceeds the budget, the
        ' ratio is recomputed, and only a changed ratio triggers the flowchart temperature.
        If _resultBase2.DeltaTc <> Decimal.Zero And _resultBase2.DeltaTe <> Decimal.Zero Then
            Dim compressionRatio As Decimal = _resultBase2.CompressionRatio
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _nowCapacityST_DeltaTe1, highPressureSaturationTemperature, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If
            If compressionRatio <> _resultBase2.CompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If
        ' When the correction moved the condensing temperature, DeltaTc is resynced to it.
        If _resultBase2.HighPressureSaturationTemperature <> highPressureSaturationTemperature2 Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If
        ' DeltaTe is rescaled so the DeltaTc/DeltaTe ratio from the first pass is kept; for
        ' example DeltaTc 12 with ratio 0.8 gives DeltaTe 15.
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' High pressure before the two-way adjustments; the MaxPressure checks and the low-side
        ' flowchart use this value, not the later ones.
        Dim highPressure As Decimal = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(highPressure, _resultBase2.HighPressureSaturationTemperature)
        ' If the two-way adjustment left the temperature equal to its line-125 value, DeltaTc is
        ' restored to the value captured at the start of the pass.
        If _resultBase2.HighPressureSaturationTemperature <> highPressureSaturationTemperature2 Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = deltaTc
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        ' Low-side flowchart gets the pre-adjustment pressure and the condensing temperature from
        ' before the correction block, alongside the current values.
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(highPressure, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, highPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        ' Ratio is reset to zero when DeltaTe is zero, so the rescaling steps below then force
        ' DeltaTe to zero.
        _resultBase2.DeltaTcDivideDeltaTe = If(_resultBase2.DeltaTe = Decimal.Zero, Decimal.Zero, _resultBase2.DeltaTc / _resultBase2.DeltaTe)
        ' At or above MaxPressure the ratio is recomputed, with the baseline DeltaTe as reference;
        ' only strictly above it is the condensing temperature also changed.
        If highPressure >= _parent.MaxPressure Then
            _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If
        If highPressure > _parent.MaxPressure Then
            Dim highPressureSaturationTemperature3 As Decimal = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            If _resultBase2.HighPressureSaturationTemperature <> highPressureSaturationTemperature3 Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = Decimal.Zero
        End If
        If _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _nowCapacityST_DeltaTe5 = _resultBase2.DeltaTe
        End If
        ' Capacity ratio is the DeltaTe relative to the stored reference, times the capacity
        ' ratio; for example 12/15 × 0.9 = 0.72. Above 1 or with a zero reference, CapacityRatio
        ' keeps its previous value.
        If _forCalcCapacityRatio <= 1D AndAlso _nowCapacityST_DeltaTe5 * _forCalcCapacityRatio <> Decimal.Zero Then
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _nowCapacityST_DeltaTe5 * _forCalcCapacityRatio
        End If
        ' Capacity ratio is kept at this point because the final COP uses it rather than any later
        ' value.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' Mass quantity before the optional change, used as the divisor when scaling each unit's
        ' airflow.
        Dim outsideMassQuantity_preExcept As Decimal = _resultBase2.OutsideMassQuantity
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity *= _resultBase2.DeltaTc / _resultBase2.DeltaTc
        End If
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity
        For Each resultOutdoorUnit4 As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Each unit's airflow is scaled by new over old mass quantity, and fan speed is
            ' derived from it and capped at the unit's rated cooling fan RPM.
            resultOutdoorUnit4.WindQuantity = resultOutdoorUnit4.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / outsideMassQuantity_preExcept
            resultOutdoorUnit4.FanRPM = Formula_FanRPM(resultOutdoorUnit4.WindQuantity, resultOutdoorUnit4.OutdoorUnit.CoolFanCount, resultOutdoorUnit4.OutdoorUnit.HorsePower, _parent.CalculationMode)
            If resultOutdoorUnit4.FanRPM > resultOutdoorUnit4.OutdoorUnit.CoolFanRPM Then
                resultOutdoorUnit4.FanRPM = resultOutdoorUnit4.OutdoorUnit.CoolFanRPM
            End If
        Next
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> Decimal.Zero Then
            ' Final compressor input applies the capacity ratio to rated capacity before dividing
            ' by the COP from the final compression ratio.
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        End If
        _resultBase2.FanInput = Decimal.Zero
        For Each resultOutdoorUnit5 As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Fan input now uses the revised, capped fan speed instead of the rated one.
            resultOutdoorUnit5.FanInput = Formula_FanInput(resultOutdoorUnit5.FanRPM, resultOutdoorUnit5.OutdoorUnit.CoolFanCount, resultOutdoorUnit5.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += resultOutdoorUnit5.FanInput
        Next
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> Decimal.Zero Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> Decimal.Zero Then
            ' Denominator equals this pass's outside input whenever the baseline input is
            ' non-zero; for example capacity 10, ratio 0.72 and input 3 give COP 2.4.
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If
    End Sub

End Class
