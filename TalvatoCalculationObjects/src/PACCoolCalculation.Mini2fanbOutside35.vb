' Computes the second cooling result set in `_resultBase2` for one operating point, starting from
' the `_pre*` fields, the base result `_resultBase1` and the `_parent` settings. Control runs in a
' single pass. It sums outdoor airflow, then takes condensing and evaporating temperature
' differences and makes a first pressure and compressor-input estimate. After that it applies a
' chain of flowchart corrections to the saturation temperatures and pressures, derives a capacity
' ratio with optional caps and outside-temperature derating, and finally recomputes fan speed,
' inputs, input ratio and COP. The `_pre*` fields and `_resultBase1` must be filled before the
' call, and `_beforeRevisionCapacityRatio` is written here as shared state.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase


    ''' <summary>
    ''' Nothing is returned; every result goes into `_resultBase2`. calcSubBeforCapaRatio and
    ''' calcSubInputRaito act as upper caps in the branches where the indoor/outdoor capacity
    ''' percentage exceeds 100, and comparing calcSubBeforCapaRatio with calcSubCapaRatio decides
    ''' whether derating runs when indoor wet bulb is not 19.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_Mini2fanb(ByVal calcSubBeforCapaRatio As Decimal, ByVal calcSubCapaRatio As Decimal, ByVal calcSubInputRaito As Decimal)
        ' Evaluated at the default outside dry bulb rather than the actual one; the same value
        ' converts volume flow to mass flow here and mass back to volume at 247.
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity( _
         _defaultOutsideTemperature.CoolDB)


        '外気風量：室外機外気風量和Qo 	m3/min
        _resultBase2.OutsideVolumeWindQuantity = 0
        ' The sum was reset just above because the loop accumulates with +=; each unit's volume
        ' comes from its rated cooling fan RPM and fan count.
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.VolumeWindQuantity = Formula_VolumeWindQuantity( _
             outdoorUnitResult.OutdoorUnit.CoolFanRPM, _
             outdoorUnitResult.OutdoorUnit.CoolFanCount, _
             outdoorUnitResult.OutdoorUnit.HorsePower, _
             _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
        Next

        '質量風量
        If _resultBase2.AirRatioCapacity <> 0 Then
            ' When AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value the result
            ' already held.
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If


        '凝縮⊿温度   凝縮飽和温度 - 外気乾球温度
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' Kept so that 133 can restore the first condensing difference when the F2WAY step leaves
        ' the high saturation temperature unchanged.
        Dim saveDeltaTc As Decimal = _resultBase2.DeltaTc

        '蒸発⊿温度
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature


        ' The DeltaTc/DeltaTe ratio is reused at 118, 137 and 190 to rescale DeltaTe whenever
        ' DeltaTc changes, e.g. 12/8 = 1.5, so a new DeltaTc of 15 gives DeltaTe 10.
        If _resultBase2.DeltaTe <> 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' Since DeltaTc was taken from _preHighPressureSaturationTemperature, this equals that pre
        ' value; the snapshot on 41 is passed later as the pre-flowchart reference.
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        Dim beforeFlowChartHighPressureSaturationTemperature As Decimal = _resultBase2.HighPressureSaturationTemperature

        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        '高圧側圧縮比
        If _preLowPressure + 0.1D <> 0 Then
            ' Both pressures are offset by 0.1 before dividing, e.g. (2.9 + 0.1) / (0.9 + 0.1) =
            ' 3.0.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        _resultBase2.CompCOP = Formula_CompCOP( _
         _resultBase2.CompressionRatio, _
         _parent.CalculationMode)

        If _resultBase2.CompCOP <> 0 Then
            ' First compressor-input estimate from _preCapacity; 94 compares it with _preCompInput
            ' to decide whether the compression ratio is corrected.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = 0
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' This first fan input uses each unit's rated cooling RPM; 275 repeats it with the
            ' recomputed RPM.
            outdoorUnitResult.FanInput = Formula_FanInput( _
             outdoorUnitResult.OutdoorUnit.CoolFanRPM, _
             outdoorUnitResult.OutdoorUnit.CoolFanCount, _
             outdoorUnitResult.OutdoorUnit.HorsePower, _
             _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        If _resultBase1.OutsideInput <> 0 Then
            ' Input ratio is relative to the base result and stays unchanged when the base outside
            ' input is zero.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            ' Floors high pressure at _preHighPressure_Ratio2point1; SaveHighPressure records the
            ' floored value for the test at 243.
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If

        _resultBase2.SaveHighPressure = _resultBase2.HighPressure


        '高圧側圧縮比
        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            ' Only when indoor wet bulb differs from its default is the saturation temperature
            ' rederived from the possibly floored pressure; otherwise the value from 40 stands.
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If

        ' Snapshot used at 113 and 130 to detect whether a flowchart step moved the high
        ' saturation temperature.
        Dim beforeHighPressureSaturationTemperature As Decimal = _resultBase2.HighPressureSaturationTemperature

        ' `And` evaluates both sides; the correction runs only when both differences are nonzero.
        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
            Dim compRatio As Decimal = _resultBase2.CompressionRatio
            If _resultBase2.CompInput > _preCompInput Then
                ' Replaces the ratio only when the first compressor input exceeds _preCompInput;
                ' the capacity argument is rated capacity scaled by _forCalcCapacityRatio.
                _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent( _
                 _defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                 _resultBase2.DeltaTc, _resultBase2.DeltaTe, _
                 _resultBase1.DeltaTe, beforeFlowChartHighPressureSaturationTemperature, _
                 _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If

            ' A changed ratio feeds back into the high saturation temperature through the
            ' flowchart.
            If compRatio <> _resultBase2.CompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = _
                 Flowchart_HighPressureSaturationTemperature( _
                 _defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                 _resultBase2.DeltaTc, _resultBase2.DeltaTe, _
                 _resultBase2.HighPressureSaturationTemperature, _
                 _preLowPressureSaturationTemperature, _
                 _resultBase2.CompressionRatio)
            End If
        End If

        If _resultBase2.HighPressureSaturationTemperature <> beforeHighPressureSaturationTemperature Then
            ' DeltaTc follows the saturation temperature only when it moved; DeltaTe is then
            ' rescaled with the kept ratio.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' High pressure before the F2WAY steps; it feeds both F2WAY functions and is the threshold
        ' value tested against MaxPressure at 162 and 173.
        Dim saveHighPressureTest As Decimal = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' F2WAY correction of the high saturation temperature based on the saved pressure.
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(saveHighPressureTest, _resultBase2.HighPressureSaturationTemperature)

        If _resultBase2.HighPressureSaturationTemperature <> beforeHighPressureSaturationTemperature Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            ' Restores the original DeltaTc from 30, discarding any value set at 114.
            _resultBase2.DeltaTc = saveDeltaTc
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' The low-side F2WAY step takes the saved pressure, the current and pre-flowchart high
        ' saturation temperatures, and the current low one; pressure and ratio are refreshed after
        ' it.
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY( _
         saveHighPressureTest, _
         _resultBase2.HighPressureSaturationTemperature, _
         _resultBase2.LowPressureSaturationTemperature, _
         beforeFlowChartHighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)


        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' DeltaTe and the ratio are rederived from the final low saturation temperature; a zero
        ' DeltaTe sets the ratio to 0, so 192 then yields DeltaTe 0.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        If _resultBase2.DeltaTe = 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = 0
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        If saveHighPressureTest >= _parent.MaxPressure Then   '常に出るはず
            ' At or above MaxPressure the compression ratio is recomputed from the current
            ' temperatures; the temperature itself is corrected only when strictly above (173), so
            ' equality changes the ratio alone.
            _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent( _
             _defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
             _resultBase2.DeltaTc, _resultBase2.DeltaTe, _
             _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _
             _resultBase2.LowPressureSaturationTemperature, _
             _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)

        End If


        If saveHighPressureTest > _parent.MaxPressure Then
            Dim beforeHighTem As Decimal = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = _
             Flowchart_HighPressureSaturationTemperature( _
             _defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
             _resultBase2.DeltaTc, _resultBase2.DeltaTe, _
             _resultBase2.HighPressureSaturationTemperature, _
             _resultBase2.LowPressureSaturationTemperature, _
             _resultBase2.CompressionRatio)

            If _resultBase2.HighPressureSaturationTemperature <> beforeHighTem Then
                ' DeltaTc moves only if the flowchart changed the temperature.
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If

        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = 0
        End If

        ' Capacity ratio is DeltaTe over base DeltaTe, scaled by _forCalcCapacityRatio unless the
        ' factor exceeds 1 with indoor wet bulb below default, e.g. 9 / 10 * 0.8 = 0.72. Under the
        ' first branch a zero product leaves the ratio unchanged.
        If _forCalcCapacityRatio <= 1 Then
            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            End If
        ElseIf _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
        Else
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
        End If

        ' The unrevised ratio is used for the revision test at 222 and in COP at 305, so COP
        ' ignores later caps and derating.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

        Dim calcSubTest110CapaRatioSub As Decimal
        ' Scales by the indoor/outdoor capacity percentage, e.g. 0.9 * 120 / 100 = 1.08.
        calcSubTest110CapaRatioSub = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100

        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso _
           calcSubBeforCapaRatio > 0 Then
            ' Takes the smaller of the scaled ratio and calcSubBeforCapaRatio.
            If calcSubTest110CapaRatioSub >= calcSubBeforCapaRatio Then
                _resultBase2.CapacityRatio = calcSubBeforCapaRatio
            Else
                _resultBase2.CapacityRatio = calcSubTest110CapaRatioSub
            End If

        End If

        Dim isRevision As Boolean = False
        ' At wet bulb 19, revision means the cap at 212 lowered the ratio; otherwise the two
        ' parameters decide.
        If _parent.InsideTemperature.CoolWB = 19 Then
            isRevision = _resultBase2.CapacityRatio < _beforeRevisionCapacityRatio
        Else
            isRevision = calcSubBeforCapaRatio > calcSubCapaRatio
        End If

        If isRevision Then
            Dim saveCapaRatio35 As Decimal = _resultBase2.CapacityRatio
            ' Derating uses the actual outside dry bulb and is continuous across bands: 38 gives 1
            ' - 0.6 * 0.15 = 0.91, 40 gives 0.85, and 43 gives 0.85 * 0.87; at 35 or below the
            ' ratio is unchanged.
            If _parent.OutsideTemperature.CoolDB > 43 Then
                saveCapaRatio35 = _resultBase2.CapacityRatio * 0.85D * 0.87D * (1 - (((_parent.OutsideTemperature.CoolDB - 43) / 3) * 0.05D))
            ElseIf _parent.OutsideTemperature.CoolDB > 40 Then
                saveCapaRatio35 = _resultBase2.CapacityRatio * 0.85D * (1 - (((_parent.OutsideTemperature.CoolDB - 40) / 3) * 0.13D))
            ElseIf _parent.OutsideTemperature.CoolDB > 35 Then
                saveCapaRatio35 = _resultBase2.CapacityRatio * (1 - (((_parent.OutsideTemperature.CoolDB - 35) / 5) * 0.15D))
            End If
            _resultBase2.CapacityRatio = saveCapaRatio35
        End If

        '       ⊿T = 高圧側飽和温度 - 外気乾球温度
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        ' Kept so each unit's wind quantity at 252 scales by the new-to-old mass-flow ratio.
        Dim beforeChangeOutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity
        ' After the floor at 74, SaveHighPressure is at least _preHighPressure_Ratio2point1, so
        ' this holds only when it equals the floor.
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If

        _resultBase2.OutsideVolumeWindQuantity = _
        _resultBase2.OutsideMassQuantity * _
        _resultBase2.AirRatioCapacity

        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.WindQuantity = _
            outdoorUnitResult.VolumeWindQuantity * _
            _resultBase2.OutsideMassQuantity / _
            beforeChangeOutsideMassQuantity
            ' Fan RPM is back-computed from the scaled wind quantity.
            outdoorUnitResult.FanRPM = _
            Formula_FanRPM( _
            outdoorUnitResult.WindQuantity, _
            outdoorUnitResult.OutdoorUnit.CoolFanCount, _
            outdoorUnitResult.OutdoorUnit.HorsePower, _
            _parent.CalculationMode)
        Next


        ' COP now uses the final compression ratio, and compressor input comes from rated capacity
        ' times the final capacity ratio instead of _preCapacity.
        _resultBase2.CompCOP = Formula_CompCOP( _
         _resultBase2.CompressionRatio, _
         _parent.CalculationMode)

        If _resultBase2.CompCOP <> 0 Then
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = 0
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.FanInput = Formula_FanInput( _
             outdoorUnitResult.FanRPM, _
             outdoorUnitResult.OutdoorUnit.CoolFanCount, _
             outdoorUnitResult.OutdoorUnit.HorsePower, _
             _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' This test uses the literal 19 rather than the default wet bulb. If the scaled capacity
        ' ratio reached calcSubBeforCapaRatio, the input ratio becomes calcSubInputRaito;
        ' otherwise it is the smaller of the two, e.g. 1.1 and 1.0 give 1.0.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
            Dim InputRatioSub As Decimal
            InputRatioSub = _resultBase2.InputRatio
            If calcSubTest110CapaRatioSub >= calcSubBeforCapaRatio Then
                InputRatioSub = calcSubInputRaito
            End If

            If InputRatioSub <= calcSubInputRaito Then
                _resultBase2.InputRatio = InputRatioSub
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If

        End If

        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0 Then
            ' COP is rated capacity times the unrevised ratio over base outside input times the
            ' input ratio, e.g. 10 * 0.9 / (3 * 1.0) = 3.0; it stays unchanged when the
            ' denominator is zero.
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If
    End Sub


End Class
