' Calculates heating-mode input ratio, capacity ratio and COP for a set of outdoor units by
' filling three result records in order: a standard-condition baseline (_resultBase1), a second
' base (_resultBase2) and the final result (_result). Calculation_Uxpr5vrf clamps and rescales the
' indoor/outdoor capacity ratio into _forCalcCapacityRatio and gives each record its own per-unit
' results. It runs the baseline pass, then returns early with baseline or base-2 values when the
' conditions match the defaults. The preparation routine fills the shared _pre* fields that the
' later passes read, so it must run before them. CalculationFinal_Ux5vrf rebuilds low- and
' high-pressure state from the actual outside wet-bulb, caps capacity at _preCapacityRatioQi, and
' turns compressor and fan input into ratios against the baseline input.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Fields"

#End Region

#Region "ProtectedMethod"

    ''' <summary>
    ''' Reads _resultBase1, _resultBase2 and the _pre*, _forCalcCapacityRatio fields, so those must
    ''' already hold values from earlier passes; all results are written into _result.
    ''' </summary>
    Private Sub CalculationFinal_Ux5vrf()
        With _result
            ' Air rate capacity and the summed wind quantity give the outside mass flow; when
            ' AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it had.
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            ' Reset before summing, so the total covers exactly the units in OutdoorUnitResults.
            .OutsideVolumeWindQuantity = 0

            For Each outdoor As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoor.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoor.OutdoorUnit.HeatFanRPM _
                                                                          , outdoor.OutdoorUnit.HeatFanCount _
                                                                          , outdoor.OutdoorUnit.HorsePower _
                                                                          , _parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoor.VolumeWindQuantity
            Next

            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            'ΔE delta E
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            'ΣΔE
            Dim tmpV As Decimal = 0
            Dim tmpI As Decimal = 0
            ' tmpV repeats the wind sum and tmpI the air rate, so after division tmpV equals this
            ' run's mass flow; SigmaDeltaE scales ΔE by baseline mass over current mass, e.g. 10 /
            ' 8 gives 1.25 × DeltaE_Revision. When tmpI is zero, SigmaDeltaE is not updated.
            tmpI = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each ou As PACResultOutdoorUnit In .OutdoorUnitResults
                tmpV += Formula_CapacityWindQuantity(ou.OutdoorUnit.HeatFanRPM _
                                                     , ou.OutdoorUnit.HeatFanCount _
                                                     , ou.OutdoorUnit.HorsePower _
                                                     , _parent.CalculationMode)
            Next
            If tmpI <> 0 Then
                tmpV = tmpV / tmpI
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / tmpV
            Else
                tmpV = 0
            End If

            'Ter (再計算式他)
            Dim dTer As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)

            ' When dTer is zero, both enthalpy fields keep their previous values, and the
            ' temperature below is derived from them.
            If dTer <> 0 Then
                .LowPressureSaturationEnthalpy = dTer - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            'new variation
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' The ratio is kept so that DeltaTe can be rebuilt from a new DeltaTc further down; it
            ' stays unchanged when DeltaTe is zero.
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            'Per
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' Both pressures are offset by 0.1 before dividing; the guard only prevents a zero
            ' divisor.
            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            ' This refrigerant capacity comes from the pressure before the low-temperature
            ' override below.
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' Below 6 on the outside wet-bulb, the low pressure is replaced by LPcalc_miniVRF; in
            ' either case the saturation temperature and enthalpy are then derived again from the
            ' pressure.
            If _parent.OutsideTemperature.HeatWB < 6 Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            Dim tmpCapaCALC As Decimal = 0

            ' Capacity is recomputed only when this run's saved low-pressure enthalpy is below
            ' base 2's; otherwise the full _preCapacityRatioQi is used.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                tmpCapaCALC = Capa_calc_miniVRF(dTer, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                tmpCapaCALC = _preCapacityRatioQi
            End If

            ' Caps the rated-Hz capacity at _preCapacityRatioQi, e.g. a computed 1.05 with Qi 1
            ' becomes 1.
            If tmpCapaCALC > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = tmpCapaCALC
            End If

            'Nap
            _toRatedCapacitySurplusEnergy = 0
            ' With _forCalcCapacityRatio zero the surplus factor stays zero, so the max-Hz
            ' capacity below becomes zero.
            If _forCalcCapacityRatio <> 0 Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
            End If

            ' MaxHz is the smaller of RatedHz × surplus and Qi, then scaled by
            ' _forCalcCapacityRatio; e.g. RatedHz 0.9, surplus 1.2, Qi 1 gives 1, then × 1.075
            ' gives 1.075.
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If

            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio


            'Tse?
            If _preCapacityRatioQi <> 0 Then
                ' Indoor dry-bulb plus DeltaTc scaled by MaxHz/Qi, e.g. DeltaTc 20, ratio 0.5,
                ' indoor 20 gives 30; with Qi zero the previous temperature is kept.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _parent.InsideTemperature.HeatDB
            End If
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            'new variation
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' Only when max-Hz capacity exceeds rated-Hz capacity does DeltaTe follow the saved
            ' ratio (DeltaTc 24, ratio 2 gives 12); otherwise the next line just reproduces the
            ' current saturation temperature.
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

            ' Compressor input is rated capacity × capacity ratio divided by COP+1; it is left
            ' unchanged when the divisor is zero.
            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If

            .FanInput = 0

            ' Fan input is stored on each unit result and also summed into the total.
            For Each ou As PACResultOutdoorUnit In .OutdoorUnitResults
                ou.FanInput = Formula_FanInput(ou.OutdoorUnit.HeatFanRPM, ou.OutdoorUnit.HeatFanCount _
                                               , ou.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += ou.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput

            ' Input ratio is relative to the standard-condition baseline input; it keeps its prior
            ' value when the baseline is zero.
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' A local copy of _preCompInput is passed, so the field itself cannot be changed
            ' through this argument.
            Dim tmpPrevCompInput As Decimal = _preCompInput
            ' Above the PiRatioH limit, the capacity and compression ratio are handed to
            ' CAPA_R_calc; otherwise capacity is simply the max-Hz value.
            If .InputRatio > _parent.PiRatioH Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy _
                            , tmpPrevCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            ' Floors the compression ratio before COP is recomputed, e.g. 1.8 becomes 2.1.
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If

            ' Inputs are recomputed with CapacityRatio, which may differ from the max-Hz value
            ' used above.
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If .CompCOP + 1 <> 0 Then
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If

            .OutsideInput = .CompInput + .FanInput

            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' The divisor equals OutsideInput when the baseline is non-zero, so COP is delivered
            ' capacity over actual outside input.
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Drives the whole calculation and sets _inputRatio, _capacityRatio and _COP; every path
    ''' returns True.
    ''' </summary>
    Private Function Calculation_Uxpr5vrf() As Boolean
        ' Overwrites the shared outside wet-bulb on _parent, so the default comparisons below and
        ' all later passes see the adjusted value.
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Uxpr5vrf(_parent.OutsideTemperature.HeatWB)
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        ' Clamps at 130 and compresses the range above 100, e.g. 130 → 107.5 → 1.075, 120 → 105 →
        ' 1.05, 80 → 0.8; the mapping is continuous at 100.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        _forCalcCapacityRatio /= 100

        ' Each pass gets separate result objects per unit, so the wind and fan values of one pass
        ' never overwrite another's.
        For Each ou As PACOutdoorUnit In _parent.OutdoorUnits
            Dim tmpResult As New PACResultOutdoorUnit
            tmpResult.OutdoorUnit = ou
            _resultBase1.OutdoorUnitResults.Add(tmpResult)
            tmpResult = New PACResultOutdoorUnit
            tmpResult.OutdoorUnit = ou
            _resultBase2.OutdoorUnitResults.Add(tmpResult)
            tmpResult = New PACResultOutdoorUnit
            tmpResult.OutdoorUnit = ou
            _result.OutdoorUnitResults.Add(tmpResult)
        Next

        ' The baseline must come first because every later pass divides by or copies from
        ' _resultBase1.
        CalculationST_Uxpr5vrf()
        ' Tests the raw capacity ratio, not the clamped one; at exactly 100 and default
        ' temperatures the baseline COP is returned with both ratios set to 1.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '加熱能力比(Qi)/加熱能力比(Qi' *) = 100%  外気温度（湿球) = 標準値 室内温度（乾球）= 最大値｝の場合
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Return True
        End If

        ' Base-2 preparation sets the _pre* fields that the low-temperature pass relies on, so the
        ' order of these two calls matters.
        CalculationPreparation_Uxpr5vrf_Base2()
        CalculationOutsideTemperature6_Uxpr5vrf() '(11)外気温が規定以下
        ' Default temperatures with a capacity ratio other than 100 return the base-2 results
        ' without a final pass.
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '外気温度（湿球)＝標準値　室内温度（乾球）＝最大値｝の場合
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Return True
        End If

        ' Only reached when a temperature differs from its default.
        CalculationPreparation_Uxpr5vrf_Final()
        CalculationFinal_Uxpr5vrf()
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        Return True
    End Function

    ''' <summary>
    ''' Baseline pass at default temperatures and rated pressures with a capacity ratio of 1; its
    ''' outside input and fan input feed every later ratio.
    ''' </summary>
    Private Sub CalculationST_Uxpr5vrf()
        With _resultBase1
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0

            For Each outdoor As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoor.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoor.OutdoorUnit.HeatFanRPM _
                                                                          , outdoor.OutdoorUnit.HeatFanCount _
                                                                          , outdoor.OutdoorUnit.HorsePower _
                                                                          , _parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoor.VolumeWindQuantity
            Next

            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            Dim tmpTe As Decimal
            Dim tmpHe As Decimal
            tmpHe = 0

            tmpTe = .LowPressureSaturationTemperature
            ' Cubic fit of saturation enthalpy against saturation temperature, with the same
            ' coefficients used elsewhere here.
            tmpHe = 0.000295465097800582 * (tmpTe ^ 3) + 0.02372061 * (tmpTe ^ 2) + 1.733412246 * tmpTe + 9.41350948
            .LowPressureSaturationEnthalpy = tmpHe
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            ' The cubic-then-inverse conversion is run a second time to refine the saturation
            ' temperature.
            tmpTe = .LowPressureSaturationTemperature
            tmpHe = 0.000295465097800582 * (tmpTe ^ 3) + 0.02372061 * (tmpTe ^ 2) + 1.733412246 * tmpTe + 9.41350948
            .LowPressureSaturationEnthalpy = tmpHe
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' This first ratio uses the rated high pressure; it is recomputed below with the
            ' pressure derived from DeltaTc.
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            ' Capacity ratio is fixed at 1 for the standard condition, so compressor input is
            ' rated capacity over COP+1.
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)
            .FanInput = 0

            For Each ou As PACResultOutdoorUnit In .OutdoorUnitResults
                ou.FanInput = Formula_FanInput(ou.OutdoorUnit.HeatFanRPM, ou.OutdoorUnit.HeatFanCount _
                                               , ou.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += ou.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
        End With
    End Sub

    ''' <summary>
    ''' Sets the _pre* fields for Qi = 1, scaled by _forCalcCapacityRatio, from the baseline result.
    ''' </summary>
    Private Sub CalculationPreparation_Uxpr5vrf_Base2()
        '②-62：加熱能力比(Qi)にて、能力を求める．
        _preCapacityRatioQi = 1
        ' At Qi = 1 the high-pressure saturation temperature below equals the baseline value.
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        '②-145：高圧飽和温度を求める．
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB

        '②-146：高圧を求める．
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '②-147：低圧(上表)を求める．
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        '②-148：低圧飽和温度を求める．
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        '②-149：低圧飽和エンタルピーを求める．
        Dim tmpT As Decimal = 0
        Dim tmpH As Decimal = 0
        ' The enthalpy then becomes h1 − (h1 − y)·α; e.g. h1 30, y 20, α 1.05 gives d 10.5 and y
        ' 19.5.
        tmpT = _preLowPressureSaturationTemperature
        tmpH = 0.000295465 * (tmpT ^ 3) + 0.02372061 * (tmpT ^ 2) + 1.733412246 * tmpT + 9.41350948
        _preLowPressureSaturationEnthalpy = tmpH

        '②-150：ΔEを求める．
        ' d = （h1-y）* α 
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        ' y = h1 - d 
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE

        '②-152：低圧飽和温度を求める．
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        '②-153：補正後低圧飽和エンタルピーyを求める．
        tmpT = _preLowPressureSaturationTemperature
        ' Re-evaluating the cubic at the inverted temperature gives the corrected enthalpy that
        ' later passes read as _preLowPressureSaturationEnthalpy.
        tmpH = 0.000295465097800582 * (tmpT ^ 3) + 0.02372061 * (tmpT ^ 2) + 1.733412246 * tmpT + 9.41350948
        _preLowPressureSaturationEnthalpy = tmpH

        '②-156：入力を求める．
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH

        '②-157：入力(上表)を求める．
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

#End Region


End Class
