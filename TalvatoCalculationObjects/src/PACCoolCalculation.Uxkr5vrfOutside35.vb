' Works out the cooling result set `_resultBase2` at the default outside dry-bulb temperature,
' measured against the reference set `_resultBase1`. It starts from the `_pre*` fields, which must
' already hold the earlier pass's temperatures, pressures, capacity and compressor input. Airflow,
' temperature differences, pressures and compressor input are computed first. The saturation
' temperatures are then revised in several rounds through the flowchart helpers and the
' `MaxPressure` checks. Last come the capacity ratio with its caps and derating, rescaled fan
' speeds, the input ratio and the COP. `_beforeRevisionCapacityRatio` is written here and feeds
' the final COP.
Option Strict On

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    ''' <summary>
    ''' calcSubCapaRaito and calcSubInputRaito are upper limits. They apply to the capacity ratio
    ''' and the input ratio only when the indoor/outdoor capacity combination is over 100 and the
    ''' inside wet-bulb is low.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_Uxkr5vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' The air ratio capacity divides the summed volume flow to give the mass quantity. When it
        ' is zero, the division is skipped and `OutsideMassQuantity` keeps its prior value.
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase2.OutsideVolumeWindQuantity = 0
        ' Per-unit volume flows are kept as well as the sum, because they are rescaled one by one
        ' near the end of the method.
        For Each outdoorResult In _resultBase2.OutdoorUnitResults
            outdoorResult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorResult.OutdoorUnit.CoolFanRPM, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += outdoorResult.VolumeWindQuantity
        Next
        If _resultBase2.AirRatioCapacity <> 0 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Dim saveDeltaTc_1 As Decimal = _resultBase2.DeltaTc
        ' The DeltaTc/DeltaTe ratio is stored so DeltaTe can be rebuilt from any revised DeltaTc.
        ' Example: 15 / 10 gives a ratio of 1.5. If DeltaTc later becomes 12, DeltaTe becomes 12 /
        ' 1.5 = 8.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        If _resultBase2.DeltaTe <> 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        Dim saveHighPressureSaturationTemperature_1 As Decimal = _resultBase2.HighPressureSaturationTemperature
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' The compression ratio adds 0.1 to both pressures. Example: high 2.9 and low 0.9 give 3.0
        ' / 1.0 = 3.
        If (_preLowPressure + 0.1D) <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        ' The first-pass COP and compressor input use the earlier capacity. This input is compared
        ' with `_preCompInput` further down to decide whether the compression ratio is replaced.
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = 0
        For Each outdoorResult In _resultBase2.OutdoorUnitResults
            outdoorResult.FanInput = Formula_FanInput(outdoorResult.OutdoorUnit.CoolFanRPM, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += outdoorResult.FanInput
        Next
        ' This first-pass input and input ratio are provisional; both are recomputed from the
        ' final capacity ratio and fan speeds.
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If
        ' The high pressure is floored at `_preHighPressure_Ratio2point1`. `SaveHighPressure`
        ' keeps the floored value for the mass-quantity test later on.
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure
        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        ' The saturation temperature is re-derived from the possibly floored pressure only when
        ' the inside wet-bulb differs from the default. Otherwise it keeps the value built from
        ' DeltaTc.
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If
        Dim saveOutSideDB_1 As Decimal = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
        ' `save_Pt28` is a snapshot. Later comparisons against it detect whether a revision
        ' changed the saturation temperature, and DeltaTc is recomputed only in that case.
        Dim save_Pt28 As Decimal = _resultBase2.HighPressureSaturationTemperature
        ' The compression ratio is recomputed only when both temperature differences are nonzero
        ' and compressor input exceeds the earlier input. The saturation temperature is re-solved
        ' from the ratio only if the ratio actually changed.
        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
            Dim saveCompressionRatio_1 As Decimal = _resultBase2.CompressionRatio
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = CType(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, saveHighPressureSaturationTemperature_1, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio), Decimal)
            End If
            If saveCompressionRatio_1 <> _resultBase2.CompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If
        If _resultBase2.HighPressureSaturationTemperature <> save_Pt28 Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        ' `saveHighPressure_1` is the pressure of the revised saturation temperature before the
        ' F2WAY adjustments. Both F2WAY flowcharts and the `MaxPressure` tests use it.
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        Dim saveHighPressure_1 As Decimal = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' The F2WAY step may move the saturation temperature. If it ends equal to the snapshot,
        ' DeltaTc falls back to the first-pass value rather than staying at any intermediate
        ' revision.
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(saveHighPressure_1, _resultBase2.HighPressureSaturationTemperature)

        If _resultBase2.HighPressureSaturationTemperature <> save_Pt28 Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = saveDeltaTc_1
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' The low-side adjustment changes only the low saturation temperature. Low pressure and
        ' the compression ratio are refreshed; high pressure is left as computed just before.
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(saveHighPressure_1, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, saveHighPressureSaturationTemperature_1)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' DeltaTe and its ratio are now refreshed from the adjusted low side. A zero DeltaTe sets
        ' the ratio to 0, and the branch further down then forces DeltaTe to 0.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        _resultBase2.DeltaTcDivideDeltaTe = If(_resultBase2.DeltaTe = 0, 0, _resultBase2.DeltaTc / _resultBase2.DeltaTe)
        ' At or above `MaxPressure` the compression ratio is recomputed. Only strictly above it is
        ' the saturation temperature also re-solved, so an exact match changes the ratio alone.
        If saveHighPressure_1 >= _parent.MaxPressure Then
            _resultBase2.CompressionRatio = CType(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio), Decimal)
        End If
        If saveHighPressure_1 > _parent.MaxPressure Then
            Dim save_Pt28_2 As Decimal = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            If _resultBase2.HighPressureSaturationTemperature <> save_Pt28_2 Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = 0
        End If

        ' The capacity ratio is the evaporating difference relative to the reference one, scaled
        ' by `_forCalcCapacityRatio`. Example: 8 / 10 × 0.9 = 0.72. When the factor is above 1 and
        ' the inside wet-bulb is below default, the scaling is dropped.
        If _forCalcCapacityRatio <= 1 Then
            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            End If
        Else
            If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            Else
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
            End If
        End If

        ' This value, taken before any cap or derating, is what the final COP divides by.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

        ' `bunsi` scales the ratio by the combination percentage, and the ratio is capped at
        ' `calcSubCapaRaito`. Example: 0.9 × 120 / 100 = 1.08. With a cap of 1.0 the ratio becomes
        ' 1.0, while a `bunsi` of 0.96 would be kept. `bunsi` is also reused for the input-ratio
        ' limit.
        Dim bunsi As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso calcSubCapaRaito > 0 Then
            If bunsi >= calcSubCapaRaito Then
                _resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                _resultBase2.CapacityRatio = bunsi
            End If
        End If

        ' Horsepower is totalled over the parent's outdoor units. A total of exactly 8 skips the
        ' high-temperature derating.
        Dim sumHorsepower As Decimal = 0
        For Each outdoor In _parent.OutdoorUnits
            sumHorsepower += outdoor.HorsePower
        Next

        ' At 43 or above, the ratio is multiplied by 1 − 0.006·(DB − 43)². Example: at 45 the
        ' factor is 1 − 0.006·4 = 0.976. The `^` operator works in Double, so the result is
        ' converted back to Decimal.
        If sumHorsepower <> 8 AndAlso _parent.OutsideTemperature.CoolDB >= 43 Then
            Dim bunmo As Decimal = CType(_resultBase2.CapacityRatio * (1 - 0.006 * (_parent.OutsideTemperature.CoolDB - 43) ^ 2), Decimal)
            _resultBase2.CapacityRatio = bunmo
        End If

        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' The mass quantity before adjustment is kept as the divisor. Each unit's airflow is its
        ' own volume flow scaled by new mass over old mass, and its fan RPM follows from that
        ' airflow.
        Dim saveOutsideMassQuantity_1 As Decimal = _resultBase2.OutsideMassQuantity
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity
        For Each outdoorResult In _resultBase2.OutdoorUnitResults
            outdoorResult.WindQuantity = CType((outdoorResult.VolumeWindQuantity * _resultBase2.OutsideMassQuantity) / saveOutsideMassQuantity_1, Decimal)
            outdoorResult.FanRPM = Formula_FanRPM(outdoorResult.WindQuantity, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next
        ' The compressor input now comes from rated capacity times the final capacity ratio
        ' instead of the earlier capacity.
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            _resultBase2.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / _resultBase2.CompCOP
        End If

        ' Fan input is summed again from the rescaled fan RPMs rather than the catalogue cool fan
        ' RPM.
        _resultBase2.FanInput = 0
        For Each outdoorResult In _resultBase2.OutdoorUnitResults
            outdoorResult.FanInput = Formula_FanInput(outdoorResult.FanRPM, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += outdoorResult.FanInput
        Next
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If
        ' The input ratio is limited to `calcSubInputRaito`, and pinned to it whenever `bunsi`
        ' reached the capacity cap. Example: with a limit of 1.1, a computed 1.05 stays and 1.2
        ' becomes 1.1.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
            Dim InputRatio As Decimal = _resultBase2.InputRatio
            If bunsi >= calcSubCapaRaito Then
                InputRatio = calcSubInputRaito
            End If
            If InputRatio <= calcSubInputRaito Then
                _resultBase2.InputRatio = InputRatio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If
        ' The COP uses the ratio from before the cap and derating, over the reference input times
        ' the final input ratio. A zero product leaves COP unchanged.
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0 Then
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If

    End Sub

End Class
