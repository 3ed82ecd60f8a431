' Computes the cooled-operation results for one outside-air condition into _resultBase2, starting
' from values already prepared by earlier steps (the _pre* fields, _resultBase1,
' _forCalcCapacityRatio and the _parent settings). The routine first sums outdoor-unit airflow and
' fan input at rated fan speed. It then derives condensing and evaporating temperature differences
' and runs a first pass of pressure, compression ratio, COP and compressor input. Next it refines
' the high and low saturation temperatures through the flowchart helpers, keeping the
' DeltaTc/DeltaTe ratio fixed. Finally it sets the capacity ratio relative to _resultBase1,
' applies limits and a high-temperature derating, and recomputes fan speed, inputs, input ratio
' and COP. _resultBase1 and the _pre* fields must be filled before this is called.
Option Strict On


Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "フィールド"

#End Region


#Region "Privateメソッド"

    ''' <summary>
    ''' 計算（外気(木)、外気(中)、外気(暑い)）
    ''' </summary>
    ''' <param name="calcSubCapaRaito">冷房能力比　計算過程</param>
    ''' <param name="calcSubInputRaito">冷房入力ｍｐ比　計算過程</param>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature35_Ux6vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
        ' Holds the saturation temperature from before the max-pressure flowchart call, so DeltaTc
        ' is recomputed only when that call changes it.
        Dim checkHighPressureSaturationTemperature As Decimal
        ' Snapshot of the high pressure after the first re-derivation; it is passed to both F2WAY
        ' flowcharts and compared with MaxPressure even after HighPressure is recomputed.
        Dim dhp As Decimal
        ' First-pass high-pressure saturation temperature, passed to the under-130 calculation and
        ' to the low-pressure F2WAY flowchart.
        Dim dtc1 As Decimal

        ' First-pass DeltaTc, restored when the F2WAY flowchart leaves the saturation temperature
        ' equal to dTk_o.
        Dim dTk As Decimal

        ' Air ratio taken at the default outside DB, not the actual one; it turns volume into mass
        ' here and mass back into volume later.
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' Reset needed because the loop below adds onto this field.
        _resultBase2.OutsideVolumeWindQuantity = 0

        '風量合計
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorUnitResult.OutdoorUnit.CoolFanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
        Next

        ' When the ratio is zero, OutsideMassQuantity keeps its previous value.
        If _resultBase2.AirRatioCapacity <> 0 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        ' Measured from the default outside DB, e.g. pre saturation 50 and default DB 35 give
        ' DeltaTc 15, so the saturation temperature below is back at 50.
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        dTk = _resultBase2.DeltaTc
        ' Uses the actual indoor WB, e.g. WB 19 and pre low saturation 5 give DeltaTe 14 and a
        ' ratio of 15/14.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        If _resultBase2.DeltaTe <> 0 Then
            ' This ratio stays fixed through the re-derivations below, so DeltaTe follows every
            ' change of DeltaTc.
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        dtc1 = _resultBase2.HighPressureSaturationTemperature
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' Both pressures are shifted by 0.1 before dividing; the check only avoids division by
        ' zero.
        If (_preLowPressure + 0.1D) <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        ' First-pass compressor input from _preCapacity; it is compared with _preCompInput below
        ' to pick the transient formula.
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        ' Fan input here uses each unit's rated cool fan rpm; the second pass uses the
        ' recalculated rpm instead.
        _resultBase2.FanInput = 0
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.CoolFanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' High pressure is floored at _preHighPressure_Ratio2point1; SaveHighPressure keeps the
        ' floored value for the mass-flow check later.
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure

        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        ' The saturation temperature is re-derived from the floored pressure only when indoor WB
        ' differs from its default.
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If

        Dim dTc As Decimal = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
        ' Reference value; later comparisons against it detect whether a flowchart changed the
        ' saturation temperature.
        Dim dTk_o As Decimal = _resultBase2.HighPressureSaturationTemperature

        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
            Dim CompressionRatio As Decimal = _resultBase2.CompressionRatio

            ''過渡的な高圧飽和温度計算式に切り替え
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, dtc1, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If

            ' The flowchart runs only if that replacement actually changed the ratio.
            If CompressionRatio <> _resultBase2.CompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If


        ' DeltaTe then follows through the fixed ratio, e.g. saturation 52 and default DB 35 give
        ' DeltaTc 17, DeltaTe 17×14/15 ≈ 15.87 and low saturation 19 − 15.87 = 3.13.
        If _resultBase2.HighPressureSaturationTemperature <> dTk_o Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        dhp = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(dhp, _resultBase2.HighPressureSaturationTemperature)
        ' If the F2WAY flowchart left the temperature at dTk_o, DeltaTc reverts to the first-pass
        ' dTk, discarding the earlier update.
        If _resultBase2.HighPressureSaturationTemperature <> dTk_o Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = dTk
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' The low-pressure flowchart may move the low saturation temperature, so low pressure and
        ' compression ratio are recomputed from it.
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(dhp, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, dtc1)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        '2006/1/12(木)
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        ' DeltaTe is now taken directly and the ratio is refreshed; a zero DeltaTe stores ratio 0,
        ' which later forces DeltaTe to 0.
        _resultBase2.DeltaTcDivideDeltaTe = If(_resultBase2.DeltaTe = 0, 0, _resultBase2.DeltaTc / _resultBase2.DeltaTe)

        ' At or above MaxPressure the compression ratio is recomputed; only strictly above it does
        ' the saturation temperature flowchart also run.
        If (dhp >= _parent.MaxPressure) Then
            _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If
        If dhp > _parent.MaxPressure Then
            checkHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            If _resultBase2.HighPressureSaturationTemperature <> checkHighPressureSaturationTemperature Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = 0
        End If

        ' Capacity ratio is the DeltaTe ratio to base 1, scaled by _forCalcCapacityRatio; above 1
        ' the scaling applies only when indoor WB is at or above its default.
        If _forCalcCapacityRatio <= 1 Then
            If (_resultBase1.DeltaTe * _forCalcCapacityRatio) <> 0 Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            End If
        Else
            If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            Else
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
            End If
        End If

        ' Keeps the ratio before limits and derating; the final COP uses this value, not the
        ' revised one.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio
        ' E.g. ratio 0.9 with a 120 percent indoor-plus-outdoor capacity ratio gives 1.08.
        Dim CalMaxCapacityRatio As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100 '最大冷房能力　室内ユニット＋室外ユニット補正後／当条件最大冷房能力

        ' Applies the smaller of CalMaxCapacityRatio and calcSubCapaRaito, e.g. 1.08 against 1.0
        ' gives 1.0.
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100) AndAlso (_parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB) AndAlso (calcSubCapaRaito > 0) Then
            If CalMaxCapacityRatio >= calcSubCapaRaito Then     '0以下で保持されている併用率から計算してわりつける数値を超えている
                _resultBase2.CapacityRatio = calcSubCapaRaito  '加重平均能力比はあらかじめ計算している数値をわりつける
            Else
                _resultBase2.CapacityRatio = CalMaxCapacityRatio  '加重平均能力比は併用率に基づいて頭打ちの数値をわりつける
            End If
        End If


        ' 2001/08/31 外気のDBが43℃以上の時は補正 --------------------------- START
        Dim adjustedCapacityRatio As Decimal
        If _parent.OutsideTemperature.CoolDB >= 43 Then
            '>>>>すぐ上のIf文内で計算している calcSubCapaRaito とは意味は全く異なる。
            adjustedCapacityRatio = CDec(_resultBase2.CapacityRatio * (1 - 0.006 * (_parent.OutsideTemperature.CoolDB - 43) ^ 2))
            _resultBase2.CapacityRatio = adjustedCapacityRatio
        End If

        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' Mass flow before adjustment, used as the divisor so each unit's airflow scales by new
        ' mass over old mass.
        Dim OutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity

        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity

        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.WindQuantity = outdoorUnitResult.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / OutsideMassQuantity
            ' Fan speed is derived back from the scaled airflow, and the fan input below uses this
            ' speed.
            outdoorUnitResult.FanRPM = Formula_FanRPM(outdoorUnitResult.WindQuantity, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            ' Compressor input now uses rated capacity times the limited and derated capacity
            ' ratio, instead of _preCapacity.
            _resultBase2.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = 0
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.FanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' 2001/08/31 外気のDBが43℃以上の時は補正 --------------------------- END

        ' 2001/09/11 条件温度と当条件温度が同一の時は処理を行わない ----- START
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100) AndAlso (_parent.InsideTemperature.CoolWB < 19) Then
            Dim cpc_inputratio As Decimal
            cpc_inputratio = _resultBase2.InputRatio
            If CalMaxCapacityRatio >= calcSubCapaRaito Then
                cpc_inputratio = calcSubInputRaito
            End If

            If cpc_inputratio <= calcSubInputRaito Then
                _resultBase2.InputRatio = cpc_inputratio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If
        ' 2001/09/11 条件温度と当条件温度が同一の時は処理を行わない -------- END

        If (_resultBase1.OutsideInput * _resultBase2.InputRatio) <> 0 Then
            ' COP uses the capacity ratio from before limits and derating over base-1 input times
            ' the input ratio; when that product is zero, COP keeps its previous value.
            _resultBase2.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If

    End Sub

#End Region


End Class
