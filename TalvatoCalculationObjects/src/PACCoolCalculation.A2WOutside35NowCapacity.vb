' Works out a cooling operating point in two parallel ways. CalculationOutsideTemperature35_A2W
' fills _resultBase2 from the _pre* starting values. CalculationNowCapaSTPreValue sets the
' _nowCapaSTpre* fields, which CalculationNowCapacityST then uses to fill _resultBase3, so the
' first of these two must run before the second. Each calculation turns fan data into air mass
' flow and saturation temperatures into pressures, then a compression ratio, COP and compressor
' input. It then applies a high-pressure floor and flowchart corrections, recomputes pressures,
' and finally limits outdoor mass flow and rederives fan speed, inputs and COP. Both read
' _resultBase1 (OutSideInput_ST_forA2W, DeltaT_ST_forA2W, OutsideMassQuantity, DeltaTe, FanInput),
' so _resultBase1 must already be filled.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region " Fields "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Fills _resultBase2 in two passes: a first estimate from the _pre* saturation temperatures
    ''' and capacity, then a corrected pass after the pressure floor and flowchart adjustments.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_A2W()

        ' This ratio converts volume air flow to mass flow here (volume / ratio) and back again at
        ' the end (mass * ratio).
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        ' Reset before the per-unit sum so a repeated call does not add onto an earlier total.
        _resultBase2.OutsideVolumeWindQuantity = 0

        ' The per-unit VolumeWindQuantity set here is the baseline that each unit's WindQuantity
        ' is scaled from at the end of the method.
        For Each outdoorunitresult In _resultBase2.OutdoorUnitResults
            '【仕様変更指示書pg58】風量仕様変更(50Hz固定)
            outdoorunitresult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorunitresult.OutdoorUnit.CoolFanRPM, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += outdoorunitresult.VolumeWindQuantity
        Next

        ' With a zero ratio the mass quantity keeps whatever value it already had.
        If _resultBase2.AirRatioCapacity <> 0 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        ' The quotient DeltaTc / DeltaTe is fixed here and reused to rebuild DeltaTe from any
        ' corrected DeltaTc. For example, 10 / 5 gives 2, so a later DeltaTc of 12 yields DeltaTe
        ' 6.
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        Dim saveDeltaTc As Decimal = _resultBase2.DeltaTc

        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        If _resultBase2.DeltaTe <> 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' Equals _preHighPressureSaturationTemperature because DeltaTc was derived from it; the
        ' saved copy is the first-pass value handed to
        ' Calculation_CompressionRatioUnder130Percent.
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc

        Dim saveHighPressureSaturationTemperature As Decimal = _resultBase2.HighPressureSaturationTemperature

        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' Both pressures get the same 0.1 offset before dividing: HP 2.5 and LP 0.9 give 2.6 / 1.0
        ' = 2.6. The ratio is left unchanged when the denominator is zero.
        If _preLowPressure + 0.1D <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        If _resultBase2.CompCOP <> 0 Then
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        ' The first pass uses each unit's catalogue CoolFanRPM; the second pass uses the
        ' recomputed FanRPM.
        _resultBase2.FanInput = 0
        For Each outdoorunitresult In _resultBase2.OutdoorUnitResults
            outdoorunitresult.FanInput = Formula_FanInput(outdoorunitresult.OutdoorUnit.CoolFanRPM, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += outdoorunitresult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        ' InputRatio is relative to the standard-condition outside input; a zero reference leaves
        ' it unchanged.
        If _resultBase1.OutSideInput_ST_forA2W <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutSideInput_ST_forA2W
        End If

        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure

        ' Recomputes the ratio with the floored high pressure, still over _preLowPressure.
        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        Dim outsideTemperatureDeltaTc As Decimal = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc

        Dim saveHighPressureSaturationTemperature2 As Decimal = _resultBase2.HighPressureSaturationTemperature

        ' The correction runs only when both differences are non-zero. Inside it, the ratio is
        ' replaced only when the first-pass compressor input exceeds _preCompInput, and the
        ' flowchart recomputes the temperature only when the ratio actually changed.
        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
            Dim saveCompressionRatio As Decimal = _resultBase2.CompressionRatio

            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, saveHighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If

            If _resultBase2.CompressionRatio <> saveCompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If

        ' If the temperature moved, DeltaTc follows it; otherwise the first-pass DeltaTc stays.
        If _resultBase2.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        ' Rescales DeltaTe to keep the first-pass DeltaTc / DeltaTe proportion; the low-side
        ' temperature then follows as inside wet-bulb minus DeltaTe.
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        '[【計算仕様変更指示書】pg30]
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' The high pressure from the corrected temperature is kept before the flowchart step,
        ' because the F2WAY branch needs it as input.
        Dim saveHighPressure As Decimal = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' NorF2way mode uses the pressure-based F2WAY flowchart. Every other mode uses the
        ' two-temperature flowchart with the current outside dry-bulb and the new low-side
        ' temperature.
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(saveHighPressure, _resultBase2.HighPressureSaturationTemperature)
        Else
            '空冷
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature2(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature)
        End If

        If _resultBase2.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = saveDeltaTc
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        '[Calculation_仕様書]p25～p27
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' CapacityRatio is DeltaTe over a reference DeltaTe, times _forCalcCapacityRatio. The
        ' reference is StCalc's ResultBase1 when the ratio is 1, its ResultBase2 otherwise, and
        ' _resultBase3 when there is no StCalc. For example, 6 / 8 * 0.5 = 0.375. A zero reference
        ' leaves CapacityRatio unchanged.
        If _parent.StCalc IsNot Nothing Then
            If _forCalcCapacityRatio = 1 Then
                If _parent.StCalc.Cool.ResultBase1.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                    _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _parent.StCalc.Cool.ResultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            Else
                If _parent.StCalc.Cool.ResultBase2.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                    _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _parent.StCalc.Cool.ResultBase2.DeltaTe) * _forCalcCapacityRatio
                End If
            End If
        Else

            If _resultBase3.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase3.DeltaTe) * _forCalcCapacityRatio
            End If

        End If

        ' DeltaT is the final high-side difference that drives the mass-flow rescale below.
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        Dim saveOutsideMassQuantity_prevCalc As Decimal = _resultBase2.OutsideMassQuantity

        Dim saveOutsidemassQuantity As Decimal = 0
        ' Rescaling happens only when the high pressure sat at or below the floor and the current
        ' DeltaT is at least the standard one. Standard DeltaT 8, standard mass 100 and current
        ' DeltaT 10 give 80. Otherwise the first-pass mass is kept.
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            If (_resultBase1.DeltaT_ST_forA2W / _resultBase2.DeltaT) <= 1 Then
                saveOutsidemassQuantity = (_resultBase1.DeltaT_ST_forA2W * _resultBase1.OutsideMassQuantity) / _resultBase2.DeltaT
            Else
                saveOutsidemassQuantity = _resultBase2.OutsideMassQuantity
            End If
        Else
            saveOutsidemassQuantity = _resultBase2.OutsideMassQuantity
        End If

        ' The result never exceeds the standard-condition mass quantity; the volume flow is then
        ' rederived from the limited mass.
        If saveOutsidemassQuantity > _resultBase1.OutsideMassQuantity Then
            _resultBase2.OutsideMassQuantity = _resultBase1.OutsideMassQuantity
        Else
            _resultBase2.OutsideMassQuantity = saveOutsidemassQuantity
        End If
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity

        ' Each unit keeps its share of flow: baseline 50 with mass going from 100 to 80 gives 40.
        ' FanRPM is then derived from that flow.
        For Each outdoorunitresult In _resultBase2.OutdoorUnitResults
            outdoorunitresult.WindQuantity = (outdoorunitresult.VolumeWindQuantity * _resultBase2.OutsideMassQuantity) / saveOutsideMassQuantity_prevCalc
            outdoorunitresult.FanRPM = Formula_FanRPM(outdoorunitresult.WindQuantity, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        ' The second pass bases compressor input on rated capacity times CapacityRatio instead of
        ' _preCapacity.
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            _resultBase2.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / _resultBase2.CompCOP
        End If
        _resultBase2.FanInput = 0
        ' Fan input now comes from the reduced FanRPM, not the catalogue value.
        For Each outdoorunitresult In _resultBase2.OutdoorUnitResults
            outdoorunitresult.FanInput = Formula_FanInput(outdoorunitresult.FanRPM, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += outdoorunitresult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        ' When im is non-zero, im * InputRatio equals OutsideInput, so COP is delivered capacity
        ' over total outside input. The guard skips COP when that product is zero.
        Dim im As Decimal = _resultBase1.OutSideInput_ST_forA2W
        If im <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / im
        End If
        If (im * _resultBase2.InputRatio) <> 0 Then
            _resultBase2.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / (im * _resultBase2.InputRatio)
        End If

    End Sub

    ''' <summary>
    ''' Must run before CalculationNowCapacityST, which reads every _nowCapaSTpre* field set here.
    ''' </summary>
    Private Sub CalculationNowCapaSTPreValue()

        ' With Qi fixed at 1, the Qi multiplications below leave values unchanged, so the preset
        ' capacity is rated capacity times _forCalcCapacityRatio.
        _nowCapaSTpreCapacityRatioQi = 1
        _nowCapaSTpreCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _nowCapaSTpreCapacityRatioQi * _forCalcCapacityRatio

        ' The rated high-side temperature's excess over 35 is scaled by _forCalcCapacityRatio: 45
        ' with ratio 0.8 gives 10 * 0.8 + 35 = 43. The Qi step then keeps 43.
        Dim highPressureSaturationTemperature35 As Decimal = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
        Dim pqHighPressureSaturationTemperature As Decimal = (((highPressureSaturationTemperature35 - 35) * _forCalcCapacityRatio) + 35) '僅かな数値の違いだが表計算データで定数ではなくWTに依存する計算をするため
        _nowCapaSTpreHighPressureSaturationTemperature = (((pqHighPressureSaturationTemperature - 35) * _nowCapaSTpreCapacityRatioQi) + 35)
        _nowCapaSTpreHighPressure = Formula_HighPressure(_nowCapaSTpreHighPressureSaturationTemperature)

        ' The low-side temperature is default inside wet-bulb minus (19 - rated low-side
        ' temperature) * Qi * ratio. With a rated temperature of 5, ratio 0.5 and wet-bulb 19,
        ' that is 19 - 7 = 12.
        Dim lowPressureSaturationTemperature7 As Decimal = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)

        _nowCapaSTpreLowPressureSaturationTemperature = _defaultInsideTemperature.CoolWB - (((19 - lowPressureSaturationTemperature7) * _nowCapaSTpreCapacityRatioQi) * _forCalcCapacityRatio)
        _nowCapaSTpreLowPressure = Formula_LowPressure(_nowCapaSTpreLowPressureSaturationTemperature)
        _nowCapaSTpreOutsideInput = _resultBase1.OutSideInput_ST_forA2W * _parent.PiRatio
        _nowCapaSTpreCompInput = _nowCapaSTpreOutsideInput - _resultBase1.FanInput

        ' Places the floor where (HP + 0.1) / (LP + 0.1) equals 1.9. LP 0.9 gives 1.9 * 1.0 - 0.1
        ' = 1.8.
        _nowCapaSTpreHighPressure_Ratio2point1 = (1.9 * (Convert.ToDouble(_nowCapaSTpreLowPressure + 0.1D))) - 0.1D
    End Sub

    ''' <summary>
    ''' Mirrors CalculationOutsideTemperature35_A2W for _resultBase3 using the _nowCapaSTpre values
    ''' and the default inside wet-bulb. Differences: the ratio-change test rounds to five decimals,
    ''' the two-temperature flowchart runs in every mode, and CapacityRatio is set only in A2W6N3Way
    ''' mode.
    ''' </summary>
    Private Sub CalculationNowCapacityST()

        _resultBase3.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase3.OutsideVolumeWindQuantity = 0

        For Each outdoorunitresult In _resultBase3.OutdoorUnitResults
            '【仕様変更指示書pg58】風量仕様変更(50Hz固定)
            outdoorunitresult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorunitresult.OutdoorUnit.CoolFanRPM, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase3.OutsideVolumeWindQuantity += outdoorunitresult.VolumeWindQuantity
        Next

        If _resultBase3.AirRatioCapacity <> 0 Then
            _resultBase3.OutsideMassQuantity = _resultBase3.OutsideVolumeWindQuantity / _resultBase3.AirRatioCapacity
        End If

        _resultBase3.DeltaTc = _nowCapaSTpreHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        Dim saveDeltaTc As Decimal = _resultBase3.DeltaTc

        _resultBase3.DeltaTe = _defaultInsideTemperature.CoolWB - _nowCapaSTpreLowPressureSaturationTemperature
        If _resultBase3.DeltaTe <> 0 Then
            _resultBase3.DeltaTcDivideDeltaTe = _resultBase3.DeltaTc / _resultBase3.DeltaTe
        End If

        _resultBase3.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase3.DeltaTc

        Dim saveHighPressureSaturationTemperature As Decimal = _resultBase3.HighPressureSaturationTemperature

        _resultBase3.HighPressure = Formula_HighPressure(_resultBase3.HighPressureSaturationTemperature)

        ' Compression ratio against the preset low pressure; compressor input below is the preset
        ' capacity over COP.
        If _nowCapaSTpreLowPressure + 0.1D <> 0 Then
            _resultBase3.CompressionRatio = (_resultBase3.HighPressure + 0.1D) / (_nowCapaSTpreLowPressure + 0.1D)
        End If

        _resultBase3.CompCOP = Formula_CompCOP(_resultBase3.CompressionRatio, _parent.CalculationMode)

        If _resultBase3.CompCOP <> 0 Then
            _resultBase3.CompInput = _nowCapaSTpreCapacity / _resultBase3.CompCOP
        End If

        _resultBase3.FanInput = 0
        For Each outdoorunitresult In _resultBase3.OutdoorUnitResults
            outdoorunitresult.FanInput = Formula_FanInput(outdoorunitresult.OutdoorUnit.CoolFanRPM, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase3.FanInput += outdoorunitresult.FanInput
        Next

        _resultBase3.OutsideInput = _resultBase3.CompInput + _resultBase3.FanInput
        If _resultBase1.OutSideInput_ST_forA2W <> 0 Then
            _resultBase3.InputRatio = _resultBase3.OutsideInput / _resultBase1.OutSideInput_ST_forA2W
        End If

        If _resultBase3.HighPressure < _nowCapaSTpreHighPressure_Ratio2point1 Then
            _resultBase3.HighPressure = _nowCapaSTpreHighPressure_Ratio2point1
        End If
        _resultBase3.SaveHighPressure = _resultBase3.HighPressure

        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then
            _resultBase3.CompressionRatio = (_resultBase3.HighPressure + 0.1D) / (_nowCapaSTpreLowPressure + 0.1D)
        End If

        _resultBase3.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase3.HighPressure)
        Dim outsideTemperatureDeltaTc As Decimal = _parent.OutsideTemperature.CoolDB + _resultBase3.DeltaTc

        Dim saveHighPressureSaturationTemperature2 As Decimal = _resultBase3.HighPressureSaturationTemperature

        If _resultBase3.DeltaTc <> 0 And _resultBase3.DeltaTe <> 0 Then
            Dim saveCompressionRatio As Decimal = _resultBase3.CompressionRatio

            ' The call still passes _resultBase1.DeltaTe, as the _resultBase2 path does.
            If _resultBase3.CompInput > _nowCapaSTpreCompInput Then
                _resultBase3.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _defaultInsideTemperature.CoolWB, _resultBase3.DeltaTc, _resultBase3.DeltaTe, _resultBase1.DeltaTe, saveHighPressureSaturationTemperature, _nowCapaSTpreLowPressureSaturationTemperature, _nowCapaSTpreCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If

            ' Rounding to five decimals means a change only beyond the fifth decimal does not
            ' trigger the flowchart recompute.
            If Math.Round(_resultBase3.CompressionRatio, 5) <> Math.Round(saveCompressionRatio, 5) Then
                _resultBase3.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _defaultInsideTemperature.CoolWB, _resultBase3.DeltaTc, _resultBase3.DeltaTe, _resultBase3.HighPressureSaturationTemperature, _nowCapaSTpreLowPressureSaturationTemperature, _resultBase3.CompressionRatio)
            End If

        End If

        If _resultBase3.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
            _resultBase3.DeltaTc = _resultBase3.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        If _resultBase3.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase3.DeltaTe = _resultBase3.DeltaTc / _resultBase3.DeltaTcDivideDeltaTe
        End If
        _resultBase3.LowPressureSaturationTemperature = _defaultInsideTemperature.CoolWB - _resultBase3.DeltaTe

        '[【計算仕様変更指示書】pg30]
        _resultBase3.HighPressure = Formula_HighPressure(_resultBase3.HighPressureSaturationTemperature)
        Dim saveHighPressure As Decimal = _resultBase3.HighPressure
        _resultBase3.LowPressure = Formula_LowPressure(_resultBase3.LowPressureSaturationTemperature)
        _resultBase3.CompressionRatio = (_resultBase3.HighPressure + 0.1D) / (_resultBase3.LowPressure + 0.1D)
        ' No mode branch here: the two-temperature flowchart runs with the current outside
        ' dry-bulb.
        _resultBase3.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature2(_parent.OutsideTemperature.CoolDB, _defaultInsideTemperature.CoolWB, _resultBase3.DeltaTc, _resultBase3.DeltaTe, _resultBase3.HighPressureSaturationTemperature, _resultBase3.LowPressureSaturationTemperature)

        If _resultBase3.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
            _resultBase3.DeltaTc = _resultBase3.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase3.DeltaTc = saveDeltaTc
        End If

        If _resultBase3.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase3.DeltaTe = _resultBase3.DeltaTc / _resultBase3.DeltaTcDivideDeltaTe
        End If

        _resultBase3.LowPressureSaturationTemperature = _defaultInsideTemperature.CoolWB - _resultBase3.DeltaTe

        '[Calculation_仕様書]p25～p27
        _resultBase3.HighPressure = Formula_HighPressure(_resultBase3.HighPressureSaturationTemperature)
        _resultBase3.LowPressure = Formula_LowPressure(_resultBase3.LowPressureSaturationTemperature)
        _resultBase3.CompressionRatio = (_resultBase3.HighPressure + 0.1D) / (_resultBase3.LowPressure + 0.1D)
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.A2W6N3Way Then '2014/10/02 
            _resultBase3.CapacityRatio = _forCalcCapacityRatio
        End If

        _resultBase3.DeltaT = _resultBase3.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        Dim saveOutsideMassQuantity_prevCalc35 As Decimal = _resultBase3.OutsideMassQuantity

        Dim savetoutsidemassQuantity As Decimal = 0
        If _resultBase3.SaveHighPressure <= _nowCapaSTpreHighPressure_Ratio2point1 Then
            If (_resultBase1.DeltaT_ST_forA2W / _resultBase3.DeltaT) <= 1 Then
                savetoutsidemassQuantity = (_resultBase1.DeltaT_ST_forA2W * _resultBase1.OutsideMassQuantity) / _resultBase3.DeltaT
            Else
                savetoutsidemassQuantity = _resultBase3.OutsideMassQuantity
            End If
        Else
            savetoutsidemassQuantity = _resultBase3.OutsideMassQuantity
        End If

        If savetoutsidemassQuantity > _resultBase1.OutsideMassQuantity Then
            _resultBase3.OutsideMassQuantity = _resultBase1.OutsideMassQuantity
        Else
            _resultBase3.OutsideMassQuantity = savetoutsidemassQuantity
        End If
        _resultBase3.OutsideVolumeWindQuantity = _resultBase3.OutsideMassQuantity * _resultBase3.AirRatioCapacity

        ' Per-unit flow scales by new mass over the mass before limiting, then FanRPM follows.
        For Each outdoorunitresult In _resultBase3.OutdoorUnitResults
            outdoorunitresult.WindQuantity = (outdoorunitresult.VolumeWindQuantity * _resultBase3.OutsideMassQuantity) / saveOutsideMassQuantity_prevCalc35
            outdoorunitresult.FanRPM = Formula_FanRPM(outdoorunitresult.WindQuantity, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        _resultBase3.CompCOP = Formula_CompCOP(_resultBase3.CompressionRatio, _parent.CalculationMode)
        If _resultBase3.CompCOP <> 0 Then
            _resultBase3.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase3.CapacityRatio) / _resultBase3.CompCOP
        End If
        _resultBase3.FanInput = 0
        For Each outdoorunitresult In _resultBase3.OutdoorUnitResults
            outdoorunitresult.FanInput = Formula_FanInput(outdoorunitresult.FanRPM, outdoorunitresult.OutdoorUnit.CoolFanCount, outdoorunitresult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase3.FanInput += outdoorunitresult.FanInput
        Next

        _resultBase3.OutsideInput = _resultBase3.CompInput + _resultBase3.FanInput

        Dim im As Decimal = _resultBase1.OutSideInput_ST_forA2W
        If im <> 0 Then
            _resultBase3.InputRatio = _resultBase3.OutsideInput / im
        End If
        If (im * _resultBase3.InputRatio) <> 0 Then
            _resultBase3.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase3.CapacityRatio) / (im * _resultBase3.InputRatio)
        End If

    End Sub

#End Region

End Class
