' Computes heating-mode outdoor unit results for a two-way heat-source system. A reference pass at
' the default temperatures fills _resultBase1 from the rated high and low pressures. A preparation
' step then derives the _pre* fields from that pass and the actual temperatures. A final pass
' works from air properties through low pressure, capacity ratio, high pressure and compressor COP
' to the outdoor input and COP. Calculation_KanF2way sets the order, switching _parent's
' temperatures to the defaults for a first preparation and temperature pass before it restores the
' real values. The result objects _resultBase1, _resultBase2, _resultBase3 and _result, and fields
' such as _forCalcCapacityRatio and _toRatedCapacitySurplusEnergy, are shared between the steps,
' so each step relies on earlier ones having written them.
Option Strict Off
Option Explicit On

Imports System.Math


Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase


#Region "メンバー変数"          '----------------------------------------------------------

#End Region


#Region "Calculation"           '----------------------------------------------------------
    '///////////////////////////////////////////////////
    '感温2way
    Private Sub CalculationFinal_Eu7capa2way(ByVal isRate100 As Boolean)
        '根拠資料：KROB35KJ19A220-05_マルチ設計係数_室外・Eu7To2way_20211129.pdf


        Dim result As PACCalculationHeatResultBase2
        ' With isRate100 True the results go into _resultBase3, otherwise into _result. The
        ' corrections near the end compare against _resultBase3. When the target is _resultBase3
        ' itself, those comparisons change nothing, since a value is neither greater nor less than
        ' itself.
        If isRate100 = True Then
            result = _resultBase3
        Else
            result = _result
        End If
        With result
            '-------------------------------------------------------------------
            '空気物性
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)                          '外気比体積
            ' Air properties are taken at the actual outside wet-bulb temperature, not at the
            ' default one used by the reference pass.
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)      '外気絶対湿度
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '外気風量
            .OutsideVolumeWindQuantity = 0          '外気風量
            ' Each unit's air volume is stored on its own result and added to the total. The total
            ' divided by the specific volume gives the air mass, which keeps its prior value if
            ' the specific volume is zero.
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                data.VolumeWindQuantity = Formula_CapacityWindQuantity(data.OutdoorUnit.HeatFanRPM, data.OutdoorUnit.HeatFanCount, data.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += data.VolumeWindQuantity
            Next


            '外気質量
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            'ΣΔE
            '△E修正
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            '送風比
            Dim saveCapacityWindQuantity As Decimal = 0
            Dim AirRatioCapacity As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)                          '外気比体積
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                saveCapacityWindQuantity += Formula_CapacityWindQuantity(data.OutdoorUnit.HeatFanRPM, data.OutdoorUnit.HeatFanCount, data.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            ' DeltaE_Revision is the reference enthalpy drop (_resultBase2's outside enthalpy
            ' minus the prepared low-pressure enthalpy) scaled by _preCapacityRatioQi. SigmaDeltaE
            ' then scales it by reference mass over current mass, e.g. 10 × 100 / 80 = 12.5, so
            ' less air gives a larger drop. With a zero specific volume SigmaDeltaE is not written
            ' and keeps whatever value it had.
            If AirRatioCapacity <> 0 Then
                saveCapacityWindQuantity = saveCapacityWindQuantity / AirRatioCapacity
                'ΣΔE
                .SigmaDeltaE = .DeltaE_Revision * _resultBase2.OutsideMassQuantity / .OutsideMassQuantity
            Else
                saveCapacityWindQuantity = 0
            End If

            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '低圧飽和エンタルピ
            Dim saveEbase As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            ' The low-pressure saturation enthalpy is the saturated value at the outside wet bulb
            ' lowered by SigmaDeltaE. The copy in SaveLowPressureSaturationEnthalpy is needed
            ' because the working field is overwritten below, while the saved one feeds the
            ' comparison with _resultBase2 and LPcalc_miniVRF.
            If saveEbase <> 0 Then
                .LowPressureSaturationEnthalpy = saveEbase - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            'ΔC,ΔE
            '計算
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            ' DeltaTc starts from the prepared high-pressure saturation temperature. The
            ' DeltaTc/DeltaTe ratio captured here is reused further down to rebuild DeltaTe once
            ' the capacity ratio is known.
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '低圧Pl
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            '回転圧縮比
            If .LowPressure + 0.1D <> 0 Then
                ' 0.1 is added to both pressures before dividing; this ratio is replaced later,
                ' once the final high pressure is known.
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            ' Below 6 on the outside wet bulb, the low pressure is recomputed by LPcalc_miniVRF.
            ' Either way, the saturation temperature and enthalpy on the next lines are rederived
            ' from whichever low pressure is in effect.
            If _parent.OutsideTemperature.HeatWB < 6D Then
                'LP再計算
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            Dim savePreCapacityRatioQi As Decimal = 0
            ' When this run's saved low enthalpy is below _resultBase2's, Capa_calc_miniVRF gives
            ' a factor that is applied to _preCapacityRatioQi; otherwise _preCapacityRatioQi is
            ' used unchanged.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                savePreCapacityRatioQi = Capa_calc_miniVRF(saveEbase, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                savePreCapacityRatioQi = _preCapacityRatioQi
            End If
            ' CapacityRatioRatedHz takes the smaller of the two, so it never exceeds
            ' _preCapacityRatioQi.
            If savePreCapacityRatioQi > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = savePreCapacityRatioQi
            End If
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '容量比
            _toRatedCapacitySurplusEnergy = 0
            ' The whole-unit surplus energy is divided by _forCalcCapacityRatio and passed through
            ' Flowchart_ToRatedCapacitySurplusEnergy. With a zero ratio the field stays 0, which
            ' makes the product below zero.
            If _forCalcCapacityRatio <> 0 Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
            End If
            ' CapacityRatioMaxHz is min(RatedHz × surplus, _preCapacityRatioQi) ×
            ' _forCalcCapacityRatio. For example, RatedHz 0.9, surplus 1.2, Qi 1.0 and ratio 0.8
            ' give min(1.08, 1.0) × 0.8 = 0.8.
            If (.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy) < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            'ΔC,ΔE
            If _preCapacityRatioQi <> 0 Then
                ' The prepared condensing temperature difference is scaled by
                ' CapacityRatioMaxHz/_preCapacityRatioQi and added back to the indoor dry bulb, so
                ' a lower capacity ratio lowers the high-pressure saturation temperature. With Qi
                ' zero the previous value is kept.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB
            End If
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '計算
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' DeltaTe is rebuilt from the new DeltaTc and the earlier ratio only when
            ' CapacityRatioMaxHz exceeds CapacityRatioRatedHz, which keeps the DeltaTc/DeltaTe
            ' proportion. Otherwise DeltaTe follows the current low-pressure saturation
            ' temperature.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                If .DeltaTcDivideDeltaTe <> 0 Then
                    .DeltaTe = (.DeltaTc / .DeltaTcDivideDeltaTe)
                End If
            End If

            ' Low-pressure saturation temperature, enthalpy and pressure are all rederived from
            ' the final DeltaTe, so they agree with each other.
            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '圧縮機COP
            If .LowPressure + 0.1D <> 0 Then
                ' The compression ratio now uses the final high and low pressures and drives the
                ' compressor COP.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If .CompCOP + 1D <> 0 Then
                ' Compressor input is rated heating capacity × CapacityRatioMaxHz / (CompCOP + 1);
                ' it is left unchanged if CompCOP is −1.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1D)
            End If
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            .FanInput = 0
            ' Fan input is recomputed per unit and summed; its formula takes no capacity ratio.
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                data.FanInput = Formula_FanInput(data.OutdoorUnit.HeatFanRPM, data.OutdoorUnit.HeatFanCount, data.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += data.FanInput
            Next


            .OutsideInput = .CompInput + .FanInput
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '入力比、容量比
            If _ratedCalcInput <> 0 Then
                .InputRatio = .OutsideInput / _ratedCalcInput
            End If
            ' InputRatio is outdoor input over _ratedCalcInput. Above _parent.PiRatio, CAPA_R_calc
            ' is handed CapacityRatio together with the current temperatures, pressures and
            ' _preCompInput; otherwise the capacity ratio is simply CapacityRatioMaxHz.
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _saveResult2DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            .CapacityRatio_Correct1 = .CapacityRatio
            ' Only when the connection ratio is below 1, a capacity ratio above _resultBase3's is
            ' cut to it. One below both _resultBase3's and the cap _preCapacityRatioQi ×
            ' _forCalcCapacityRatio is raised to the smaller of those two, e.g. cap 1.0 × 0.8 =
            ' 0.8, base3 0.75, ratio 0.7 → 0.75. This method writes _resultBase3 only when
            ' isRate100 is True.
            If _forCalcCapacityRatio < 1 Then
                If .CapacityRatio > _resultBase3.CapacityRatio Then
                    .CapacityRatio_Correct1 = _resultBase3.CapacityRatio
                Else
                    Dim saveCapacityRatioMaxHz As Decimal = _preCapacityRatioQi * _forCalcCapacityRatio
                    If .CapacityRatio < _resultBase3.CapacityRatio AndAlso .CapacityRatio < saveCapacityRatioMaxHz Then
                        If _resultBase3.CapacityRatio < saveCapacityRatioMaxHz Then
                            .CapacityRatio_Correct1 = _resultBase3.CapacityRatio
                        Else
                            .CapacityRatio_Correct1 = saveCapacityRatioMaxHz
                        End If
                    End If
                End If
            End If
            '-------------------------------------------------------------------


            '-------------------------------------------------------------------
            '2回目計算
            Dim minCompressionRatio As Decimal = _parent.DefaultCompression
            ' A zero DefaultCompression falls back to 1.9. The compression ratio is raised to this
            ' floor before COP is recomputed, so the second compressor COP never uses a ratio
            ' below it.
            If minCompressionRatio = 0D Then minCompressionRatio = 1.9D
            If .CompressionRatio < minCompressionRatio Then
                .CompressionRatio = minCompressionRatio
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If .CompCOP + 1D <> 0 Then
                ' The second compressor input uses the corrected CapacityRatio_Correct1 instead of
                ' CapacityRatioMaxHz.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio_Correct1 / (.CompCOP + 1D)
            End If

            .OutsideInput = .CompInput + .FanInput
            .OutsideInput_Collect1 = .OutsideInput

            ' OutsideInput_Collect1 follows the same branches as CapacityRatio_Correct1. Where the
            ' capacity was replaced by _resultBase3's, it takes _resultBase3's input. Where the
            ' capacity was set to the cap, it recomputes compressor input at that cap and adds the
            ' fan input.
            If _forCalcCapacityRatio < 1 Then
                If .CapacityRatio > _resultBase3.CapacityRatio Then
                    .OutsideInput_Collect1 = _resultBase3.OutsideInput
                Else
                    Dim saveCapacityRatioMaxHz As Decimal = _preCapacityRatioQi * _forCalcCapacityRatio
                    If .CapacityRatio < _resultBase3.CapacityRatio AndAlso .CapacityRatio < saveCapacityRatioMaxHz Then
                        If _resultBase3.CapacityRatio < saveCapacityRatioMaxHz Then
                            .OutsideInput_Collect1 = _resultBase3.OutsideInput
                        Else
                            If .CompCOP + 1D <> 0 Then
                                .OutsideInput_Collect1 = (saveCapacityRatioMaxHz * _parent.WholeOutdoorUnits.HeatRatedCapacity / (.CompCOP + 1D)) + .FanInput
                            End If
                        End If
                    End If
                End If
            End If

            ' Collect2 caps the input at _resultBase3's Collect1, again only for a connection
            ' ratio below 1.
            .OutsideInput_Collect2 = .OutsideInput_Collect1
            If _forCalcCapacityRatio < 1 Then
                If .OutsideInput_Collect1 > _resultBase3.OutsideInput_Collect1 Then
                    .OutsideInput_Collect2 = _resultBase3.OutsideInput_Collect1
                End If
            End If


            If _ratedCalcInput <> 0 Then
                .InputRatio = .OutsideInput_Collect2 / _ratedCalcInput
            End If
            If _ratedCalcInput * .InputRatio <> 0 Then
                ' Because InputRatio was just set from _ratedCalcInput, this divisor equals
                ' OutsideInput_Collect2. COP is therefore rated capacity × CapacityRatio_Correct1
                ' / corrected input.
                .COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio_Correct1) / (_ratedCalcInput * .InputRatio)
            End If
            '-------------------------------------------------------------------

        End With
    End Sub


    '///////////////////////////////////////////////////
    '感温2way（空気熱源全型式 MiniVRFも可）
    Private Function Calculation_KanF2way() As Boolean
        '初期値
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        '上限をつける
        If _forCalcCapacityRatio > 130 Then
            ' The indoor/outdoor capacity ratio, in percent, is capped at 130.
            _forCalcCapacityRatio = 130D
        End If
        '100%を超える時
        If _forCalcCapacityRatio > 100 Then
            ' Above 100, only a quarter of the excess counts: 120 → 0.25 × 120 + 75 = 105, and the
            ' cap 130 → 107.5. After division by 100 the factor is at most 1.075.
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75          '100%を超える時：超えることのできる容量の割合（超える分は25%が限界）
        End If
        '容量割合の頭に付くデータ(通常100で割るので比較の時は頭に100も付ける。)
        _forCalcCapacityRatio /= 100


        ' Each outdoor unit gets its own fresh result entry in _resultBase1, _resultBase2 and
        ' _result, so each pass stores per-unit air volume and fan input separately; _resultBase3
        ' gets none here.
        For Each data As PACOutdoorUnit In _parent.OutdoorUnits
            Dim saveResult As PACResultOutdoorUnit

            saveResult = New PACResultOutdoorUnit
            saveResult.OutdoorUnit = data
            _resultBase1.OutdoorUnitResults.Add(saveResult)

            saveResult = New PACResultOutdoorUnit
            saveResult.OutdoorUnit = data
            _resultBase2.OutdoorUnitResults.Add(saveResult)

            saveResult = New PACResultOutdoorUnit
            saveResult.OutdoorUnit = data
            _result.OutdoorUnitResults.Add(saveResult)
        Next

        '基本計算(excel出力)
        CalculationST_byExcel_KanF2way()

        ' At 100 percent and default temperatures the reference pass is the answer: all ratios are
        ' 1, and input and COP come from _resultBase1. The check uses the raw percent, not
        ' _forCalcCapacityRatio.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _capacityRatio = 1
            _capacityRatio_Revice1 = 1
            _capacityRatio_Revice2 = 1          '2020削除
            _inputRatio = 1
            _inputRatio_Revice1 = 1
            _outsideInput = _resultBase1.OutsideInput
            _outsideInput_Revice1 = _outsideInput
            _outsideInput_Revice2 = _outsideInput           '2020削除
            _COP = _resultBase1.COP

            Return True

        ElseIf _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB AndAlso _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB Then
            ' At default temperatures with another capacity ratio, one preparation and
            ' CalculationTemperatureST_KanF2way are run, and the outputs are read from
            ' _resultBase2.
            CalculationPreparation_KanF2way()                   '計算前準備

            CalculationTemperatureST_KanF2way()                 '計算

            _capacityRatio = _resultBase2.CapacityRatio
            _capacityRatio_Revice1 = _resultBase2.CapacityRatio_Correct1
            _capacityRatio_Revice2 = _resultBase2.CapacityRatio_Correct2
            _inputRatio = _resultBase2.InputRatio
            _inputRatio_Revice1 = _resultBase2.InputRatio_Correct
            _outsideInput = _resultBase2.OutsideInput
            _outsideInput_Revice1 = _resultBase2.OutsideInput_Collect1
            _outsideInput_Revice2 = _resultBase2.OutsideInput_Collect2          '2020削除
            _COP = _resultBase2.COP

            Return True

        Else
            '本製品を基本計算(全製品2に対してかける補正率を検討)..........
            '温度を避難（出力データ用）
            Dim saveInsideTemperature As Decimal = _parent.InsideTemperature.HeatDB
            ' Otherwise the actual temperatures are saved and _parent's are set to the defaults.
            ' The first preparation then runs with pCalcTemp True and fixes the prepared
            ' low-pressure enthalpy and _preDeltaE at default conditions.
            Dim saveOutsideTemperature As Decimal = _parent.OutsideTemperature.HeatWB

            '1)計算に必要な一部のデータ取得
            _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB
            _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB

            CalculationPreparation_KanF2way()                   '計算前準備

            CalculationTemperatureST_KanF2way()                 '計算


            '温度を戻す
            _parent.InsideTemperature.HeatDB = saveInsideTemperature
            ' The real temperatures are restored before the second preparation. That call sees
            ' pCalcTemp False, so it keeps the low-pressure values from the first call while Qi
            ' and the high-pressure values are recomputed for the actual indoor temperature.
            _parent.OutsideTemperature.HeatWB = saveOutsideTemperature


            '-----------------------------
            '2)計算に必要な一部のデータは1)の物を使用して計算
            CalculationPreparation_KanF2way()                   '計算前準備

            ' The final pass uses these mixed prepared values, and the outputs are read from
            ' _result; every branch returns True.
            CalculationFinal_KanF2way()


            '※本番の最終計算後
            _capacityRatio = _result.CapacityRatio
            _capacityRatio_Revice1 = _result.CapacityRatio_Correct1
            _capacityRatio_Revice2 = _result.CapacityRatio_Correct2
            _inputRatio = _result.InputRatio
            _inputRatio_Revice1 = _result.InputRatio_Correct
            _outsideInput = _result.OutsideInput
            _outsideInput_Revice1 = _result.OutsideInput_Collect1
            _outsideInput_Revice2 = _result.OutsideInput_Collect2           '2020削除
            _COP = _result.COP

            Return True

        End If
    End Function
    '基本計算(excel出力)
    Private Sub CalculationST_byExcel_KanF2way()
        ' The reference pass works at the default inside and outside temperatures and the whole
        ' unit's rated high and low pressures, treating the capacity ratio as 1.
        With _resultBase1
            '空気物性
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)                  '空気比体積
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            '外気風量
            .OutsideVolumeWindQuantity = 0          '外気風量
            '外気風量(以降外気風量を使うので使うかもしれないのでここで合計風量を計算しなおす　2020/07/01)
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                data.VolumeWindQuantity = Formula_CapacityWindQuantity(data.OutdoorUnit.HeatFanRPM, data.OutdoorUnit.HeatFanCount, data.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += data.VolumeWindQuantity
            Next

            '外気質量
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            '低圧飽和エンタルピーの取得
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure))


            'ΔE計算（基本計算なのでここでどんな物性値の物でも計算）()
            Dim deltaE As Decimal = (.OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy) * 100 / 100
            '再計算低圧飽和エンタルピー、再計算低圧飽和温度、再計算低圧飽和エンタルピー
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - deltaE                                       '再計算低圧飽和エンタルピー
            ' Here deltaE is the full enthalpy difference (× 100 / 100 and × 1 leave it
            ' unchanged), so the low-pressure enthalpy returns to its start value. The
            ' temperature–enthalpy round trip aligns the enthalpy with a saturation temperature
            ' from the formulas.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)      'だめ 必ず使わないといけない
            deltaE = (.OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy) * 1
            '再計算低圧飽和エンタルピー、再計算低圧飽和温度
            Dim loadedΣΔE As Decimal = (deltaE * .OutsideMassQuantity / .OutsideMassQuantity)
            ' The air-mass factor cancels, so the recomputed enthalpy is the outside enthalpy
            ' minus deltaE.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - loadedΣΔE
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            '高圧飽和温度、高圧P
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)

            'ΔC,ΔE
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' DeltaTc and DeltaTe are measured from the default indoor dry bulb and outside wet
            ' bulb, and their ratio is stored.
            .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            '低圧Pl
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '回転圧縮比
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1) / (.LowPressure + 0.1)
            ' The first compression ratio takes the rated high pressure directly, with 0.1 added
            ' to both pressures as in the final pass.
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            'LP計算
            .LowPressure = .LowPressure

            '低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            '低圧飽和エンタルピー
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            '---------------仮のデータ---------------------------
            .HighPressureSaturationTemperature = .DeltaTc * 1.0 + _defaultInsideTemperature.HeatDB
            '高圧Ph
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            'ΔC,ΔE
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            ' With a factor of 1.0 the high-pressure saturation temperature and DeltaTc reproduce
            ' themselves, but the high pressure is now derived from that temperature instead of
            ' being taken from the rated value.
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            'ΔE
            .DeltaE_Revision = .DeltaTe

            'ΔC,ΔE
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaE_Revision
            ' The low-pressure saturation temperature above was rebuilt from DeltaE_Revision,
            ' which holds DeltaTe; enthalpy and low pressure follow from it.
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)


            '低圧Pl,回転圧縮比,R送風比
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '回転圧縮比
            .CompressionRatio = (.HighPressure + 0.1) / (.LowPressure + 0.1)

            '圧縮機COp
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力（1台分　毎時kWh)
            ' 基本計算なので容量比１とする、2系統の場合１系統分の計算
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)

            ' The compressor input above uses capacity ratio 1, i.e. rated capacity / (CompCOP +
            ' 1); fan input is summed per unit.
            .FanInput = 0
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                data.FanInput = Formula_FanInput(data.OutdoorUnit.HeatFanRPM, data.OutdoorUnit.HeatFanCount, data.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += data.FanInput
            Next

            ' Outdoor input and COP = rated capacity / outdoor input become the reference that the
            ' preparation scales into _preOutsideInput and _preCompInput.
            .OutsideInput = .CompInput + .FanInput

            'COP
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
        End With
    End Sub


    ''' <summary>
    ''' Derives the _pre* fields from _resultBase1 and _parent's current temperatures, so it must
    ''' run after the reference pass. The low-pressure fields are refreshed only when both
    ''' temperatures equal the defaults. It ends with _preOutsideInput = reference outdoor input ×
    ''' PiRatioH and _preCompInput = that value minus the reference fan input.
    ''' </summary>
    Private Sub CalculationPreparation_KanF2way()
        Dim pCalcTemp As Boolean = _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB AndAlso _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB


        Dim inputInsideTemp As Decimal = _parent.InsideTemperature.HeatDB

        '容量比Qi
        If (_defaultInsideTemperature.HeatDB - 47) <> 0 Then
            ' Qi measures how far the indoor dry bulb is below 47, relative to the default. With a
            ' default of 20 and an input of 22, (22 − 47)/(20 − 47) = 25/27 ≈ 0.926; at the
            ' default it is 1. If the default were 47, the field would keep its prior value.
            _preCapacityRatioQi = (inputInsideTemp - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If

        '室内熱交能力
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio


        '室内高圧飽和温度(P1による条件からの差)
        _preHighPressureSaturationTemperature = ((_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi) + inputInsideTemp
        '室内高圧Ph
        If inputInsideTemp = _defaultInsideTemperature.HeatDB Then
            ' The reference condensing temperature difference was scaled by Qi above. At the
            ' default indoor temperature the rated high and low pressures are taken as they are.
            ' Otherwise only the high pressure is derived from the scaled saturation temperature,
            ' and _preLowPressure keeps the value from the previous call.
            _preHighPressure = _parent.WholeOutdoorUnits.HeatHighPressure
            _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        Else
            _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        End If

        ' Only at default temperatures is the low-pressure enthalpy set so that its drop below the
        ' outside enthalpy equals the reference drop × _forCalcCapacityRatio, e.g. outside 20, low
        ' 10, ratio 0.8 → drop 8 → 12. The temperature round trip then snaps it to a formula
        ' value.
        If pCalcTemp Then
            '____2021の基本計算用を使用
            '低圧飽和温度
            _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
            '低圧飽和エンタルピー
            _preLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_preLowPressureSaturationTemperature)

            'ΔE 前回の物を使うため追加
            _preDeltaE = ((_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio)
            '再計算低圧飽和エンタルピー、再計算低圧飽和温度、再計算低圧飽和エンタルピー
            _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
            _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
            _preLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_preLowPressureSaturationTemperature)
        End If

        '前回の入力P
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        '前回の圧縮機入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

#End Region


End Class
