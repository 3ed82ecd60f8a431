' Calculates cooling performance for a set of outdoor units by running a chain of formulas: air
' and mass flow, high and low saturation temperatures, pressures, compression ratio, compressor
' COP, compressor and fan input, and then capacity and input ratios. CalculationEu7capa2way fills
' one of four result objects (_resultDB35, _resultRate100, _resultTempST, _resultFinal), chosen by
' its flags. It divides by and copies from _resultST, and reads _resultDB35, _resultRate100 and
' _resultTempST, so those must already hold results for the cases that use them.
' Calculation_KanF2way computes a clamped capacity factor, builds a baseline in _resultBase1 via
' CalculationST_KanF2way, then runs the preparation, outside-temperature and final steps and
' copies ratios, input and COP into shared fields. For the WB19 values it temporarily overwrites
' the parent's inside wet-bulb temperature and restores it afterwards.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region " Fields "

#End Region

#Region " 計算メソッド(2WAY) "

    ''' <summary>
    ''' Select Case True takes the first flag that is True, so isDb35 wins over isCapa100, and
    ''' isCapa100 wins over isDefaultTemp; with no flag set, current temperatures and capacity go
    ''' into _resultFinal. Each case replaces some current inputs with standard values before the
    ''' shared formula chain runs.
    ''' </summary>
    Private Sub CalculationEu7capa2way(ByVal isDb35 As Boolean, ByVal isCapa100 As Boolean,
                                       ByVal isDefaultTemp As Boolean,
                                       ByVal isbeforDB35 As Boolean)

        Dim currentInsideTempWB As Decimal = _parent.InsideTemperature.CoolWB
        Dim currentOutsideTempDB As Decimal = _parent.OutsideTemperature.CoolDB
        Dim defaultistTempWB As Decimal = DefaultInsideTemperature.CoolWB
        Dim defaultOutsideTempDB As Decimal = DefaultOutsideTemperature.CoolDB
        ' The capacity ratio is a percentage: the code compares it with 100 and divides it by 100
        ' wherever it scales a value.
        Dim currentCap As Decimal = _parent.CoolCapacityRatioIndoorAndOutdoorUnits

        '計算対象の結果オブジェクト設定
        Dim targetResult As PACCalculationCoolResultBase2 = Nothing
        Select Case True
            Case isDb35
                targetResult = Me._resultDB35
                ' The DB35 case pins only the outside dry-bulb temperature to the default;
                ' capacity and inside wet-bulb temperature stay at their current values.
                currentOutsideTempDB = defaultOutsideTempDB
            Case isCapa100
                targetResult = Me._resultRate100
                currentCap = 100
                ' With isbeforDB35 the capacity-100 case also uses the default outside
                ' temperature, so if the inside wet-bulb temperature is already standard the
                ' shortcut below applies.
                If isbeforDB35 Then
                    currentOutsideTempDB = defaultOutsideTempDB
                End If
            Case isDefaultTemp
                targetResult = Me._resultTempST
                ' The standard-temperature case pins both temperatures but keeps the current
                ' capacity ratio.
                currentOutsideTempDB = defaultOutsideTempDB
                currentInsideTempWB = defaultistTempWB
            Case Else
                targetResult = Me._resultFinal
        End Select

        ' When capacity is 100 and both temperatures equal the defaults, the case is the standard
        ' one, so four values are copied from _resultST and the method returns; every other field
        ' of targetResult is left unchanged.
        If currentCap = 100 AndAlso currentOutsideTempDB = defaultOutsideTempDB AndAlso currentInsideTempWB = defaultistTempWB Then
            targetResult.DeltaTc = Me._resultST.DeltaTc
            targetResult.OutsideMassQuantity = Me._resultST.OutsideMassQuantity
            targetResult.CapacityRatio = Me._resultST.CapacityRatio
            targetResult.DeltaTe = Me._resultST.DeltaTe
            Return
        End If

        With targetResult
            ' Air ratio capacity depends on the outside temperature used for this case; the summed
            ' unit wind volume divided by it gives the mass quantity.
            .AirRatioCapacity = Formula_AirRateCapacity(currentOutsideTempDB)
            .OutsideVolumeWindQuantity = 0


            ' Keys are 1-based positions in OutdoorUnits, so key n means the same unit in this
            ' dictionary, the fan input dictionary and the fan RPM dictionary; the increasing
            ' counter keeps keys from repeating.
            Dim targetOutdoorUnitVolumeWindQuantity As New Dictionary(Of Integer, Decimal)
            Dim number As Integer = 1 '連番

            For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
                'パラメータシートF 室外機風量 冷房　値
                Dim volumeWindQuantity As Decimal = Formula_VolumeWindQuantity(
                                                        targetOutdoorUnit.CoolFanRPM,
                                                        targetOutdoorUnit.CoolFanCount,
                                                        targetOutdoorUnit.HorsePower,
                                                        _parent.CalculationMode)
                targetOutdoorUnitVolumeWindQuantity.Add(number, volumeWindQuantity)
                .OutsideVolumeWindQuantity += volumeWindQuantity
                number += 1
            Next

            For tmp As Integer = 1 To 4
                If Not targetOutdoorUnitVolumeWindQuantity.ContainsKey(tmp) Then
                    Continue For
                End If
            Next
            ' If the air ratio capacity is zero, OutsideMassQuantity keeps whatever value the
            ' result object already held.
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            '風量比計算
            If defaultistTempWB - 4 <> 0 Then
                ' Wet-bulb ratio measured from 4: for example, a current WB of 16 and a default of
                ' 19 give 12/15 = 0.8. This shared field also scales capacity and low-side
                ' temperature below. If the default is 4, the field keeps its previous value.
                Me._preCapacityRatioQi = (currentInsideTempWB - 4) / (defaultistTempWB - 4)
            End If

            Dim temDb35 As Decimal
            If .AirRatioCapacity <> 0 Then
                ' The rise of the whole unit's high saturation temperature above the default
                ' outside temperature is scaled by capacity and then by the WB ratio: saturation
                ' 50, default 35, capacity 80 and ratio 0.8 give 15*0.8+35 = 47, then 12*0.8+35 =
                ' 44.6.
                temDb35 = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolHighPressure)
                temDb35 = ((temDb35 - defaultOutsideTempDB) * currentCap / 100) + defaultOutsideTempDB
                Me._preHighPressureSaturationTemperature = (temDb35 - defaultOutsideTempDB) *
                                                            Me._preCapacityRatioQi + defaultOutsideTempDB
                .HighPressureSaturationTemperature = Me._preHighPressureSaturationTemperature
            End If


            '▲下記の条件は算出式から推定するにオリジナル由来と想定し民生と同じにする
            Dim preOutdoorUnitMassQuantity As Decimal = .OutsideMassQuantity

            ' The temperature rise is divided by the mass ratio to standard, so more airflow gives
            ' a smaller condensing difference: a rise of 9.6 with 1.2 times the standard mass
            ' gives 8. Both mass quantities must be nonzero, since Decimal division by zero
            ' throws.
            .DeltaTc = (.HighPressureSaturationTemperature - defaultOutsideTempDB) /
                       (.OutsideMassQuantity / _resultST.OutsideMassQuantity) '見直し
            ' This first DeltaTc is restored further down when the high saturation temperature
            ' ends up unchanged.
            Dim resultDeltaTc As Decimal = .DeltaTc

            Dim lowPressureSaturationTemperatureTmp As Decimal = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolLowPressure)
            ' Evaporating temperature is the current WB minus the standard WB-to-saturation gap
            ' scaled by the WB ratio and capacity: gap 10, ratio 0.8 and capacity 80 give 6.4, so
            ' a WB of 16 gives 9.6.
            .LowPressureSaturationTemperature = currentInsideTempWB - (((defaultistTempWB - lowPressureSaturationTemperatureTmp) * Me._preCapacityRatioQi * currentCap / 100))
            .DeltaTe = currentInsideTempWB - .LowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                ' The DeltaTc/DeltaTe ratio is stored so that later steps can rescale DeltaTe from
                ' a changed DeltaTc while keeping the two in proportion.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' The saturation temperature is re-based on the outside temperature actually used, and
            ' this pre-clamp value is kept for later scaling.
            .HighPressureSaturationTemperature = currentOutsideTempDB + .DeltaTc
            Dim resultHighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            If .CompCOP <> 0 Then
                ' Capacity is rounded to one decimal with midpoint away from zero (22.45 becomes
                ' 22.5). If COP is zero, CompInput keeps its previous value.
                _preCapacity = Math.Round(Me._parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * currentCap / 100, 1, MidpointRounding.AwayFromZero)
                .CompInput = _preCapacity / .CompCOP
            End If

            .FanInput = 0

            Dim targetOutdoorUnitFanInput As New Dictionary(Of Integer, Decimal)
            number = 1 '連番

            For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

                Dim fanInput As Decimal = Formula_FanInput(
                                            targetOutdoorUnit.CoolFanRPM, targetOutdoorUnit.CoolFanCount,
                                            targetOutdoorUnit.HorsePower, Me._parent.CalculationMode)
                targetOutdoorUnitFanInput.Add(number, fanInput)
                .FanInput += fanInput
                number += 1
            Next

            For tmp As Integer = 1 To 4
                If Not targetOutdoorUnitFanInput.ContainsKey(tmp) Then
                    Continue For
                End If
            Next

            ' InputRatio is left unchanged if the standard outside input is zero.
            .OutsideInput = .CompInput + .FanInput
            If _resultST.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultST.OutsideInput
            End If


            'HP/LP <= CD * 2.1 - 0.1処理の前半部分
            _preHighPressure = _preHighPressure_Ratio2point1 * (.LowPressure + 0.1) - 0.1

            ' Raises the high pressure to the floor computed from the low pressure, so the ratio
            ' recomputed below, (HP+0.1)/(LP+0.1), is at least _preHighPressure_Ratio2point1.
            If .HighPressure <= _preHighPressure Then
                .HighPressure = _preHighPressure
            End If

            ' Holds the high pressure after the floor; it is at or below _preHighPressure only
            ' when the floor was applied or the pressure already sat exactly on it.
            Dim resultHighPressure As Decimal = .HighPressure

            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' The saturation temperature is re-derived from the floored pressure except when
            ' capacity is 100 in the standard-temperature case, or in the DB35 case with a
            ' standard inside WB.
            If currentCap <> 100 OrElse Not isDefaultTemp Then
                If Not isDb35 OrElse currentInsideTempWB <> defaultistTempWB Then
                    .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)
                End If
            End If

            ' The compressor's input budget is the standard outside input times PiRatio, less the
            ' fan input; a larger compressor input triggers a new compression ratio, computed from
            ' the pre-floor saturation temperature.
            _preOutsideInput = _resultST.OutsideInput * Me._parent.PiRatio
            _preCompInput = _preOutsideInput - .FanInput
            ' Snapshots taken so that later steps run only when a value actually changed.
            Dim temCompressionRatio As Decimal = .CompressionRatio

            Dim tempHighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
            If .CompInput > _preCompInput Then
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(currentOutsideTempDB,
                                                                                currentInsideTempWB,
                                                                                .DeltaTc,
                                                                                .DeltaTe,
                                                                                _resultST.DeltaTe,
                                                                                resultHighPressureSaturationTemperature,
                                                                                .LowPressureSaturationTemperature,
                                                                                _preCompInput,
                                                                                _parent.WholeOutdoorUnits.CoolRatedCapacity)
            End If

            ' A new high saturation temperature is looked up only if the compression ratio
            ' changed, and DeltaTc is re-derived only if that temperature changed.
            If temCompressionRatio <> .CompressionRatio Then
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(
                                                        currentOutsideTempDB,
                                                        currentInsideTempWB,
                                                        .DeltaTc,
                                                        .DeltaTe,
                                                        .HighPressureSaturationTemperature,
                                                        .LowPressureSaturationTemperature,
                                                        .CompressionRatio)
            End If
            If tempHighPressureSaturationTemperature <> .HighPressureSaturationTemperature Then
                .DeltaTc = .HighPressureSaturationTemperature - currentOutsideTempDB
            End If

            ' Keeps the stored proportion: with a ratio of 1.5, a DeltaTc of 9 gives a DeltaTe of
            ' 6, and the low saturation temperature follows from the WB.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            .LowPressureSaturationTemperature = currentInsideTempWB - .DeltaTe

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' This pressure, before the max-pressure cap, decides whether the three max-pressure
            ' adjustments below run.
            Dim resultHighPressure_1 As Decimal = .HighPressure

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1 <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1) / (.LowPressure + 0.1)
            End If
            ' Only the saturation temperature is capped to the MaxPressure value here;
            ' HighPressure is recomputed from it a few lines later.
            If .HighPressure > Me._parent.MaxPressure Then
                .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(Me._parent.MaxPressure)
            End If
            Dim checkHighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature

            ' If the temperature differs from the snapshot taken before the budget step, DeltaTc
            ' follows it; otherwise the first DeltaTc is put back.
            If tempHighPressureSaturationTemperature <> .HighPressureSaturationTemperature Then
                .DeltaTc = .HighPressureSaturationTemperature - currentOutsideTempDB
            Else
                .DeltaTc = resultDeltaTc
            End If


            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = currentInsideTempWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1 <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1) / (.LowPressure + 0.1)
            End If

            ' At max pressure, the low saturation temperature is scaled by the ratio of capped to
            ' pre-floor high saturation temperature: 60/64 times 8 gives 7.5. The pre-floor value
            ' must be nonzero.
            If resultHighPressure_1 >= Me._parent.MaxPressure Then
                .LowPressureSaturationTemperature =
                    (.HighPressureSaturationTemperature / resultHighPressureSaturationTemperature) *
                    .LowPressureSaturationTemperature
            End If
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If .LowPressure + 0.1 <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1) / (.LowPressure + 0.1)
            End If


            ' DeltaTe and its ratio to DeltaTc are rebuilt from the adjusted low side before the
            ' max-pressure recalculations use them.
            .DeltaTe = currentInsideTempWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' At max pressure, the compression ratio is recalculated against the same compressor
            ' budget, now from the capped temperatures, and the high saturation temperature is
            ' looked up again from that ratio.
            If resultHighPressure_1 >= Me._parent.MaxPressure Then
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(
                                    currentOutsideTempDB,
                                    currentInsideTempWB,
                                    .DeltaTc,
                                    .DeltaTe,
                                    Me._resultST.DeltaTe,
                                    .HighPressureSaturationTemperature,
                                    .LowPressureSaturationTemperature,
                                    Me._preCompInput,
                                    _parent.WholeOutdoorUnits.CoolRatedCapacity)

            End If

            If resultHighPressure_1 >= Me._parent.MaxPressure Then
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(
                                    currentOutsideTempDB,
                                    currentInsideTempWB,
                                    .DeltaTc,
                                    .DeltaTe,
                                    .HighPressureSaturationTemperature,
                                    .LowPressureSaturationTemperature,
                                    .CompressionRatio)

            End If
            ' Compared with the value after the cap, so DeltaTc and DeltaTe change only if the
            ' lookup above moved the temperature.
            If checkHighPressureSaturationTemperature <> .HighPressureSaturationTemperature Then
                .DeltaTc = .HighPressureSaturationTemperature - currentOutsideTempDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' Capacity ratio is the evaporating difference relative to a reference times capacity:
            ' a DeltaTe of 6 against a standard 7.5 at capacity 100 gives 0.8. The
            ' standard-temperature branch gives capacity/100 for a nonzero DeltaTe. The last
            ' branch needs _resultTempST already calculated.
            If isCapa100 OrElse currentCap = 100 Then
                .CapacityRatio = (.DeltaTe / _resultST.DeltaTe) * currentCap / 100
            ElseIf isDefaultTemp Then
                .CapacityRatio = (.DeltaTe / .DeltaTe) * currentCap / 100
            Else
                .CapacityRatio = (.DeltaTe / Me._resultTempST.DeltaTe) * currentCap / 100
            End If


            .CapacityRatio_HiTemp = .CapacityRatio

            ' Derating above 43: at 46 the factor is 1-(3/3)*0.01 = 0.99; at 49 it is 1-(3/6)*0.19
            ' = 0.905; at 43 or below the ratio is unchanged.
            If currentOutsideTempDB > 46 Then
                .CapacityRatio_HiTemp = .CapacityRatio * (1 - ((currentOutsideTempDB - 46) / 6) * 0.19D)
            ElseIf currentOutsideTempDB > 43 Then
                .CapacityRatio_HiTemp = .CapacityRatio * (1 - ((currentOutsideTempDB - 43) / 3) * 0.01D)
            Else
                .CapacityRatio_HiTemp = .CapacityRatio
            End If
            .CapacityRatio_Flow18 = .CapacityRatio_HiTemp
            ' Below 100 % capacity, the capacity ratio is bounded by a reference: the standard
            ' result, or the capacity-100 high-temperature ratio when temperatures differ from
            ' standard. Values are rounded to 15 places so that near-equal decimals compare equal.
            If currentCap < 100 Then
                Dim resultCapacityRatioDb35 As Decimal = _resultST.CapacityRatio
                If Not isDefaultTemp AndAlso (currentOutsideTempDB <> defaultOutsideTempDB OrElse
                    currentInsideTempWB <> defaultistTempWB) Then
                    resultCapacityRatioDb35 = _resultRate100.CapacityRatio_HiTemp
                End If

                Dim resultCapacityRatio_HiTemp As Decimal = Math.Round(.CapacityRatio_HiTemp, 15)
                resultCapacityRatioDb35 = Math.Round(resultCapacityRatioDb35, 15)
                If resultCapacityRatio_HiTemp > resultCapacityRatioDb35 Then
                    .CapacityRatio_Flow18 = resultCapacityRatioDb35
                Else
                    ' Below the reference and below the WB-ratio capacity, the smaller of the two
                    ' is taken: a value of 0.70 with reference 0.75 and WB-ratio capacity 0.72
                    ' gives 0.72. Otherwise the derated value stays.
                    Dim resultCapaRateTmp As Decimal = (_preCapacityRatioQi * currentCap / 100)
                    If resultCapacityRatio_HiTemp < resultCapacityRatioDb35 AndAlso
                        resultCapacityRatio_HiTemp < Math.Round(resultCapaRateTmp, 15) Then
                        If resultCapacityRatioDb35 < Math.Round(resultCapaRateTmp, 15) Then
                            .CapacityRatio_Flow18 = resultCapacityRatioDb35
                        Else
                            .CapacityRatio_Flow18 = resultCapaRateTmp
                        End If
                    Else
                        .CapacityRatio_Flow18 = .CapacityRatio_HiTemp
                    End If
                End If
            End If
            .DeltaTc = .HighPressureSaturationTemperature - currentOutsideTempDB

            ' For the capacity-100 and final cases whose high pressure was floored, mass flow
            ' keeps the DB35 product of mass and DeltaTc: 10*8 divided by a DeltaTc of 10 gives 8.
            ' _resultDB35 must already be filled.
            If Not isDb35 AndAlso Not isDefaultTemp AndAlso
                resultHighPressure <= _preHighPressure Then
                .OutsideMassQuantity = _resultDB35.OutsideMassQuantity * _resultDB35.DeltaTc / .DeltaTc
            End If

            ' Converts the mass back to volume, the inverse of the division by the air ratio
            ' capacity.
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity


            ' Only keys 1 to 4 are rescaled by the new/old mass ratio, so units after the fourth
            ' keep their first volumes. A zero saved mass would make this division throw.
            For tmp As Integer = 1 To 4
                If Not targetOutdoorUnitVolumeWindQuantity.ContainsKey(tmp) Then
                    Continue For
                End If

                targetOutdoorUnitVolumeWindQuantity(tmp) =
                    targetOutdoorUnitVolumeWindQuantity(tmp) * .OutsideMassQuantity / preOutdoorUnitMassQuantity
            Next

            Dim targetOutdoorUnitFanRPMs As New Dictionary(Of Integer, Decimal)
            number = 1 '連番

            ' A fan speed is derived only for units whose rescaled volume is nonzero; units
            ' without an entry get no speed and add no fan input later.
            For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
                '変化後の風量にかかわる室外機ON台数の機器は
                'ファン回転数=現在計算処理中の機器風量となるファン回転数
                If targetOutdoorUnitVolumeWindQuantity.ContainsKey(number) AndAlso
                    targetOutdoorUnitVolumeWindQuantity(number) <> 0 Then

                    Dim fanRPM As Decimal = Formula_FanRPM(targetOutdoorUnitVolumeWindQuantity(number),
                                                           targetOutdoorUnit.CoolFanCount,
                                                           targetOutdoorUnit.HorsePower,
                                                           _parent.CalculationMode)

                    targetOutdoorUnitFanRPMs.Add(number, fanRPM)
                End If

                number += 1
            Next

            'ON台数分の処理を行う。ファン回転数
            number = 1 '連番
            ' Caps each derived speed at the unit's own cooling fan RPM, so a higher airflow need
            ' never raises a fan above its configured speed.
            For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

                If targetOutdoorUnitFanRPMs.ContainsKey(number) AndAlso
                    targetOutdoorUnitFanRPMs(number) > targetOutdoorUnit.CoolFanRPM Then
                    targetOutdoorUnitFanRPMs(number) = targetOutdoorUnit.CoolFanRPM
                End If

                number += 1
            Next

            ' Compressor input is rated capacity times the bounded capacity ratio divided by the
            ' COP from the final compression ratio; with a zero COP the previous CompInput
            ' remains.
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            If .CompCOP <> 0 Then
                '圧縮機入力 = ラインナップ(上記定格能力) * 能力比 / パラメータシートK 圧縮機COP
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio_Flow18 / .CompCOP
            End If
            number = 1 '連番
            ' Fan input is reset and summed again only over units that have both a speed and an
            ' earlier fan input entry.
            .FanInput = 0

            For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

                If targetOutdoorUnitFanRPMs.ContainsKey(number) AndAlso
                    targetOutdoorUnitFanInput.ContainsKey(number) Then
                    targetOutdoorUnitFanInput(number) = Formula_FanInput(targetOutdoorUnitFanRPMs(number),
                                                                         targetOutdoorUnit.CoolFanCount,
                                                                         targetOutdoorUnit.HorsePower,
                                                                         Me._parent.CalculationMode)

                    .FanInput += targetOutdoorUnitFanInput(number)
                End If

                number += 1
            Next
            .OutsideInput = .CompInput + .FanInput


            ' Unlike the earlier guarded division, this one requires a nonzero standard outside
            ' input.
            .InputRatio = .OutsideInput / _resultST.OutsideInput

            ' All three corrections default to the raw input ratio and change only below 100 %
            ' capacity.
            Dim citytmp1931 As Decimal = .InputRatio
            Dim citytmp1934 As Decimal = .InputRatio
            Dim citytmp1937 As Decimal = .InputRatio


            ' Cubic in the input ratio, using Double powers mixed with Decimal terms: an input
            ' ratio of 1 gives 0.1186219205-0.4140193152+1.3847539233-0.0891683585 = 1.0001881701.
            If currentCap < 100 Then
                'CITYMU# 設定
                citytmp1931 = 0.1186219205 * Math.Pow(CDbl(.InputRatio), 3) -
                                    0.4140193152 * Math.Pow(CDbl(.InputRatio), 2) +
                                    1.3847539233D * .InputRatio - 0.0891683585

                citytmp1934 = citytmp1931
                ' The first branch tests the parent's real outside temperature, not the case's: at
                ' 32 the factor is 0.0074130672*32+0.7405426496 ≈ 0.97776. When the case uses the
                ' default outside temperature, neither branch applies.
                If currentOutsideTempDB < defaultOutsideTempDB AndAlso
                    _parent.OutsideTemperature.CoolDB > 30 Then
                    citytmp1934 = (0.0074130672D * currentOutsideTempDB +
                                   0.7405426496D) * citytmp1931
                ElseIf currentOutsideTempDB < defaultOutsideTempDB Then
                    citytmp1934 = 0.962934664228612D * citytmp1931
                End If
                citytmp1937 = citytmp1934
                ' Inside this branch capacity is below 100, so _resultST becomes the reference
                ' only in the standard-temperature case.
                Dim results As PACCalculationCoolResultBase2 = _resultRate100
                If currentCap = 100 OrElse isDefaultTemp Then
                    results = _resultST
                End If
                Dim resultCapacityRatio_HiTemp As Decimal = Math.Round(.CapacityRatio_HiTemp, 15)
                Dim resultCapacityRatioDefault As Decimal = Math.Round(results.CapacityRatio_HiTemp, 15)
                ' Same decision shape as the capacity bounding above: above the reference, the
                ' reference's second correction is copied; below both bounds, either that or a
                ' ratio rebuilt from the WB-ratio capacity; otherwise the second correction stays.
                If resultCapacityRatio_HiTemp > resultCapacityRatioDefault Then
                    citytmp1937 = results.InputRatio_Correct2
                Else
                    Dim resultCityMul_Calc As Decimal = (_preCapacityRatioQi * currentCap / 100)
                    If resultCapacityRatio_HiTemp < resultCapacityRatioDefault AndAlso
                        resultCapacityRatio_HiTemp < Math.Round(resultCityMul_Calc, 15) Then
                        If resultCapacityRatioDefault < Math.Round(resultCityMul_Calc, 15) Then
                            citytmp1937 = results.InputRatio_Correct2
                        Else
                            citytmp1937 = ((resultCityMul_Calc) * _parent.WholeOutdoorUnits.CoolRatedCapacity /
                                        .CompCOP + .FanInput) / _resultST.OutsideInput
                        End If
                    End If
                End If
            End If
            .InputRatio_Correct1 = citytmp1931
            .InputRatio_Correct2 = citytmp1934
            .InputRatio_Correct3 = citytmp1937
            ' Because InputRatio is OutsideInput divided by the standard input, this equals
            ' capacity ratio times rated capacity over OutsideInput.
            If .OutsideInput <> 0 Then
                .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.CoolRatedCapacity) /
                       (_resultST.OutsideInput * .InputRatio)
            End If
        End With

    End Sub

