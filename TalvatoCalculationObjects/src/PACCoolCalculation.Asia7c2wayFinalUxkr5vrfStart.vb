' Cooling-mode performance calculation for a set of outdoor units: it turns rated pressures, fan
' data and rated capacity into capacity ratio, input ratio and COP under given outdoor dry-bulb
' and indoor wet-bulb temperatures and an indoor/outdoor capacity ratio. Calculation_Uxkr5vrf is
' the entry point. It clamps and rescales that capacity ratio into _forCalcCapacityRatio, gives
' each result set its own per-unit slot, and fills _resultBase1 with rated-condition values via
' CalculationST_Uxkr5vrf. CalculationPreparation_Uxkr5vrf must run after that step, because its
' _pre* fields are derived from _resultBase1. CalculationFinal_Asia7c2way then reads those _pre*
' fields, _resultBase1 and _resultBase2 and iterates condensing and evaporating temperature
' differences into the final _result.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    '冷房計算用

    Private Sub CalculationFinal_Asia7c2way()
        ' Air-side mass flow is volume flow divided by this value, so it stays unset when the
        ' value is zero, and later ratios built on OutsideMassQuantity depend on it.
        _result.AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
        _result.OutsideVolumeWindQuantity = 0
        For Each unitResult As PACResultOutdoorUnit In _result.OutdoorUnitResults
            unitResult.VolumeWindQuantity = Formula_VolumeWindQuantity(unitResult.OutdoorUnit.CoolFanRPM, unitResult.OutdoorUnit.CoolFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _result.OutsideVolumeWindQuantity += unitResult.VolumeWindQuantity
        Next
        If _result.AirRatioCapacity <> 0 Then
            _result.OutsideMassQuantity = _result.OutsideVolumeWindQuantity / _result.AirRatioCapacity
        End If
        If _result.OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
            ' The condensing difference from the prepared high saturation temperature shrinks as
            ' mass flow rises relative to _resultBase2. For example, a 10 K difference with twice
            ' the base mass flow gives a DeltaTc of 5.
            _result.DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (_result.OutsideMassQuantity / _resultBase2.OutsideMassQuantity)
        End If
        _result.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        If _result.DeltaTe <> 0 Then
            ' The ratio is kept so that later steps can rebuild DeltaTe from a corrected DeltaTc
            ' while keeping the same proportion between the two differences.
            _result.DeltaTcDivideDeltaTe = _result.DeltaTc / _result.DeltaTe
        End If
        _result.HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + _result.DeltaTc
        ' This first estimate of the high saturation temperature is kept for
        ' Flowchart_LowPressureSaturationTemperature_F2WAY further down, after _result has been
        ' overwritten several times.
        Dim firstHighPressureSaturationTemperature As Decimal = _result.HighPressureSaturationTemperature
        _result.HighPressure = Formula_HighPressure(_result.HighPressureSaturationTemperature)
        If _preLowPressure + 0.1D <> 0 Then
            ' A 0.1 offset is added to both pressures. The guard only skips the division when the
            ' prepared low pressure plus that offset is exactly zero.
            _result.CompressionRatio = (_result.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        _result.CompCOP = Formula_CompCOP(_result.CompressionRatio, _parent.CalculationMode)
        If _result.CompCOP <> 0 Then
            ' This first compressor input comes from the prepared capacity. Its only use is the
            ' comparison against _preCompInput further down.
            _result.CompInput = _preCapacity / _result.CompCOP
        End If
        _result.FanInput = 0
        For Each unitResult As PACResultOutdoorUnit In _result.OutdoorUnitResults
            unitResult.FanInput = Formula_FanInput(unitResult.OutdoorUnit.CoolFanRPM, unitResult.OutdoorUnit.CoolFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _result.FanInput += unitResult.FanInput
        Next
        _result.OutsideInput = _result.CompInput + _result.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _result.InputRatio = _result.OutsideInput / _resultBase1.OutsideInput
        End If
        ' The high pressure is floored at the value that yields a compression ratio of 2.1 against
        ' the prepared low pressure. SaveHighPressure records the floored value, and later decides
        ' whether the air mass flow is rescaled.
        If _result.HighPressure < _preHighPressure_Ratio2point1 Then
            _result.HighPressure = _preHighPressure_Ratio2point1
        End If
        _result.SaveHighPressure = _result.HighPressure
        If _preLowPressure + 0.1D <> 0 Then
            _result.CompressionRatio = (_result.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        _result.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_result.HighPressure)
        _result.HighPressureSaturationTemperature_Recalculation = _result.HighPressureSaturationTemperature
        Dim calcHighPressureSaturationTemperature As Decimal = _parent.OutsideTemperature.CoolDB + _result.DeltaTc
        ' This snapshot lets the code detect whether either flowchart step below changed the
        ' saturation temperature. DeltaTc is only rewritten when it did.
        Dim recalcHighPressureSaturationTemperature As Decimal = _result.HighPressureSaturationTemperature
        If _result.DeltaTc <> 0 And _result.DeltaTe <> 0 Then
            Dim beforeCompressionRatio As Decimal = _result.CompressionRatio
            ' The compression ratio is recalculated only when the estimated compressor input
            ' exceeds the input allowed by PiRatio, and the temperature flowchart runs only if
            ' that recalculation changed the ratio.
            If _result.CompInput > _preCompInput Then
                _result.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _result.DeltaTc, _result.DeltaTe, _nowCapacityST_DeltaTe1, calcHighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If
            If _result.CompressionRatio <> beforeCompressionRatio Then
                _result.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _result.DeltaTc, _result.DeltaTe, _result.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _result.CompressionRatio)
            End If
        End If
        If _result.HighPressureSaturationTemperature <> recalcHighPressureSaturationTemperature Then
            _result.DeltaTc = _result.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
        End If
        If _result.DeltaTcDivideDeltaTe <> 0 Then
            ' DeltaTe is rescaled through the stored ratio, so correcting the condensing side
            ' moves the evaporating side in proportion.
            _result.DeltaTe = _result.DeltaTc / _result.DeltaTcDivideDeltaTe
        End If
        _result.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _result.DeltaTe
        _result.HighPressure = Formula_HighPressure(_result.HighPressureSaturationTemperature)
        ' The high pressure is captured here, before the F2WAY adjustments. Both MaxPressure
        ' checks below compare against this value rather than the final high pressure.
        Dim checkHighPressure As Decimal = _result.HighPressure
        _result.LowPressure = Formula_LowPressure(_result.LowPressureSaturationTemperature)
        _result.CompressionRatio = (_result.HighPressure + 0.1D) / (_result.LowPressure + 0.1D)
        _result.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(checkHighPressure, _result.HighPressureSaturationTemperature)
        If _result.HighPressureSaturationTemperature <> recalcHighPressureSaturationTemperature Then
            _result.DeltaTc = _result.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
        End If
        If _result.DeltaTcDivideDeltaTe <> 0 Then
            _result.DeltaTe = _result.DeltaTc / _result.DeltaTcDivideDeltaTe
        End If
        _result.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _result.DeltaTe
        _result.HighPressure = Formula_HighPressure(_result.HighPressureSaturationTemperature)
        _result.LowPressure = Formula_LowPressure(_result.LowPressureSaturationTemperature)
        _result.CompressionRatio = (_result.HighPressure + 0.1D) / (_result.LowPressure + 0.1D)
        ' The low saturation temperature is corrected by the F2WAY flowchart, which is given the
        ' early high-pressure and temperature snapshots. Low pressure, compression ratio and
        ' DeltaTe are then rebuilt from the corrected value.
        _result.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(checkHighPressure, _result.HighPressureSaturationTemperature, _result.LowPressureSaturationTemperature, firstHighPressureSaturationTemperature)
        _result.LowPressure = Formula_LowPressure(_result.LowPressureSaturationTemperature)
        _result.CompressionRatio = (_result.HighPressure + 0.1D) / (_result.LowPressure + 0.1D)
        _result.DeltaTe = _parent.InsideTemperature.CoolWB - _result.LowPressureSaturationTemperature
        ' The ratio becomes zero when DeltaTe is zero, so the rescaling below then forces DeltaTe
        ' to zero instead of dividing.
        _result.DeltaTcDivideDeltaTe = If(_result.DeltaTe = 0, 0D, _result.DeltaTc / _result.DeltaTe)
        ' When the captured high pressure reaches the parent's MaxPressure, the compression ratio
        ' is recomputed and the high saturation temperature re-run through the flowchart. DeltaTc
        ' is updated only if that temperature actually moved.
        If checkHighPressure >= _parent.MaxPressure Then
            _result.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _result.DeltaTc, _result.DeltaTe, _nowCapacityST_DeltaTe1, _result.HighPressureSaturationTemperature, _result.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If
        If checkHighPressure >= _parent.MaxPressure Then
            Dim beforeHighPressureSaturationTemperature As Decimal = _result.HighPressureSaturationTemperature
            _result.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _result.DeltaTc, _result.DeltaTe, _result.HighPressureSaturationTemperature, _result.LowPressureSaturationTemperature, _result.CompressionRatio)
            If _result.HighPressureSaturationTemperature <> beforeHighPressureSaturationTemperature Then
                _result.DeltaTc = _result.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
        End If
        If _result.DeltaTcDivideDeltaTe <> 0 Then
            _result.DeltaTe = _result.DeltaTc / _result.DeltaTcDivideDeltaTe
        Else
            _result.DeltaTe = 0
        End If
        ' The capacity ratio is only recomputed when the scaled capacity ratio is at most 1 and
        ' the guarded product is non-zero. Otherwise it keeps whatever value _result already
        ' holds.
        If _forCalcCapacityRatio <= 1 AndAlso _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
            _result.CapacityRatio = _result.DeltaTe / _nowCapacityST_DeltaTe5 * _forCalcCapacityRatio
        End If
        ' The capacity ratio before high-temperature derating is kept here. COP uses this value,
        ' while compressor input below uses the derated one.
        _beforeRevisionCapacityRatio = _result.CapacityRatio
        If _parent.OutsideTemperature.CoolDB > 46 Then
            ' Above 46 °C the derating is 0.19 per 6 K. At 49 °C the factor is 1 - 3/6*0.19 =
            ' 0.905.
            Dim hiTempCapacityRatio As Decimal = _result.CapacityRatio * (1 - (_parent.OutsideTemperature.CoolDB - 46) / 6 * 0.19D)
            _result.CapacityRatio_HiTemp = hiTempCapacityRatio
        ElseIf _parent.OutsideTemperature.CoolDB > 43 Then
            ' Between 43 and 46 °C the derating is 0.01 per 3 K. At 45 °C the factor is 1 -
            ' 2/3*0.01 ≈ 0.9933.
            Dim hiTempCapacityRatio As Decimal = _result.CapacityRatio * (1 - (_parent.OutsideTemperature.CoolDB - 43) / 3 * 0.01D)
            _result.CapacityRatio_HiTemp = hiTempCapacityRatio
        Else
            _result.CapacityRatio_HiTemp = _result.CapacityRatio
        End If
        _result.DeltaT = _result.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
        Dim beforeOutsideMassQuantity As Decimal = _result.OutsideMassQuantity
        If _result.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            ' The mass flow is rescaled only when the saved high pressure sat at or below the
            ' 2.1-ratio floor. It scales inversely with the condensing difference relative to
            ' _resultBase2.
            _result.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / _result.DeltaT)
        End If
        _result.OutsideVolumeWindQuantity = _result.OutsideMassQuantity * _result.AirRatioCapacity
        For Each unitResult As PACResultOutdoorUnit In _result.OutdoorUnitResults
            ' Each unit's airflow is scaled by the change in total mass flow, which requires
            ' beforeOutsideMassQuantity to be non-zero for the Decimal division.
            unitResult.WindQuantity = unitResult.VolumeWindQuantity * _result.OutsideMassQuantity / beforeOutsideMassQuantity
            unitResult.FanRPM = Formula_FanRPM(unitResult.WindQuantity, unitResult.OutdoorUnit.CoolFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            ' The derived fan speed is capped at the unit's rated cooling fan speed, so airflow
            ' can be reduced but never raised above rating.
            If unitResult.FanRPM > unitResult.OutdoorUnit.CoolFanRPM Then
                unitResult.FanRPM = unitResult.OutdoorUnit.CoolFanRPM
            End If
        Next
        _result.CompCOP = Formula_CompCOP(_result.CompressionRatio, _parent.CalculationMode)
        If _result.CompCOP <> 0 Then
            ' Compressor input now uses rated capacity times the derated capacity ratio, in place
            ' of the prepared capacity used earlier.
            _result.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _result.CapacityRatio_HiTemp / _result.CompCOP
        End If
        _result.FanInput = 0
        For Each unitResult As PACResultOutdoorUnit In _result.OutdoorUnitResults
            unitResult.FanInput = Formula_FanInput(unitResult.FanRPM, unitResult.OutdoorUnit.CoolFanCount, unitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _result.FanInput += unitResult.FanInput
        Next
        _result.OutsideInput = _result.CompInput + _result.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _result.InputRatio = _result.OutsideInput / _resultBase1.OutsideInput
        End If
        If _resultBase1.OutsideInput * _result.InputRatio <> 0 Then
            ' COP divides the un-derated capacity by OutsideInput rebuilt from InputRatio. With a
            ' zero input product, COP keeps its earlier value.
            _result.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _result.InputRatio)
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the nested base calculation throws. Every other path stores
    ''' _inputRatio, _capacityRatio and _COP and returns True.
    ''' </summary>
    Private Function Calculation_Uxkr5vrf() As Boolean
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB <= 18 Then
            _parent.InsideTemperature.CoolWB = _parent.InsideTemperature.CoolWB
        End If
        ' The ratio is clamped at 130, and values above 100 are compressed toward 100, then
        ' converted to a fraction. For example, 120 gives 0.25*120+75 = 105, so 1.05; 150 gives
        ' 107.5, so 1.075; 80 gives 0.8.
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If
        _forCalcCapacityRatio /= 100
        ' Three separate result objects are created per unit, so _resultBase1, _resultBase2 and
        ' _result each hold per-unit values in the same order as _parent.OutdoorUnits.
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim unitResult As New PACResultOutdoorUnit()
            unitResult.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(unitResult)
            unitResult = New PACResultOutdoorUnit()
            unitResult.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(unitResult)
            unitResult = New PACResultOutdoorUnit()
            unitResult.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(unitResult)
        Next
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' The indoor wet-bulb correction is measured from 4 degrees. With an indoor WB of 16
            ' and a default of 19, it is (16-4)/(19-4) = 0.8.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If
        CalculationST_Uxkr5vrf()
        ' At exactly rated conditions the ratios are 1, and the rated COP from
        ' CalculationST_Uxkr5vrf is returned without further steps.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Return True
        Else
            Dim baseCapacityRatio As Decimal = 0
            Dim baseInputRatio As Decimal = 0
            ' When the capacity ratio is above 100 and indoor WB is below the default, a nested
            ' calculation at WB 19 supplies the base capacity and input ratios. Otherwise both are
            ' passed on as zero.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then
                Dim baseCalculation As New PACCalculation(_parent)
                baseCalculation.InsideTemperature.CoolWB = 19
                baseCalculation.CalculationMode = PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                baseCalculation.HeatCapacityRatioIndoorAndOutdoorUnits = 0
                Try
                    If baseCalculation.StartCalculation() Then
                        baseCapacityRatio = baseCalculation.Cool.BeforeRevisionCapacityRatio
                        baseInputRatio = baseCalculation.Cool._inputRatio
                    End If
                Catch ex As Exception
                    Return False
                End Try
            End If
            CalculationPreparation_Uxkr5vrf()
            CalculationOutsideTemperature35_Uxkr5vrf(baseCapacityRatio, baseInputRatio)
            ' When the outdoor temperature equals the default, the _resultBase2 values are the
            ' answer and the final step is skipped.
            If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio
                _COP = _resultBase2.COP
                Return True
            Else
                CalculationFinal_Uxkr5vrf(baseCapacityRatio, baseInputRatio)
                _inputRatio = _result.InputRatio
                _capacityRatio = _result.CapacityRatio
                _COP = _result.COP
                Return True
            End If
        End If
    End Function

    Private Sub CalculationST_Uxkr5vrf()
        ' The air density term is evaluated at the default outdoor temperature, because this step
        ' models rated conditions.
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase1.OutsideVolumeWindQuantity = 0
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim volumeWindQuantity As Decimal = Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase1.OutsideVolumeWindQuantity += volumeWindQuantity
        Next
        If _resultBase1.AirRatioCapacity <> 0 Then
            _resultBase1.OutsideMassQuantity = _resultBase1.OutsideVolumeWindQuantity / _resultBase1.AirRatioCapacity
        End If
        ' The condensing and evaporating differences are taken from the rated high and low
        ' pressures of the combined outdoor units, measured against the default temperatures.
        _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
        _resultBase1.DeltaTc = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        _resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB - _resultBase1.LowPressureSaturationTemperature
        If _resultBase1.DeltaTe <> 0 Then
            _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe
        End If
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        Dim highPressureSaturationTemperature As Decimal = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        _resultBase1.HighPressure = Formula_HighPressure(highPressureSaturationTemperature)
        _resultBase1.CompressionRatio = (_resultBase1.HighPressure + 0.1D) / (Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature) + 0.1D)
        _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)
        If _resultBase1.CompCOP <> 0 Then
            ' At rated conditions the compressor delivers the full rated capacity, so input is
            ' capacity divided by the compressor COP.
            _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP
        End If
        _resultBase1.FanInput = 0
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim fanInput As Decimal = Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase1.FanInput += fanInput
        Next
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            ' The rated COP includes fan power, because OutsideInput is compressor input plus the
            ' sum of all fan inputs.
            _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput
        End If
    End Sub

    Private Sub CalculationPreparation_Uxkr5vrf()
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If
        ' The prepared capacity scales rated capacity by both the wet-bulb correction and the
        ' clamped capacity fraction.
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' Only the excess of the rated high saturation temperature over 35 is scaled. A rated 50
        ' with factors 1 and 0.8 gives 15*0.8+35 = 47.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' The evaporating difference below 19 is scaled by the wet-bulb correction and subtracted
        ' from the actual indoor WB. With a rated 5, WB 19 and factor 1, the result is 5.
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        ' The allowed compressor input is the baseline outside input scaled by PiRatio, minus the
        ' rated fan input.
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
        ' This is the high pressure whose offset ratio to the prepared low pressure is exactly
        ' 2.1. A low pressure of 0.9 gives 2.1*1.0-0.1 = 2.0, and (2.0+0.1)/(0.9+0.1) = 2.1.
        _preHighPressure_Ratio2point1 = 2.1D * (_preLowPressure + 0.1D) - 0.1D
    End Sub

End Class
