' Computes cooling capacity ratio, input ratio and COP for a two-way unit by tracing the
' refrigerant cycle: outdoor airflow, saturation temperatures, pressures, compression ratio, then
' compressor and fan input. Calculation_Eu7capa2way resets five result containers with one
' outdoor-unit entry per unit. It then runs CalculationST_Eu7capa2way to fix a reference point at
' default temperatures with all ratios equal to 1, calls CalculationEu7capa2way in a fixed order,
' and returns early from whichever result suits the temperatures and capacity percentage.
' CalculationFinal_Mini2fanb writes into _result and reads _resultBase1, _resultBase2 and the
' _pre* working fields, so those must hold values before it runs. Each compression-ratio division
' adds 0.1 to both pressures.
Option Strict On

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase
#Region "フィールド"

#Region "計算式用のプロパティを定義(標準性能)"

#End Region

#End Region

#Region "計算処理(標準性能：エコキュート2way)"
    ''' <summary>最終値を計算する(補正後の能力比・入力比・COP)</summary>
    Private Sub CalculationFinal_Mini2fanb(calcSubBeforCapaRatio As Decimal, calcSubCapaRatio As Decimal, calcSubInputRaito As Decimal)
        With _result
            ' The actual outdoor dry bulb is used here, whereas the reference pass uses the
            ' default one; the mass flow derived from it is later compared with _resultBase1's.
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            .OutsideVolumeWindQuantity = 0
            ' Each unit's volume flow is stored on its own result entry as well as summed, because
            ' the per-unit values are reused near the end to split the corrected total airflow
            ' back across units.
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                r.VolumeWindQuantity = Formula_VolumeWindQuantity(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += r.VolumeWindQuantity
            Next
            ' When the factor is zero the division is skipped and OutsideMassQuantity keeps
            ' whatever value _result already held.
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' ΔTc is the pre-pass condensing rise over the default outdoor temperature divided by
            ' the mass-flow ratio to the reference, e.g. a rise of 15 with 1.5 times the reference
            ' flow gives 10. And evaluates both sides; if either flow is zero ΔTc keeps its prior
            ' value.
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If
            ' The ΔTc/ΔTe ratio stored next stays fixed through the later corrections and is used
            ' to rescale ΔTe whenever ΔTc changes.
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' saveHighPressureSaturationTemperature keeps this first estimate for the low-side
            ' F2WAY flowchart near the end.
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
            Dim saveHighPressureSaturationTemperature As Decimal
            saveHighPressureSaturationTemperature = .HighPressureSaturationTemperature
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' The guard only skips the ratio when the pre-pass low pressure is exactly -0.1,
            ' leaving the previous compression ratio in place.
            If _preLowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力(比率)
            If .CompCOP <> 0 Then
                ' This first compressor input is based on _preCapacity; it feeds the comparison
                ' with _preCompInput below and is replaced once the capacity ratio is settled.
                .CompInput = _preCapacity / .CompCOP
            End If
            '室外ファン装置入力
            .FanInput = 0
            ' Fan input here uses catalogue fan speeds; after airflow is corrected it is
            ' recomputed from the derived FanRPM.
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                r.FanInput = Formula_FanInput(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += r.FanInput
            Next
            '室外側入力(比率)
            .OutsideInput = .CompInput + .FanInput
            '入力比
            If _resultBase1.OutsideInput <> 0 Then
                ' This intermediate input ratio is overwritten later in the method.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' High pressure is floored at _preHighPressure_Ratio2point1 and the result kept in
            ' SaveHighPressure; the mass-flow correction near the end applies only when that saved
            ' value is at or below the floor.
            If .HighPressure < _preHighPressure_Ratio2point1 Then .HighPressure = _preHighPressure_Ratio2point1
            .SaveHighPressure = .HighPressure
            If _preLowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            ' Saturation temperature is recomputed from the possibly floored pressure; the copy
            ' taken below is the baseline for detecting whether a later flowchart step moved it.
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)
            Dim calcSubDeltaTc As Decimal
            Dim calcSubHighPressureSaturationTemperature As Decimal
            ' calcSubDeltaTc holds a temperature (outdoor dry bulb plus ΔTc), not a difference,
            ' and is passed as such to the 130% compression-ratio routine.
            calcSubDeltaTc = _parent.OutsideTemperature.CoolDB + .DeltaTc
            calcSubHighPressureSaturationTemperature = .HighPressureSaturationTemperature
            ' The 130% routine is consulted only when both differences are non-zero and compressor
            ' input exceeds _preCompInput; the saturation temperature is re-solved only if the
            ' routine actually changed the ratio.
            If (.DeltaTc <> 0 And .DeltaTe <> 0) Then
                Dim tempCompresionRatio As Decimal
                tempCompresionRatio = .CompressionRatio
                If .CompInput > _preCompInput Then
                    .CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, calcSubDeltaTc, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
                End If
                If .CompressionRatio <> tempCompresionRatio Then
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
                End If
            End If
            ' A moved saturation temperature is carried into ΔTc, and ΔTe follows through the
            ' stored ratio: ΔTc 12 with ratio 1.5 gives ΔTe 8, so the low saturation temperature
            ' becomes the indoor wet bulb minus 8.
            If .HighPressureSaturationTemperature <> calcSubHighPressureSaturationTemperature Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            Dim calcSubLowPressurePre As Decimal
            ' calcSubLowPressurePre holds the high pressure computed just above; it is the input
            ' to both F2WAY flowcharts and the value compared with _parent.MaxPressure further
            ' down.
            calcSubLowPressurePre = .HighPressure
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' The F2WAY flowchart may move the high saturation temperature; ΔTc, ΔTe, both
            ' pressures and the compression ratio are then refreshed the same way as before.
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(calcSubLowPressurePre, .HighPressureSaturationTemperature)
            If .HighPressureSaturationTemperature <> calcSubHighPressureSaturationTemperature Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' The low-side flowchart gets the first high saturation estimate saved at the start;
            ' afterwards ΔTe is taken straight from the new low saturation temperature and the
            ' ΔTc/ΔTe ratio rebuilt from it, or set to 0 when ΔTe is 0.
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(calcSubLowPressurePre, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, saveHighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0, .DeltaTc / .DeltaTe)
            ' When the high pressure captured before the flowcharts reached _parent.MaxPressure,
            ' the compression ratio is replaced by the 130% routine and the high saturation
            ' temperature re-solved, updating ΔTc only if it moved.
            If calcSubLowPressurePre >= _parent.MaxPressure Then
                .CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If
            If calcSubLowPressurePre >= _parent.MaxPressure Then
                Dim tempCalcSub As Decimal
                tempCalcSub = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                If .HighPressureSaturationTemperature <> tempCalcSub Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If

            End If
            ' A zero ratio forces ΔTe, and with it the capacity ratio below, to zero.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If
            ' Capacity ratio is ΔTe relative to the reference ΔTe times the part-load fraction:
            ' ΔTe 8 against 10 at 80% gives 0.8 × 0.8 = 0.64. Above 100% the fraction is applied
            ' only when the indoor wet bulb is at or above its default.
            If _forCalcCapacityRatio <= 1 Then
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
                End If
            Else
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
                Else
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe
                End If
            End If
            '能力比を保存（補正前）
            _beforeRevisionCapacityRatio = .CapacityRatio

            Dim calcBeforCapaRatio As Decimal
            ' This scales the ratio by the capacity percentage, e.g. 0.9 at 120 gives 1.08. Above
            ' 100% with indoor wet bulb under 19 the result is capped at a positive
            ' calcSubBeforCapaRatio, so a cap of 1.0 yields 1.0.
            calcBeforCapaRatio = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
                If calcSubBeforCapaRatio > 0 Then
                    If calcBeforCapaRatio >= calcSubBeforCapaRatio Then
                        .CapacityRatio = calcSubBeforCapaRatio
                    Else
                        .CapacityRatio = calcBeforCapaRatio
                    End If
                End If
            End If

            ' At an indoor wet bulb of exactly 19, derating depends on the result falling below
            ' _resultBase2's capacity ratio, compared at 10 decimal places so tiny arithmetic
            ' differences do not trigger it; otherwise it depends on the two caller-supplied
            ' ratios.
            Dim returnvalue As Boolean
            If _parent.InsideTemperature.CoolWB = 19 Then
                returnvalue = Math.Round(.CapacityRatio, 10) < Math.Round(_resultBase2.CapacityRatio, 10)
            Else
                returnvalue = calcSubBeforCapaRatio > calcSubCapaRatio
            End If
            If returnvalue Then
                Dim calcSubCapaHiTem As Decimal
                calcSubCapaHiTem = .CapacityRatio
                ' Outdoor-temperature derating is piecewise linear and continuous: above 35 it
                ' drops 15% per 5 degrees (37 gives 0.94) to reach 0.85 at 40, above 40 it drops
                ' 13% per 3 degrees to reach 0.85 × 0.87 at 43, and above 43 it drops a further 5%
                ' per 3 degrees. At 35 or below the ratio is unchanged.
                If _parent.OutsideTemperature.CoolDB > 43 Then
                    calcSubCapaHiTem = .CapacityRatio * 0.85D * 0.87D * (1 - ((_parent.OutsideTemperature.CoolDB - 43) / 3) * 0.05D)
                ElseIf _parent.OutsideTemperature.CoolDB > 40 Then
                    calcSubCapaHiTem = .CapacityRatio * 0.85D * (1 - ((_parent.OutsideTemperature.CoolDB - 40) / 3) * 0.13D)
                ElseIf _parent.OutsideTemperature.CoolDB > 35 Then
                    calcSubCapaHiTem = .CapacityRatio * (1 - ((_parent.OutsideTemperature.CoolDB - 35) / 5) * 0.15D)
                End If
                .CapacityRatio = calcSubCapaHiTem
            End If
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            Dim calcSubMC As Decimal
            ' The uncorrected mass flow is kept so every unit's airflow can be scaled by the same
            ' new-to-old factor below.
            calcSubMC = .OutsideMassQuantity
            ' When the high pressure sat at the floor, mass flow is rescaled inversely with the
            ' condensing rise against _resultBase2: a base flow of 100 with ΔT 10 there and 8 here
            ' gives 125.
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity
            Dim idx As Integer
            idx = 1
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Each unit's airflow is its own volume flow scaled by new over old total mass
                ' flow, then converted to a fan speed for the fan-input step.
                r.WindQuantity = (r.VolumeWindQuantity * .OutsideMassQuantity) / calcSubMC
                r.FanRPM = Formula_FanRPM(r.WindQuantity, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
                idx += 1
            Next

            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力(比率)
            If .CompCOP <> 0 Then
                ' Compressor input is now rated capacity times the corrected capacity ratio, and
                ' fan input below uses the derived FanRPM instead of catalogue speeds.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If
            '室外ファン装置入力
            .FanInput = 0
            For Each r As PACResultOutdoorUnit In .OutdoorUnitResults
                r.FanInput = Formula_FanInput(r.FanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += r.FanInput
            Next
            '室外側入力(比率)
            .OutsideInput = .CompInput + .FanInput
            '入力比
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' Above 100% with indoor wet bulb under 19, the input ratio never exceeds
            ' calcSubInputRaito: it equals calcSubInputRaito when calcBeforCapaRatio reached
            ' calcSubBeforCapaRatio, otherwise the smaller of the computed ratio and
            ' calcSubInputRaito.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
                Dim calcSubInputRaitoHiTem As Decimal
                calcSubInputRaitoHiTem = .InputRatio
                If calcBeforCapaRatio >= calcSubBeforCapaRatio Then
                    calcSubInputRaitoHiTem = calcSubInputRaito
                End If
                If calcSubInputRaitoHiTem <= calcSubInputRaito Then
                    .InputRatio = calcSubInputRaitoHiTem
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If
            ' COP is rated capacity times the pre-revision capacity ratio over reference outside
            ' input times input ratio; a zero denominator leaves the prior COP.
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

    ''' <summary>エコキュート2way標準計算</summary>
    Private Function Calculation_Eu7capa2way() As Boolean
        ' Fresh containers on each call keep values from a previous calculation from carrying
        ' over; they are created even when the next check returns.
        _resultST = New PACCalculationCoolResultBase2
        _resultDB35 = New PACCalculationCoolResultBase2
        _resultRate100 = New PACCalculationCoolResultBase2
        _resultTempST = New PACCalculationCoolResultBase2
        _resultFinal = New PACCalculationCoolResultBase2

        '能力比=101,102,103…の場合
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 Then
            ' Percentages above 100 are not calculated on this path: the outputs are zeroed and
            ' True is returned.
            _inputRatio = 0.0D
            _capacityRatio = 0.0D
            _COP = 0.0D
            _reviceInputRatio = 0.0D
            Return True
        End If
        '計算用能力比を設定
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' The percentage becomes a fraction (80 gives 0.8), which scales capacity in
        ' CalculationFinal_Mini2fanb and in the 130% routine.
        _forCalcCapacityRatio /= 100.0D
        ' Each container gets its own PACResultOutdoorUnit per unit, in the same order and
        ' pointing at the same PACOutdoorUnit, so per-unit results of one stage don't overwrite
        ' another's.
        For Each o As PACOutdoorUnit In _parent.OutdoorUnits
            Dim r As PACResultOutdoorUnit
            r = New PACResultOutdoorUnit()
            r.OutdoorUnit = o
            _resultST.OutdoorUnitResults.Add(r)

            r = New PACResultOutdoorUnit()
            r.OutdoorUnit = o
            _resultDB35.OutdoorUnitResults.Add(r)

            r = New PACResultOutdoorUnit()
            r.OutdoorUnit = o
            _resultRate100.OutdoorUnitResults.Add(r)

            r = New PACResultOutdoorUnit()
            r.OutdoorUnit = o
            _resultTempST.OutdoorUnitResults.Add(r)

            r = New PACResultOutdoorUnit()
            r.OutdoorUnit = o
            _resultFinal.OutdoorUnitResults.Add(r)
        Next
        '補正前 能力比(標準)算出用 仮値
        If (_defaultInsideTemperature.CoolWB - 4.0D) <> 0 Then
            ' The value scales linearly with wet bulb measured from 4: with a default of 19, a wet
            ' bulb of 16 gives 12/15 = 0.8. If the default is exactly 4 the field keeps its prior
            ' value.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4.0D) / (_defaultInsideTemperature.CoolWB - 4.0D)
        End If
        ' A zero DefaultCompression falls back to 1.9 for the floor used by the reference pass and
        ' CalculationFinal_Mini2fanb.
        If _parent.DefaultCompression <> 0 Then
            _preHighPressure_Ratio2point1 = _parent.DefaultCompression
        Else
            _preHighPressure_Ratio2point1 = 1.9D
        End If

        'ペアST
        CalculationST_Eu7capa2way()

        '能力比が100且つ温度が基準と等しい場合
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB And _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            ' At exactly 100% and default temperatures the reference pass is the answer, so input
            ' and capacity ratios are 1 and the copies for the correction outputs equal them.
            _inputRatio = _resultST.InputRatio
            _inputRatio_Revice1 = _inputRatio
            _inputRatio_Revice2 = _inputRatio
            _inputRatio_Revice3 = _inputRatio
            _capacityRatio = _resultST.CapacityRatio
            _capacityRatio_Revice1 = _capacityRatio
            _capacityRatio_Revice2 = _capacityRatio
            _outsideInput = _resultST.OutsideInput
            _COP = _resultST.COP
            Return True
        End If

        '能力比が100%以下の場合、仮計算実行
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits < 100 Then
            ' Part-load runs a preliminary pass whose results are read from _resultTempST; at
            ' default temperatures those are returned as final.
            CalculationEu7capa2way(False, False, True, False)
            '能力比が100%以下の一部のの場合
            If (_parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB) AndAlso (_parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB) Then
                With _resultTempST
                    _inputRatio = .InputRatio
                    _inputRatio_Revice1 = .InputRatio_Correct1
                    _inputRatio_Revice2 = .InputRatio_Correct2
                    _inputRatio_Revice3 = .InputRatio_Correct3
                    _capacityRatio = .CapacityRatio
                    _capacityRatio_Revice1 = .CapacityRatio_HiTemp
                    _capacityRatio_Revice2 = .CapacityRatio_Flow18
                    _outsideInput = .OutsideInput
                    _COP = .COP
                End With
                Return True
            End If

        End If

        ' The remaining passes run in this fixed order, each followed by a shortcut: default
        ' outdoor temperature returns _resultDB35, exactly 100% returns _resultRate100, and
        ' anything else runs one more pass and returns _resultFinal. Every path returns True.
        CalculationEu7capa2way(False, True, False, True)
        CalculationEu7capa2way(True, False, False, False)
        '外気温度=基準外気温度の場合
        If _parent.OutsideTemperature.CoolDB = DefaultOutsideTemperature.CoolDB Then
            With _resultDB35
                _inputRatio = .InputRatio
                _inputRatio_Revice1 = .InputRatio_Correct1
                _inputRatio_Revice2 = .InputRatio_Correct2
                _inputRatio_Revice3 = .InputRatio_Correct3
                _capacityRatio = .CapacityRatio
                _capacityRatio_Revice1 = .CapacityRatio_HiTemp
                _capacityRatio_Revice2 = .CapacityRatio_Flow18
                _outsideInput = .OutsideInput
                _COP = .COP
            End With
            Return True
        End If

        CalculationEu7capa2way(False, True, False, False)
        '能力比が100%の場合
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 Then
            With _resultRate100
                _inputRatio = .InputRatio
                _inputRatio_Revice1 = .InputRatio_Correct1
                _inputRatio_Revice2 = .InputRatio_Correct2
                _inputRatio_Revice3 = .InputRatio_Correct3
                _capacityRatio = .CapacityRatio
                _capacityRatio_Revice1 = .CapacityRatio_HiTemp
                _capacityRatio_Revice2 = .CapacityRatio_Flow18
                _outsideInput = .OutsideInput
                _COP = .COP
            End With
            Return True
        End If

        '上記以外
        CalculationEu7capa2way(False, False, False, False)
        With _resultFinal
            _inputRatio = .InputRatio
            _inputRatio_Revice1 = .InputRatio_Correct1
            _inputRatio_Revice2 = .InputRatio_Correct2
            _inputRatio_Revice3 = .InputRatio_Correct3
            _capacityRatio = .CapacityRatio
            _capacityRatio_Revice1 = .CapacityRatio_HiTemp
            _capacityRatio_Revice2 = .CapacityRatio_Flow18
            _outsideInput = .OutsideInput
            _COP = .COP
        End With
        Return True

    End Function

    ''' <summary>ペアを計算する(ST(B)の計算構成)</summary>
    Private Sub CalculationST_Eu7capa2way()
        ' Builds the reference point at default outdoor and indoor temperatures from the whole
        ' system's rated high and low pressures, with every ratio fixed at 1.
        With _resultST
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            .OutsideVolumeWindQuantity = 0
            Dim dicVolumeWindQuantity As New Dictionary(Of Integer, Decimal)
            Dim idx As Integer = 1
            For Each o As PACOutdoorUnit In _parent.OutdoorUnits
                Dim fKanbansyowindquantity As Decimal
                ' Units are keyed from 1 in enumeration order; only the summed volume flow feeds
                ' the mass flow.
                fKanbansyowindquantity = Formula_VolumeWindQuantity(o.CoolFanRPM, o.CoolFanCount, o.HorsePower, _parent.CalculationMode)
                dicVolumeWindQuantity.Add(idx, fKanbansyowindquantity)
                .OutsideVolumeWindQuantity += fKanbansyowindquantity
                idx += 1
            Next
            For idx = 1 To 4
                dicVolumeWindQuantity.ContainsKey(idx)
            Next
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
            ' ΔTc and ΔTe come from the rated pressures against the default temperatures, and
            ' reassigning the saturation temperature as default dry bulb plus ΔTc reproduces the
            ' same value.
            .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
            .DeltaTe = _defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc

            Dim calcSubDeltaTc As Decimal
            calcSubDeltaTc = _defaultOutsideTemperature.CoolDB + .DeltaTc
            Dim dbDT As Double
            Dim dbHP As Double
            dbDT = Convert.ToDouble(.HighPressureSaturationTemperature)
            ' High pressure is a quadratic in saturation temperature evaluated in Double: 50 gives
            ' 1.2427 + 0.9254 + 0.7672 ≈ 2.935.
            dbHP = 0.000497087D * (dbDT ^ 2.0R) + 0.018507726D * dbDT + 0.767150948D
            .HighPressure = Convert.ToDecimal(dbHP)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力(比率)
            If .CompCOP <> 0 Then
                ' At the reference point compressor input is rated capacity over compressor COP,
                ' which corresponds to a capacity ratio of 1.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If
            '室外ファン装置入力
            .FanInput = 0
            Dim dicFanInput As New Dictionary(Of Integer, Decimal)
            idx = 1
            For Each o As PACOutdoorUnit In _parent.OutdoorUnits
                Dim sKanbansyotemper As Decimal
                sKanbansyotemper = Formula_FanInput(o.CoolFanRPM, o.CoolFanCount, o.HorsePower, _parent.CalculationMode)
                dicFanInput.Add(idx, sKanbansyotemper)
                .FanInput += sKanbansyotemper
                idx += 1
            Next
            For idx = 1 To 4
                dicFanInput.ContainsKey(idx)
            Next
            '室外側入力(比率)
            .OutsideInput = .CompInput + .FanInput
            .InputRatio = 1D
            ' _preHighPressure is the high pressure giving a compression ratio of
            ' _preHighPressure_Ratio2point1: with 1.9 and low pressure 0.9, 1.9 × 1.0 − 0.1 = 1.8,
            ' and (1.8 + 0.1)/(0.9 + 0.1) = 1.9. Raising HighPressure to it keeps the reference
            ' ratio at or above that value.
            _preHighPressure = CType(_preHighPressure_Ratio2point1 * (Convert.ToDouble(.LowPressure) + 0.1R) - 0.1R, Decimal)
            If .HighPressure <= _preHighPressure Then .HighPressure = _preHighPressure
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' Every ratio and correction is 1 by definition here, so any shortcut copying from
            ' _resultST reports unity.
            .CapacityRatio = 1D
            .CapacityRatio_HiTemp = 1D
            .CapacityRatio_Flow18 = 1D
            .InputRatio = 1D
            .InputRatio_Correct1 = 1D
            .InputRatio_Correct2 = 1D
            .InputRatio_Correct3 = 1D
            If .OutsideInput <> 0 Then
                ' COP is rounded to 14 decimals with midpoints away from zero, and left unset when
                ' outside input is zero.
                .COP = Math.Round(_parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput, 14, MidpointRounding.AwayFromZero)
            End If
        End With
    End Sub
#End Region

End Class