#End Region

#Region " 計算メソッド KAN F 2way "

    ''' <summary>
    ''' Every shown path returns True; the outputs are the shared fields _inputRatio,
    ''' _capacityRatio, _COP and _outsideInput. The capacity factor is clamped at 130 and compressed
    ''' above 100: 120 gives 0.25*120+75 = 105, that is 1.05, while 80 gives 0.8.
    ''' </summary>
    Private Function Calculation_KanF2way() As Boolean
        Me._forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        If Me._forCalcCapacityRatio > 130 Then
            Me._forCalcCapacityRatio = 130
        End If
        If Me._forCalcCapacityRatio > 100 Then
            Me._forCalcCapacityRatio = 0.25 * Me._forCalcCapacityRatio + 75
        End If
        Me._forCalcCapacityRatio /= 100

        '各計算結果の各々の室外機数だけの結果オブジェクトを作成
        For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

            ' Each outdoor unit gets its own entry in all three result objects, with the same
            ' order as OutdoorUnits.
            Dim result1 As New PACResultOutdoorUnit()
            result1.OutdoorUnit = targetOutdoorUnit
            Me._resultBase1.OutdoorUnitResults.Add(result1)

            Dim result2 As New PACResultOutdoorUnit()
            result2.OutdoorUnit = targetOutdoorUnit
            Me._resultBase2.OutdoorUnitResults.Add(result2)

            Dim result3 As New PACResultOutdoorUnit()
            result3.OutdoorUnit = targetOutdoorUnit
            Me._result.OutdoorUnitResults.Add(result3)
        Next

        '風量比計算
        If Me._defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Same WB ratio as in the 2-way method, using the parent's inside wet-bulb
            ' temperature.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4) / (Me._defaultInsideTemperature.CoolWB - 4)
        End If

        'P20 WB19 or WB27.5　標準工況計算の手相
        CalculationST_KanF2way()

        'ST条件の計算が正常に完了した場合
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 _
            And _parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB _
            And _parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB Then

            ' When capacity and both temperatures are standard, ratios are exactly 1 and input and
            ' COP come straight from the baseline.
            _inputRatio = 1

            _capacityRatio = 1

            _outsideInput = Me._resultBase1.OutsideInput

            _COP = Me._resultBase1.COP

            Return True
        End If

        Me._wb19CapacityRatio = 0
        Me._wb19InputRatio = 0

        'WB19の取得
        If _parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB _
                AndAlso Me._forCalcCapacityRatio > 1 _
                AndAlso _parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB Then

            '計算実行
            Dim currentInsideTempWB As Decimal = _parent.InsideTemperature.CoolWB
            ' The shared parent temperature is temporarily set to the default so that the
            ' following steps compute the standard-WB case, and is restored afterwards; later
            ' steps read the restored value.
            _parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB

            '計算に必要なデータを予め取得
            CalculationPreparation_KanF2way()
            CalculationOutsideTemperature35_KanF2way()

            Me._wb19CapacityRatio = Me._resultBase2.CapacityRatio
            Me._wb19InputRatio = Me._resultBase2.InputRatio

            _parent.InsideTemperature.CoolWB = currentInsideTempWB

        End If

        '計算に必要なデータを予め取得
        CalculationPreparation_KanF2way()

        'AAA室外温度が標準?Qはい エンドへ
        CalculationOutsideTemperature35_KanF2way()

        'AAA室外温度が標準?Qすべて標準計算の値を結果として、コマンド完了
        If _parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB Then
            ' At the standard outside temperature, the outside-temperature step already gives the
            ' answer, so the final step is skipped.
            _inputRatio = Me._resultBase2.InputRatio

            _capacityRatio = Me._resultBase2.CapacityRatio

            _COP = Me._resultBase2.COP

            _outsideInput = Me._resultBase2.OutsideInput

            Return True
        Else
            'WB19の取得
            If Me._forCalcCapacityRatio > 1 AndAlso _parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB Then

                ' Same temporary WB swap as above, but with the final step, so the WB19 values
                ' come from _result.
                Me._wb19CapacityRatio = 0
                Me._wb19InputRatio = 0

                Dim currentInsideTempWB As Decimal = _parent.InsideTemperature.CoolWB
                _parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB

                '計算に必要なデータを予め取得
                CalculationPreparation_KanF2way()
                CalculationOutsideTemperature35_KanF2way()
                CalculationFinal_KanF2way()
                Me._wb19CapacityRatio = Me._result.CapacityRatio
                Me._wb19InputRatio = Me._result.InputRatio
                _parent.InsideTemperature.CoolWB = currentInsideTempWB
            End If

            '計算に必要なデータを予め取得
            CalculationPreparation_KanF2way()
            CalculationOutsideTemperature35_KanF2way()
            ' This run with the real inside WB overwrites _result, so the WB19 values must be
            ' copied out before it.
            CalculationFinal_KanF2way()

            _inputRatio = Me._result.InputRatio

            _capacityRatio = Me._result.CapacityRatio

            _COP = Me._result.COP

            _outsideInput = Me._result.OutsideInput

            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds the standard baseline in _resultBase1 from default temperatures, the whole unit's
    ''' rated pressures and full rated capacity; later ratios divide by values from such a baseline.
    ''' </summary>
    Private Sub CalculationST_KanF2way()
        '計算
        Me._resultBase1.AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)

        Me._resultBase1.OutsideVolumeWindQuantity = 0

        For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

            Me._resultBase1.OutsideVolumeWindQuantity += Formula_VolumeWindQuantity(
                        targetOutdoorUnit.CoolFanRPM, targetOutdoorUnit.CoolFanCount,
                        targetOutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        ' As in the 2-way method, a zero air ratio capacity leaves the mass quantity unchanged.
        If Me._resultBase1.AirRatioCapacity <> 0 Then
            Me._resultBase1.OutsideMassQuantity = Me._resultBase1.OutsideVolumeWindQuantity / Me._resultBase1.AirRatioCapacity
        End If

        'STだけ使っているので、結果などは作らない
        Dim temJishoTmp As Decimal = Me._defaultOutsideTemperature.CoolDB + Me._resultBase1.DeltaTc


        Dim temWholeHighPressure As Decimal
        Dim temWholeLowPressure As Decimal

        With Me._resultBase1
            temWholeHighPressure = Me._parent.WholeOutdoorUnits.CoolHighPressure
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(temWholeHighPressure)

            temWholeLowPressure = Me._parent.WholeOutdoorUnits.CoolLowPressure
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(temWholeLowPressure)

            ' Both temperature differences are measured from the default temperatures, and their
            ' ratio is stored only when DeltaTe is nonzero.
            .DeltaTc = .HighPressureSaturationTemperature -
            Me._defaultOutsideTemperature.CoolDB
            .DeltaTe = Me._defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .HighPressureSaturationTemperature = Me._defaultOutsideTemperature.CoolDB +
                                                 .DeltaTc

            temJishoTmp = Me._defaultOutsideTemperature.CoolDB + .DeltaTc


            .HighPressure = Formula_HighPressure(temJishoTmp)

            ' The low pressure is used only inside this ratio and is not stored on the result.
            .CompressionRatio = (.HighPressure + 0.1D) / (Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            If .CompCOP <> 0 Then
                ' With a capacity ratio of 1, compressor input is the rated capacity divided by
                ' COP; a zero COP leaves it unchanged.
                .CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If

            .FanInput = 0

            For Each targetOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
                .FanInput += Formula_FanInput(targetOutdoorUnit.CoolFanRPM,
                                              targetOutdoorUnit.CoolFanCount,
                                              targetOutdoorUnit.HorsePower,
                                              Me._parent.CalculationMode)
            Next

            .OutsideInput = .CompInput + .FanInput

            If .OutsideInput <> 0 Then
                ' Baseline COP is rated capacity over total input, left unchanged when the input
                ' is zero.
                .COP = Me._parent.WholeOutdoorUnits.CoolRatedCapacity /
                    .OutsideInput
            End If

        End With

    End Sub

#End Region

End Class
