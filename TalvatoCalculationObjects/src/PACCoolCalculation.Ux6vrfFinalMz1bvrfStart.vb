' Computes cooling-mode capacity ratio, input ratio and COP for a VRF outdoor-unit set at
' non-rated temperatures and load ratios. Calculation_Mz1bvrf is the entry point. It normalises
' the load ratio, creates per-unit result objects in three result sets, fills _resultBase1 with
' rated baseline values, and may run a nested calculation at 19 wet bulb to obtain caps. It then
' runs the preparation and later stages. CalculationFinal_Ux6vrf reads _resultBase1, _resultBase2
' and the _pre* fields set by CalculationPreparation_Mz1bvrf, so those must be filled before it
' runs. Results are written into _result and copied into _inputRatio, _capacityRatio and _COP.
Option Strict On
Imports System.Math

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "フィールド"

#End Region

#Region "詳細設定モードの計算部処理"

    ''' <summary>
    '''     VRF室内ユニット「詳細設定モード」。
    '''     比較結果項目算出処理。
    '''     修正項目ISを算出（室内空気温度35℃の場合）
    ''' </summary>
    Private Sub CalculationFinal_Ux6vrf(calcSubCapaRaito As Decimal, calcSubInputRaito As Decimal)
        ' Every assignment below writes into _result. The _resultBase1 and _resultBase2 snapshots
        ' and the _pre* fields are only read here.
        With _result
            ' KJ1~2
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            ' KJ2
            .OutsideVolumeWindQuantity = 0
            ' Recomputes each unit's air volume from its fan RPM, fan count and horsepower, and
            ' sums them. This rebuilds the total, which is zeroed on the line above.
            For Each g In .OutdoorUnitResults
                ' KZ2|KY2|KX2|KW2|KV2|KU2
                g.VolumeWindQuantity = Formula_VolumeWindQuantity(
                                   g.OutdoorUnit.CoolFanRPM, g.OutdoorUnit.CoolFanCount, g.OutdoorUnit.HorsePower, _parent.CalculationMode)
                ' KJ2
                .OutsideVolumeWindQuantity += g.VolumeWindQuantity
            Next
            ' KJ3
            If .AirRatioCapacity <> 0 Then
                ' Mass flow is volume divided by AirRatioCapacity. If AirRatioCapacity is zero,
                ' the previous value is kept.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' KJ4
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                ' Scales the prepared condensing temperature rise by the inverse of the mass-flow
                ' ratio against the baseline. For example, a prepared Tc of 50 with a default
                ' outdoor temperature of 35 gives a rise of 15; a mass ratio of 1.2 then gives
                ' DeltaTc 12.5. `And` does not short-circuit, but both operands are only compared,
                ' never divided, so this is harmless.
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) _
                / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If
            ' KJ5
            .DeltaTe = _parent.InsideTemperature.CoolWB -
                    _preLowPressureSaturationTemperature
            ' KJ6
            If .DeltaTe <> 0 Then
                ' The DeltaTc/DeltaTe ratio is kept for later steps. Those steps re-derive DeltaTe
                ' from a changed DeltaTc so that this proportion is preserved.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' KJ7|KJ8
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB +
                    .DeltaTc
            ' Saturation temperature before any pressure clamping. It is passed to the
            ' compression-ratio routine as the comparison condensing temperature.
            Dim comparisonTc = .HighPressureSaturationTemperature
            ' KJ9
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' KJ10
            If _preLowPressure + 0.1D <> 0 Then
                ' First compression ratio, using the prepared low pressure. Both pressures are
                ' offset by 0.1 before dividing.
                .CompressionRatio = (.HighPressure + 0.1D) /
                    (_preLowPressure + 0.1D)
            End If
            ' KJ11
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            ' KJ12
            If .CompCOP <> 0 Then
                ' Compressor input is the prepared capacity divided by the compressor COP. If COP
                ' is zero, the previous value stays.
                .CompInput = _preCapacity / .CompCOP
            End If
            ' KJ13
            .FanInput = 0
            For Each g In .OutdoorUnitResults
                ' KP2|KO2|KN2|KM2|KL2|KK2
                g.FanInput = Formula_FanInput(
                               g.OutdoorUnit.CoolFanRPM, g.OutdoorUnit.CoolFanCount, g.OutdoorUnit.HorsePower, _parent.CalculationMode)
                ' KJ13
                .FanInput += g.FanInput
            Next
            ' KJ14
            .OutsideInput = .CompInput + .FanInput
            ' KJ15
            If _resultBase1.OutsideInput <> 0 Then
                ' Ratio of this stage's outdoor input to the rated baseline input.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' LF2
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                ' Raises the high pressure to the floor at which the compression ratio against
                ' _preLowPressure equals 2.1. This makes the ratio recomputed next at least 2.1.
                .HighPressure = _preHighPressure_Ratio2point1
            End If
            ' LA13
            .SaveHighPressure = .HighPressure
            ' KJ10
            If _preLowPressure + 0.1D <> 0 Then
                ' Recomputes the compression ratio after the possible clamp, so it matches the
                ' stored HighPressure.
                .CompressionRatio = (.HighPressure + 0.1D) /
                    (_preLowPressure + 0.1D)
            End If
            ' KJ9
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(
                        .HighPressure)
            ' Recomputes the same value as on the first assignment. Later steps change DeltaTc, so
            ' this captures the pre-adjustment condensing temperature.
            comparisonTc = CType(_parent.OutsideTemperature.CoolDB + .DeltaTc,
                                 Decimal)
            ' Snapshot used below to detect whether any step changed the saturation temperature.
            ' DeltaTc is re-derived only when it did.
            Dim comparisonHigh = .HighPressureSaturationTemperature
            ' The correction runs only when both temperature differences are non-zero.
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then
                ' Remembers the ratio so the flowchart step runs only if the 130 percent routine
                ' actually changed it.
                Dim compPressureRatio = .CompressionRatio
                ' KN25
                If .CompInput > _preCompInput Then
                    ' Replaces the compression ratio only when the compressor input exceeds the
                    ' prepared compressor input.
                    .CompressionRatio = CType(
                        Calculation_CompressionRatioUnder130Percent(
                        _parent.OutsideTemperature.CoolDB,
                        _parent.InsideTemperature.CoolWB,
                        .DeltaTc,
                        .DeltaTe,
                        _resultBase1.DeltaTe,
                        comparisonTc,
                        _preLowPressureSaturationTemperature,
                        _preCompInput,
                        _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio), Decimal)
                End If
                If .CompressionRatio <> compPressureRatio Then
                    ' Derives a new condensing saturation temperature consistent with the changed
                    ' compression ratio.
                    .HighPressureSaturationTemperature =
                        Flowchart_HighPressureSaturationTemperature(
                        _parent.OutsideTemperature.CoolDB,
                        _parent.InsideTemperature.CoolWB,
                        .DeltaTc,
                        .DeltaTe,
                        .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature,
                        .CompressionRatio)
                End If
            End If
            If .HighPressureSaturationTemperature <> comparisonHigh Then
                ' Keeps DeltaTc consistent with the new condensing temperature. When nothing
                ' changed, the earlier DeltaTc stands.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' Restores DeltaTe so that DeltaTc/DeltaTe equals the ratio stored earlier. For
                ' example, DeltaTc 12 and a ratio of 1.5 give DeltaTe 8.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            ' Pressures and the compression ratio are rebuilt from the adjusted saturation
            ' temperatures before the F2WAY flowchart runs.
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' preHigh keeps this high pressure. Both F2WAY steps and the MaxPressure checks below
            ' use this value rather than later recalculations.
            Dim preHigh = .HighPressure
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' The F2WAY step may change the condensing temperature. The block after it repeats the
            ' DeltaTc, DeltaTe and pressure rebuild against comparisonHigh.
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(preHigh, .HighPressureSaturationTemperature)

            If .HighPressureSaturationTemperature <> comparisonHigh Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' Adjusts the evaporating temperature from preHigh, the current condensing temperature
            ' and comparisonTc. The low pressure and compression ratio are then rebuilt from it.
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(
                preHigh, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, comparisonTc) ' 仮の値
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' DeltaTe now comes directly from the wet bulb and the final evaporating temperature.
            ' The ratio is recomputed, and a zero DeltaTe gives a ratio of zero.
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature

            If .DeltaTe = 0 Then
                .DeltaTcDivideDeltaTe = 0
            Else
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' When the unclamped high pressure reached the configured maximum, the compression
            ' ratio is recomputed from the current temperatures. Here the condensing temperature
            ' itself is passed instead of comparisonTc.
            If preHigh >= _parent.MaxPressure Then
                ' KN25
                .CompressionRatio = CType(
                            Calculation_CompressionRatioUnder130Percent(
                            _parent.OutsideTemperature.CoolDB,
                            _parent.InsideTemperature.CoolWB,
                            .DeltaTc,
                            .DeltaTe,
                            _resultBase1.DeltaTe,
                            .HighPressureSaturationTemperature,
                            .LowPressureSaturationTemperature,
                            _preCompInput,
                            _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio), Decimal)

            End If
            If preHigh >= _parent.MaxPressure Then
                Dim preHighPressureSaturationTemperature = .HighPressureSaturationTemperature
                ' Converts the new compression ratio back into a condensing temperature, using the
                ' current evaporating temperature.
                .HighPressureSaturationTemperature =
                        Flowchart_HighPressureSaturationTemperature(
                        _parent.OutsideTemperature.CoolDB,
                        _parent.InsideTemperature.CoolWB,
                        .DeltaTc,
                        .DeltaTe,
                        .HighPressureSaturationTemperature,
                        .LowPressureSaturationTemperature,
                        .CompressionRatio)

                If .HighPressureSaturationTemperature <> preHighPressureSaturationTemperature Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If

            ' Final DeltaTe from the ratio. A zero ratio yields a DeltaTe of zero rather than
            ' skipping the update.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If

            ' KJ16
            If _forCalcCapacityRatio <= 1 Then
                If (_resultBase1.DeltaTe * _forCalcCapacityRatio) <> 0 Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            Else
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                Else
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe
                End If
            End If
            ' KJ16が仮の計算ですので暫定処置
            _beforeRevisionCapacityRatio = .CapacityRatio

            ' Capacity ratio rescaled by the raw indoor/outdoor percentage. For example, 0.9 at
            ' 120 percent gives 1.08.
            Dim correctionCapacityRatio As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100

            ' Above 100 percent load, below 19 wet bulb, and with a positive result from the 19
            ' wet-bulb sub-run, the capacity ratio becomes the smaller of the sub-run ratio and
            ' the rescaled one.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
            _parent.InsideTemperature.CoolWB < 19 AndAlso calcSubCapaRaito > 0 Then

                If correctionCapacityRatio >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = correctionCapacityRatio
                End If
            End If
            Dim adjustedCapacity As Decimal
            ' At 43 or above, the capacity ratio shrinks quadratically with the excess
            ' temperature. For example, 46 gives a factor of 1 - 0.006 × 9 = 0.946.
            If _parent.OutsideTemperature.CoolDB >= 43 Then
                adjustedCapacity = CType(.CapacityRatio *
                                         (1.0R - (0.006R * Pow(CType(_parent.OutsideTemperature.CoolDB - 43D, Double), 2.0R))), Decimal)
                .CapacityRatio = adjustedCapacity
            End If

            ' KJ17
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            ' KJ19
            Dim preMassRatio = .OutsideMassQuantity
            ' When the saved (clamped) high pressure is at or below the 2.1 ratio floor, mass flow
            ' is recomputed from _resultBase2. It is scaled by that result's DeltaT over the
            ' current DeltaT.
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If
            ' KJ20|KJ21
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            Dim count As Integer = 1
            ' Each unit's air quantity is scaled by the new/old total mass-flow ratio, and its fan
            ' RPM is derived back from that air quantity.
            For Each g In .OutdoorUnitResults
                ' KZ3|LA3|KW3|KV3|KU3
                g.WindQuantity = ((g.VolumeWindQuantity * .OutsideMassQuantity) /
                           preMassRatio)
                ' KY3|KX3
                g.FanRPM = Formula_FanRPM(g.WindQuantity, g.OutdoorUnit.CoolFanCount,
                                          g.OutdoorUnit.HorsePower, _parent.CalculationMode)
                count += 1
            Next

            ' KJ11
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' KJ22
            If .CompCOP <> 0 Then
                ' Compressor input is the rated capacity times the final capacity ratio, divided
                ' by the COP recomputed from the final compression ratio.
                .CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity _
                              * .CapacityRatio) / .CompCOP
            End If
            ' KJ23
            .FanInput = 0
            ' Fan input is rebuilt from the adjusted RPMs, and the outdoor input and input ratio
            ' follow from it.
            For Each g In .OutdoorUnitResults
                ' LC3|LB3|KZ3|KY3|KX3
                g.FanInput = Formula_FanInput(g.FanRPM, g.OutdoorUnit.CoolFanCount,
                                              g.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += g.FanInput
            Next
            ' KJ24
            .OutsideInput = .CompInput + .FanInput
            ' KJ25
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Under the same load and wet-bulb condition, the input ratio is capped by the sub-run
            ' input ratio. It is also forced to that value when the rescaled capacity ratio
            ' reached the sub-run capacity ratio.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
            _parent.InsideTemperature.CoolWB < 19 Then
                Dim correctionInputRatio As Decimal = .InputRatio
                If correctionCapacityRatio >= calcSubCapaRaito Then
                    correctionInputRatio = calcSubInputRaito
                End If

                If correctionInputRatio <= calcSubInputRaito Then
                    .InputRatio = correctionInputRatio
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            ' KJ26|KJ27
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP uses the capacity ratio from before the sub-run cap and high-temperature
                ' reduction, against the corrected input ratio.
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub

#End Region

#Region "詳細設定モードの計算部処理"

    ''' <summary>
    '''     VRF室内ユニット「詳細設定モード」。
    '''     計算を行います。
    ''' </summary>
    ''' <returns>計算が行われればTrue、それ以外はFalse</returns>
    Private Function Calculation_Mz1bvrf() As Boolean

        ' Normalises the indoor/outdoor percentage into a fraction. Values above 130 are capped at
        ' 130. Above 100, only a quarter of the excess counts: 120 gives 105, i.e. 1.05, and 150
        ' gives 107.5, i.e. 1.075. 80 stays 0.8.
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits

        ' 130%を超える場合は130として計算を行い、推奨容量で補正を行う
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If

        If (_forCalcCapacityRatio > 100) Then _forCalcCapacityRatio = CType(0.25 * _forCalcCapacityRatio + 75, Decimal)
        _forCalcCapacityRatio /= 100

        ' 結果保持クラスを生成し、屋外ユニットを設定
        For Each u In _parent.OutdoorUnits
            ' Each result set gets its own PACResultOutdoorUnit per unit, so later stages can
            ' write per-unit values without affecting the others. All three lists share the same
            ' unit order.
            Dim r As New PACResultOutdoorUnit
            r.OutdoorUnit = u
            _resultBase1.OutdoorUnitResults.Add(r)
            r = New PACResultOutdoorUnit
            r.OutdoorUnit = u
            _resultBase2.OutdoorUnitResults.Add(r)
            r = New PACResultOutdoorUnit
            r.OutdoorUnit = u
            _result.OutdoorUnitResults.Add(r)
        Next

        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Wet-bulb scaling factor, measured from 4. For example, a wet bulb of 16 against a
            ' default of 19 gives 12/15 = 0.8. It is skipped when the default equals 4.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        '●基準風量（標準処理）
        CalculationST_Mz1bvrf()

        '***********************************************************
        '   0. 連続チェック（補正） ←List_Uch
        '***********************************************************
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso
           _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso
           _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            ' At rated load and default temperatures, the ratios are exactly 1 and the baseline
            ' COP is used, with no further stages.
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
        Else
            ' 10. 修正項目 ISの持ち出し (LP 室内温度19CT) Sheet5.IS  Sheet42へ
            Dim calcSubCapaRaito As Decimal = 0
            Dim calcSubInputRaito As Decimal = 0

            ' A nested calculation at a 19 wet bulb supplies capacity and input ratios that cap
            ' the final results. It runs only above 100 percent load with the indoor wet bulb
            ' below the default.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then
                Dim budgetCapacity_19 As New PACCalculation(_parent)
                budgetCapacity_19.InsideTemperature.CoolWB = 19

                budgetCapacity_19.CalculationMode = PACCalculation.PACCalculationModeKeys.Mz1bvrf
                budgetCapacity_19.HeatCapacityRatioIndoorAndOutdoorUnits = 0
                ' 実行
                Try
                    If budgetCapacity_19.StartCalculation() Then

                        calcSubCapaRaito = budgetCapacity_19.Cool.BeforeRevisionCapacityRatio
                        calcSubInputRaito = budgetCapacity_19.Cool._inputRatio

                    End If
                Catch ex As Exception
                    ' Any failure of the nested calculation aborts this calculation with False,
                    ' leaving the result fields unset.
                    Return False
                End Try

            End If

            ' The preparation must run before the 35 outdoor stage, which consumes the _pre*
            ' fields it sets.
            CalculationPreparation_Mz1bvrf()
            CalculationOutsideTemperature35_Mz1bvrf(calcSubCapaRaito, calcSubInputRaito)
            ' At the default outdoor temperature, the 35 stage result in _resultBase2 is final, so
            ' the final stage is skipped.
            If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio
                _COP = _resultBase2.COP
            Else
                CalculationFinal_Mz1bvrf(calcSubCapaRaito, calcSubInputRaito)
                _inputRatio = _result.InputRatio
                _capacityRatio = _result.CapacityRatio
                _COP = _result.COP
            End If
        End If
        Return True
    End Function

    ''' <summary>
    '''     VRF室内ユニット「詳細設定モード」。
    '''     基準風量を求めます。
    ''' </summary>
    Private Sub CalculationST_Mz1bvrf()  ' PACの処理

        ' 標準処理
        '   20.基準風量
        ' KJ1~2
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        ' KJ2
        _resultBase1.OutsideVolumeWindQuantity = 0

        ' Per-unit air volumes keyed from 1 in outdoor-unit order.
        Dim list_WindQuantityPac As New Dictionary(Of Integer, Decimal)
        Dim count As Integer = 1
        For Each g In _parent.OutdoorUnits
            ' KZ3
            Dim windQuantityPac As Decimal = Formula_VolumeWindQuantity(
                       g.CoolFanRPM, g.CoolFanCount, g.HorsePower, _parent.CalculationMode)
            Call list_WindQuantityPac.Add(count, windQuantityPac)
            ' KJ2
            _resultBase1.OutsideVolumeWindQuantity += windQuantityPac
            count += 1
        Next

        For i As Integer = 1 To 4
            If list_WindQuantityPac.ContainsKey(i) = False Then
            End If
        Next


        ' RR の計算を始める
        ' KJ3
        If _resultBase1.AirRatioCapacity <> 0 Then
            _resultBase1.OutsideMassQuantity = _resultBase1.OutsideVolumeWindQuantity / _resultBase1.AirRatioCapacity
        End If
        ' KJ4
        Dim outsideTempTc As Decimal = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        ' Baseline condensing temperature from the rated high pressure of the whole unit set.
        ' DeltaTc is measured from the default outdoor temperature.
        _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)

        _resultBase1.DeltaTc = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' KJ5
        _resultBase1.LowPressureSaturationTemperature =
                Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
        ' Baseline DeltaTe is the default indoor wet bulb minus the evaporating temperature at
        ' rated low pressure.
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB -
                _resultBase1.LowPressureSaturationTemperature
        ' KJ6
        If _resultBase1.DeltaTe <> 0 Then
            _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe
        End If
        ' KJ7|KJ8
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        outsideTempTc = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        ' KJ9
        _resultBase1.HighPressure = Formula_HighPressure(outsideTempTc)
        ' KJ10
        _resultBase1.CompressionRatio = (_resultBase1.HighPressure + 0.1D) /
                                        (Formula_LowPressure(
                                            _resultBase1.LowPressureSaturationTemperature) +
                                         0.1D)
        ' KJ11
        _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)
        ' KJ12
        If _resultBase1.CompCOP <> 0 Then
            ' Rated compressor input is the rated capacity divided by the baseline compressor COP.
            _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP
        End If
        ' KJ13
        _resultBase1.FanInput = 0
        Dim list_FanInput As New Dictionary(Of Integer, Decimal)
        count = 1
        For Each g In _parent.OutdoorUnits
            ' KP3
            Dim fanInput As Decimal = Formula_FanInput(g.CoolFanRPM, g.CoolFanCount, g.HorsePower, _parent.CalculationMode)
            Call list_FanInput.Add(count, fanInput)
            ' KJ13
            _resultBase1.FanInput += fanInput
            count += 1
        Next

        For i As Integer = 1 To 4
            If list_FanInput.ContainsKey(i) = False Then
            End If
        Next

        ' KJ14
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput
        ' KJ26|KJ27
        If _resultBase1.OutsideInput <> 0 Then
            ' Baseline COP is rated capacity over total outdoor input. A zero input leaves the COP
            ' unset.
            _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput
        End If

    End Sub

    ''' <summary>
    '''     VRF室内ユニット「詳細設定モード」。
    '''     次の工程に必要な値を算出します。
    ''' </summary>
    Private Sub CalculationPreparation_Mz1bvrf()

        '   廻し  LP58  室内空気Wet-Bulb温度Qi当たりの定格能力Qw(4℃) 
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Same wet-bulb factor as the entry function, recomputed here.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        '   前3. 能力(概要 Rw + 4℃)Qj
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity *
                       _preCapacityRatioQi * _forCalcCapacityRatio

        '   前4.5.高圧飽和温度Tdk
        '   前6.高圧Pdk
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '   前7.前9.低圧飽和温度Poi
        '   前8.前10.低圧Pdi
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)  ' LP14 のみ過去データのため無視

        '   前14.室外機総消費電力(密閉圧縮機)KH
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        '   前15.圧縮機入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
        '   前19.圧縮比KJ10が2.1以上(過渡期の比較の式)

        _preHighPressure_Ratio2point1 = (2.1D * (_preLowPressure + 0.1D)) - 0.1D
    End Sub

#End Region

End Class
