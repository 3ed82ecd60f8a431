' Computes the second cooling result set, _resultBase2, for the outside-temperature case. It
' starts from the condensing and evaporating values already held in the _pre* fields and refines
' them through a clamp, correction flowcharts and max-pressure handling. It then derives the
' capacity ratio, derates it for hot outside air, rescales the fan airflow and ends with
' compressor and fan input, input ratio and COP. _resultBase1 serves as the baseline for every
' ratio, so it and the _pre* fields must be filled before this runs. It also writes
' _beforeRevisionCapacityRatio, the capacity ratio before user and temperature adjustments, which
' the final COP uses.
Option Strict Off
Option Explicit On


Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    '保存用

    Private Sub CalculationOutsideTemperature35_G1fanb(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' beforeOutsideMass actually keeps the first DeltaTc so it can be restored on the second
        ' pass when the condensing temperature is unchanged; the other locals are snapshots used
        ' to detect whether later steps changed a value.
        Dim beforeOutsideMass As Decimal
        Dim beforeHighPressureSaturationTemperature As Decimal
        Dim checkHighPressureSaturationTemperature As Decimal
        Dim beforeHighPressure As Decimal

        ' Air density and the condensing temperature difference use the default outside dry bulb,
        ' not the parent's actual outside temperature; the actual temperature only enters the
        ' derating near the end.
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase2.OutsideVolumeWindQuantity = 0

        ' Total outdoor airflow is the sum of each unit's fan airflow at its cooling fan RPM,
        ' count and horsepower.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            result.VolumeWindQuantity = Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += result.VolumeWindQuantity
        Next

        ' If AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it already had.
        If _resultBase2.AirRatioCapacity <> 0 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' Captured before any correction so the second pass can fall back to this DeltaTc.
        beforeOutsideMass = _resultBase2.DeltaTc
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        ' DeltaTcDivideDeltaTe is kept fixed as the proportion used later to rescale DeltaTe
        ' whenever DeltaTc changes; it stays unset when DeltaTe is zero.
        If _resultBase2.DeltaTe <> 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        beforeHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' Both pressures get 0.1 added before dividing; e.g. high 2.9 and low 0.9 give 3.0 / 1.0 =
        ' 3.0.
        If (_preLowPressure + 0.1D) <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            ' First-pass compressor input is based on _preCapacity; it is compared against
            ' _preCompInput further down.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = 0
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            result.FanInput = Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += result.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        ' This input ratio comes from the unclamped high pressure, because the clamp below comes
        ' after it.
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' High pressure is raised to at least _preHighPressure_Ratio2point1; the clamped value is
        ' kept in SaveHighPressure and tested again when the airflow is rescaled.
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If

        _resultBase2.SaveHighPressure = _resultBase2.HighPressure
        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> 0 Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        ' The saturation temperature is re-derived from the clamped pressure only when the indoor
        ' wet bulb differs from the default, so under default conditions the clamp does not move
        ' the temperature.
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If
        '              2019/03/11 室外機の種類が違う場合、仮に冷却の方でしか呼ばれていないため、
        '                         条件判定に使用する値を58°⇒46°に変更。

        '冷房定格の凝縮温度
        Dim outSideTempCoolHighPressureSaturationTemp = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
        ' Snapshot used to tell whether the correction below, or the F2WAY flowchart, changed the
        ' condensing temperature.
        checkHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

        '冷房定格の圧縮機COP
        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
            ' Despite its name, saveCompCOP holds the compression ratio so a change made by the
            ' correction can be detected.
            Dim saveCompCOP As Decimal = _resultBase2.CompressionRatio
            ' The compression ratio is corrected only when this pass's compressor input exceeds
            ' _preCompInput; otherwise the ratio and the temperature stay as they are.
            If (_resultBase2.CompInput > _preCompInput) Then
                _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _
                                                                            _parent.InsideTemperature.CoolWB, _
                                                                            _resultBase2.DeltaTc, _
                                                                            _resultBase2.DeltaTe, _
                                                                            _resultBase1.DeltaTe, _
                                                                            beforeHighPressureSaturationTemperature, _
                                                                            _preLowPressureSaturationTemperature, _
                                                                            _preCompInput, _
                                                                            _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio) 'CHANGE 2013/12/06 Decimal型への暗黙の型変換を修正
            End If
            ' The condensing temperature is re-solved only if the correction actually changed the
            ' ratio.
            If (saveCompCOP <> _resultBase2.CompressionRatio) Then
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If

        ' When the condensing temperature moved, DeltaTc follows it and DeltaTe is rescaled so
        ' their ratio from the first pass is kept.
        If _resultBase2.HighPressureSaturationTemperature <> checkHighPressureSaturationTemperature Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' beforeHighPressure is the pressure before the F2WAY adjustments; both the low-side
        ' flowchart and the max-pressure tests below use it rather than the adjusted value.
        beforeHighPressure = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(beforeHighPressure, _resultBase2.HighPressureSaturationTemperature)
        ' This is a second pass of the same rescaling, now after the F2WAY high-side adjustment;
        ' if the temperature ended up back at the snapshot, the original DeltaTc is restored.
        If _resultBase2.HighPressureSaturationTemperature <> checkHighPressureSaturationTemperature Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = beforeOutsideMass
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' The low-side flowchart takes the pre-F2WAY pressure and the first condensing
        ' temperature; DeltaTe and the DeltaTc/DeltaTe ratio are then recomputed from its result
        ' rather than rescaled.
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(beforeHighPressure, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, beforeHighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature

        If _resultBase2.DeltaTe = 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = 0
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' At exactly MaxPressure only the compression ratio is recomputed; the condensing
        ' temperature is re-solved only when the pressure is strictly above MaxPressure.
        If beforeHighPressure >= _parent.MaxPressure Then
            _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _
                                                                _parent.InsideTemperature.CoolWB, _
                                                                _resultBase2.DeltaTc, _
                                                                _resultBase2.DeltaTe, _
                                                                _resultBase1.DeltaTe, _
                                                                 _resultBase2.HighPressureSaturationTemperature, _
                                                                _resultBase2.LowPressureSaturationTemperature, _
                                                                _preCompInput, _
                                                                _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio) 'CHANGE 2013/12/06 Decimal型への暗黙の型変換を修正
        End If

        If beforeHighPressure > _parent.MaxPressure Then
            Dim beforeHighPressureSaturationTemperature2 = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)

            If _resultBase2.HighPressureSaturationTemperature <> beforeHighPressureSaturationTemperature2 Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If

        ' DeltaTe is rebuilt from the possibly new DeltaTc, and is zero when the ratio is zero.
        If (_resultBase2.DeltaTcDivideDeltaTe <> 0) Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = 0
        End If

        ' For a capacity factor of 1 or less, the ratio is DeltaTe over the baseline DeltaTe times
        ' the factor; e.g. 8 / 10 * 1 = 0.8. Above 1, the factor applies only when indoor wet bulb
        ' is at or above the default.
        If (_forCalcCapacityRatio <= 1) Then ' 500A機種対応
            If (_resultBase1.DeltaTe * _forCalcCapacityRatio <> 0) Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            End If
        Else
            If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            Else
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe)
            End If
        End If

        '改訂前のカレントの傾向を保持しておく
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio
        '現状の傾向にユーザー入力を加味する。(初期100なので入力されていない場合は、従来と同じ)
        Dim beforeRevisionCapacityRatioForOutDoorCapaRatio As Decimal
        ' Applies the user indoor/outdoor capacity percentage; e.g. 0.9 * 120 / 100 = 1.08, and at
        ' the initial 100 the value is unchanged.
        beforeRevisionCapacityRatioForOutDoorCapaRatio = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100

        '機械○必機器A1/A2の能力比は1以上  2012/10/16
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB) Then
            If (calcSubCapaRaito > 0) Then
                If (beforeRevisionCapacityRatioForOutDoorCapaRatio >= calcSubCapaRaito) Then
                    '能力比
                    _resultBase2.CapacityRatio = calcSubCapaRaito
                Else
                    '室内外が共に1の時の能力比に変換したもの
                    _resultBase2.CapacityRatio = beforeRevisionCapacityRatioForOutDoorCapaRatio
                End If
            End If
        End If

        '外気温度が46度（定格外気温度を超える）と能力比が１で定格能力比に対して err_parameter_outside_temp(6603) 但し書き
        Dim RevisionCapacityRatioForOutDoorCoolDB As Decimal
        Dim RevisionCapacityRatioForOutDoorCoolDB2 As Decimal
        ' The two bands meet at 46: the upper band starts at a factor of 0.96, which is where the
        ' lower band ends. At 52 the factor is 0.96 * (1 - 0.3958) = 0.580032; at 43 it is 1 - 3 /
        ' 6 * 0.04 = 0.98.
        If (_parent.OutsideTemperature.CoolDB > 46) Then
            RevisionCapacityRatioForOutDoorCoolDB = CType((_resultBase2.CapacityRatio * 0.96 * (1 - ((_parent.OutsideTemperature.CoolDB - 46) / 6 * 0.3958D))), System.Decimal)
            _resultBase2.CapacityRatio = RevisionCapacityRatioForOutDoorCoolDB
        ElseIf (_parent.OutsideTemperature.CoolDB > 40) Then
            RevisionCapacityRatioForOutDoorCoolDB2 = _resultBase2.CapacityRatio * (1 - ((_parent.OutsideTemperature.CoolDB - 40) / 6 * 0.04D))
            _resultBase2.CapacityRatio = RevisionCapacityRatioForOutDoorCoolDB2
        End If

        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Dim beforeMass As Decimal = _resultBase2.OutsideMassQuantity

        ' The mass quantity is touched only when the saved high pressure sits at or below the
        ' clamp value.
        If (_resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1) Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If

        ' Volume airflow is rebuilt from mass times air density, and each unit's airflow is scaled
        ' by the new-to-old mass ratio before its fan RPM is derived.
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            result.WindQuantity = result.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / beforeMass
            'UPDATE 2014/2/6 回転数計算時の風量×数量→風量のみに変更
            result.FanRPM = Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> 0 Then
            ' Final compressor input uses rated capacity times the adjusted and derated capacity
            ' ratio, not _preCapacity as in the first pass.
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = 0
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Fan input is now taken from the recomputed fan RPM rather than the unit's rated
            ' cooling RPM.
            result.FanInput = Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += result.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        '機械○必機器A1/A2の能力比は1以上  2012/10/16
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19) Then
            Dim saveInputRatio As Decimal = _resultBase2.InputRatio
            If (beforeRevisionCapacityRatioForOutDoorCapaRatio >= calcSubCapaRaito) Then
                saveInputRatio = calcSubInputRaito
            End If
            If (saveInputRatio <= calcSubInputRaito) Then
                _resultBase2.InputRatio = saveInputRatio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If

        ' COP takes its capacity from the ratio saved before the user and temperature adjustments,
        ' while its input reflects them; e.g. rated 10, ratio 0.8, baseline input 4 and input
        ' ratio 0.9 give 8 / 3.6 ≈ 2.22.
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0 Then
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If
    End Sub

End Class
