' Calculates outdoor-unit heating performance in up to three stages, each filling its own result
' object: a rated stage into _resultBase1, a second stage into _resultBase2, and a final stage
' into _result at the actual outside wet-bulb and indoor dry-bulb temperatures.
' Calculation_R32UL6mini drives the sequence. It first adjusts the outside wet-bulb and the
' calculation capacity ratio, then creates a per-unit result entry in each of the three objects,
' and stops at the earliest stage whose conditions match the inputs. Later stages read values left
' by earlier ones: the rated stage fills _resultBase1 fields that later steps use as references,
' and a preparation step sets the _pre* fields the following stage starts from. Each stage derives
' saturation temperatures, pressures and compression ratio, then compressor and fan input, input
' ratio and COP, and the chosen stage's figures are copied into _inputRatio, _capacityRatio, _COP
' and _outsideInput.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "フィールド"

#End Region

#Region "メソッド"

    ''' <summary>
    ''' Final stage into _result at the actual outside WB and indoor DB; it reads the _pre* fields,
    ''' _resultBase1 and _resultBase2, so those must already be filled. Capacity ratio is found in
    ''' three steps: a rated-Hz value, then a max-Hz value limited by surplus energy, then a
    ''' possibly reduced value when the input ratio exceeds _parent.PiRatioH.
    ''' </summary>
    Private Sub CalculationFinal_Mz1bvrf()

        With _result

            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)

            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)

            ' Reset before summing so the total covers only this pass's outdoor units.
            .OutsideVolumeWindQuantity = 0

            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults

                outdoorUnitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity

            Next

            If .AirRatioCapacity <> 0 Then

                ' Mass flow is volume flow divided by specific volume; when the specific volume is
                ' zero, OutsideMassQuantity keeps its prior value.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            End If

            ' Enthalpy drop at the stage-two outside condition, scaled by the assumed capacity
            ' ratio, e.g. (30 - 10) * 0.8 = 16.
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            ' This sum repeats the airflow total above, so after dividing by airRatio it equals
            ' .OutsideMassQuantity.
            Dim sigmaVolumeWindQuantity As Decimal = 0

            Dim airRatio As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)

            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults

                sigmaVolumeWindQuantity += Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next

            ' SigmaDeltaE rescales DeltaE_Revision by base-1 mass flow over current mass flow,
            ' e.g. 16 * 2.0 / 2.5 = 12.8; when airRatio is zero SigmaDeltaE is not assigned here
            ' and keeps whatever it held.
            If airRatio <> 0 Then

                sigmaVolumeWindQuantity = sigmaVolumeWindQuantity / airRatio

                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / sigmaVolumeWindQuantity

            Else
                sigmaVolumeWindQuantity = 0
            End If

            Dim lowPressureSaturationEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)

            ' When the formula gives zero, both the enthalpy and its saved copy keep their prior
            ' values.
            If lowPressureSaturationEnthalpy <> 0 Then

                .LowPressureSaturationEnthalpy = lowPressureSaturationEnthalpy - .SigmaDeltaE

                ' The saved copy is kept because .LowPressureSaturationEnthalpy is overwritten
                ' below, and it is later compared with _resultBase2's and passed to the mini-VRF
                ' helpers.
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            End If

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' Condenser difference starts from the preparation-stage high-side temperature, not
            ' from a value computed in this method.
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB

            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0 Then

                ' This ratio is reused below to rescale DeltaTe when running above rated Hz; when
                ' DeltaTe is zero it keeps its prior value.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            End If

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' Both pressures get 0.1 added before dividing, e.g. (2.5 + 0.1) / (0.7 + 0.1) = 3.25;
            ' the guard only excludes a low pressure of exactly -0.1.
            If (.LowPressure + 0.1D) <> 0 Then

                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)

            End If

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' Below a wet-bulb of 6 the low pressure is replaced by LPcalc_miniVRF; the next two
            ' lines rederive saturation temperature and enthalpy from whichever low pressure
            ' applies.
            If _parent.OutsideTemperature.HeatWB < 6 Then

                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)

            End If

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            Dim preCapacityRatioH As Decimal = 0

            ' When the saved enthalpy is below stage two's, capacity comes from Capa_calc_miniVRF
            ' times Qi; otherwise Qi is used unchanged.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then

                preCapacityRatioH = Capa_calc_miniVRF(lowPressureSaturationEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi

            Else

                preCapacityRatioH = _preCapacityRatioQi

            End If

            ' Caps the rated-Hz ratio at Qi, e.g. 1.1 against Qi 1 gives 1.
            If preCapacityRatioH > _preCapacityRatioQi Then

                .CapacityRatioRatedHz = _preCapacityRatioQi

            Else

                .CapacityRatioRatedHz = preCapacityRatioH

            End If

            _toRatedCapacitySurplusEnergy = 0

            If _forCalcCapacityRatio <> 0 Then

                ' The whole-unit surplus is divided by the calculation capacity ratio before the
                ' flowchart lookup, e.g. 1.2 / 1.05 ≈ 1.143.
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio

                ' 定格能力時の余剰エネルギー比を取得する
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)

            End If

            ' Max-Hz ratio is the smaller of rated ratio times surplus and Qi, then scaled by
            ' _forCalcCapacityRatio, e.g. 0.9 * 1.2 = 1.08 exceeds Qi 1, so 1, times 1.05 gives
            ' 1.05.
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then

                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy

            Else

                .CapacityRatioMaxHz = _preCapacityRatioQi

            End If

            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            '高圧側の算定
            If _preCapacityRatioQi <> 0 Then

                ' Condenser temperature difference scales linearly with MaxHz/Qi, e.g. DeltaTc 15,
                ' ratio 1.05, DB 20 gives 35.75; with Qi zero the temperature keeps its prior
                ' value.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _parent.InsideTemperature.HeatDB

            End If

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB

            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then

                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe

            End If

            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            If (.LowPressure + 0.1D) <> 0 Then

                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            End If

            ' This first COP pass uses MaxHz only to get the input ratio that decides whether
            ' capacity must be cut back.
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If (.CompCOP + 1) <> 0 Then

                ' Compressor input is rated capacity times ratio over COP plus one, e.g. 10 * 1.05
                ' / 4 = 2.625.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)

            End If

            .FanInput = 0

            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults

                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += outdoorUnitResult.FanInput

            Next

            .OutsideInput = .CompInput + .FanInput

            If _resultBase1.OutsideInput <> 0 Then

                ' Input ratio is relative to the rated-stage outdoor input; when that input is
                ' zero, InputRatio keeps its prior value.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput

            End If

            ' A local copy of _preCompInput is passed rather than the field itself.
            Dim preCompInput As Decimal = _preCompInput

            ' Over the allowed input ratio, CAPA_R_calc receives .CapacityRatio and
            ' .CompressionRatio among its arguments; otherwise the capacity ratio is MaxHz
            ' unchanged.
            If .InputRatio > _parent.PiRatioH Then

                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)

            Else

                .CapacityRatio = .CapacityRatioMaxHz

            End If

            ' The 2.1 floor applies only from here on, so the second COP pass uses at least 2.1
            ' while the first pass above used the unclamped ratio.
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If (.CompCOP + 1) <> 0 Then

                ' Second pass recomputes compressor input with the chosen CapacityRatio instead of
                ' MaxHz.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)

            End If

            .OutsideInput = .CompInput + .FanInput

            If _resultBase1.OutsideInput <> 0 Then

                .InputRatio = .OutsideInput / _resultBase1.OutsideInput

            End If

            If _resultBase1.OutsideInput * .InputRatio <> 0 Then

                ' The denominator equals .OutsideInput when the rated input is nonzero, so COP is
                ' rated capacity times capacity ratio over actual outdoor input.
                .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (_resultBase1.OutsideInput * .InputRatio)

            End If

        End With

    End Sub

    ''' <summary>
    ''' R32UL6mini暖房計算
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Calculation_R32UL6mini() As Boolean

        ' 外気WBの取得
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_R32UL6mini(_parent.OutsideTemperature.HeatWB)

        ' 計算用能力比の判定（外気WBによる計算用能力比の変更）
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        ' Capacity ratio above 130 is treated as 130.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If

        ' Above 100 only a quarter of the excess counts, e.g. 120 becomes 105, then 1.05 after
        ' dividing; 130 gives 1.075, and 100 maps to itself, so the curve is continuous; 80 simply
        ' becomes 0.8. CDec converts the Double product back to Decimal.
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If
        _forCalcCapacityRatio /= 100

        ' 室外機分、計算結果インスタンス作成
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

            ' One entry per outdoor unit is added to each stage's list, all referring to the same
            ' unit, so every stage loops over the units in the order of _parent.OutdoorUnits; the
            ' lists are appended to and not cleared here.
            Dim resultBase1 As New PACResultOutdoorUnit
            resultBase1.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(resultBase1)

            Dim resultBase2 As New PACResultOutdoorUnit
            resultBase2.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(resultBase2)

            Dim result As New PACResultOutdoorUnit
            result.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(result)

        Next outdoorUnit

        '----------ST定格計算----------
        CalculationST_R32UL6mini()

        ' The wet-bulb compared is the flowchart-adjusted value written back above; when ratio, WB
        ' and DB all match the rated case, the rated stage is the answer.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 _
        And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB _
        And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

            '----------ST計算で終了----------
            _inputRatio = 1
            ' Capacity and input ratios are 1 because the rated stage is the reference for both.
            _capacityRatio = 1
            _COP = _resultBase1.COP
            _outsideInput = _resultBase1.OutsideInput

            debugConsole(vbCrLf & "----------ST計算で終了----------")
            debugConsole("能力比" & vbTab & _capacityRatio)
            debugConsole("入力比" & vbTab & _inputRatio)
            debugConsole("COP" & vbTab & _COP)

            Return True
        Else

            '----------Base2準備計算----------
            CalculationPreparation_R32UL6mini_Base2()

            '----------Base2本計算----------
            CalculationOutsideTemperature6_R32UL6mini()

            ' Reached when the capacity ratio differs from 100 or a temperature differs; with both
            ' temperatures at their defaults, the stage-two result is used.
            If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB _
            AndAlso _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

                '----------Base2計算で終了----------
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio
                _COP = _resultBase2.COP
                _outsideInput = _resultBase2.OutsideInput

                debugConsole(vbCrLf & "----------Base2計算で終了----------")
                debugConsole("能力比" & vbTab & _capacityRatio)
                debugConsole("入力比" & vbTab & _inputRatio)
                debugConsole("COP" & vbTab & _COP)

                Return True
            Else

                '----------Final準備計算----------
                CalculationPreparation_R32UL6mini_Final()

                '----------Final計算----------
                CalculationFinal_R32UL6mini()

                _inputRatio = _result.InputRatio
                _capacityRatio = _result.CapacityRatio
                _COP = _result.COP
                _outsideInput = _result.OutsideInput

                debugConsole(vbCrLf & "----------Final計算で終了----------")
                debugConsole("能力比" & vbTab & _capacityRatio)
                debugConsole("入力比" & vbTab & _inputRatio)
                debugConsole("COP" & vbTab & _COP)

                ' Every path shown returns True.
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' R32UL6mini ST定格計算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationST_R32UL6mini()

        debugConsole("----------ST定格計算開始----------" & vbCrLf)

        ' Everything here goes into _resultBase1 at default temperatures and whole-unit rated
        ' pressures; later stages read its saturation temperature, DeltaTc, mass flow and outdoor
        ' input.
        With _resultBase1

            debugConsole("外気温度WB" & vbTab & DefaultOutsideTemperature.HeatWB)
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            debugConsole("空気比容積" & vbTab & .AirRatioCapacity)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            debugConsole("外気温エンタルピ" & vbTab & .OutsideTemperatureEnthalpy & vbCrLf)

            .OutsideVolumeWindQuantity = 0

            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults

                outdoorUnitResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity

            Next

            debugConsole("室外風量(総和)" & vbTab & .OutsideVolumeWindQuantity)

            If .AirRatioCapacity <> 0 Then

                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            End If

            debugConsole("室外風量" & vbTab & .OutsideMassQuantity & vbCrLf)

            debugConsole("能力" & vbTab & _parent.WholeOutdoorUnits.HeatRatedCapacity.ToString)

            debugConsole("室内DB" & vbTab & _defaultInsideTemperature.HeatDB.ToString)

            debugConsole("高圧圧力" & vbTab & _parent.WholeOutdoorUnits.HeatHighPressure.ToString)

            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)

            debugConsole("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)

            debugConsole("低圧圧力" & vbTab & _parent.WholeOutdoorUnits.HeatLowPressure.ToString)

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            Dim sigmaDeltaEYosei As Decimal = 0

            Dim buff As Decimal = .LowPressureSaturationTemperature

            ' A cubic in low-pressure saturation temperature gives the saturation enthalpy; ^
            ' yields Double, so the result is converted to Decimal on assignment, e.g. 0 gives
            ' 9.41350948 and -10 gives about -5.844.
            sigmaDeltaEYosei = (0.000295465097800582 * buff ^ 3 + 0.02372061 * buff ^ 2 + 1.733412246 * buff + 9.41350948)

            .LowPressureSaturationEnthalpy = sigmaDeltaEYosei

            debugConsole("低圧飽温飽和E" & vbTab & .LowPressureSaturationEnthalpy & vbCrLf)

            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            debugConsole("ΔE(エバ)" & vbTab & .DeltaE_Revision)

            debugConsole("ΣΔE" & vbTab & .DeltaE_Revision)

            ' Subtracting DeltaE from the outside enthalpy returns the polynomial value, since at
            ' rated conditions ΣΔE equals ΔE with no mass-flow rescaling.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc)

            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe)

            If .DeltaTe <> 0 Then

                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            End If

            debugConsole("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            debugConsole("低圧" & vbTab & .LowPressure)

            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)

            debugConsole("圧縮比" & vbTab & .CompressionRatio)

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            debugConsole("冷媒比容積" & vbTab & .RefrigerantRatioCapacity & vbCrLf & vbCrLf)

            debugConsole("低圧圧力(補正)" & vbTab & .LowPressure)

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            debugConsole("能力比(定格)" & vbTab & "1")
            debugConsole("能力比(Max)" & vbTab & "1")
            debugConsole("能力比(Max)" & vbTab & "1")

            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB

            debugConsole("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            debugConsole("高圧" & vbTab & .HighPressure)

            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            debugConsole("ΔTc" & vbTab & .DeltaTc)

            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            debugConsole("ΔTe" & vbTab & .DeltaTe & vbCrLf)

            debugConsole("ΔTe(補正)" & vbTab & .DeltaTe)

            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe

            debugConsole("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            debugConsole("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            debugConsole("低圧(補正)" & vbTab & .LowPressure & vbCrLf)

            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            debugConsole("圧縮比" & vbTab & .CompressionRatio)

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            debugConsole("コンプCOP" & vbTab & .CompCOP)

            ' Compressor input at a capacity ratio of 1.
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)

            debugConsole("コンプ入力" & vbTab & .CompInput)

            .FanInput = 0

            For Each outdoorUnitResult As PACResultOutdoorUnit In .OutdoorUnitResults

                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.HeatFanRPM, outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += outdoorUnitResult.FanInput
            Next

            debugConsole("ファン入力" & vbTab & .FanInput)

            .OutsideInput = .CompInput + .FanInput

            debugConsole("室外入力" & vbTab & .OutsideInput & vbCrLf)

            ' COP is rated capacity over outdoor input, with no input-ratio factor because both
            ' ratios are 1 here.
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

            debugConsole("COP" & vbTab & .COP)

        End With

    End Sub

    ''' <summary>
    ''' R32UL6mini Base2計算準備
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationPreparation_R32UL6mini_Base2()

        debugConsole(vbCrLf & "----------Base2準備計算----------" & vbCrLf)

        '初回仮定の能力比
        _preCapacityRatioQi = 1

        debugConsole("能力比Qi" & vbTab & _preCapacityRatioQi & vbCrLf)

        ' Assumed capacity, e.g. rated 10 * Qi 1 * 1.05 = 10.5.
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        debugConsole("能力(BB12)" & vbTab & _preCapacity)

        debugConsole("室内DB(BB13)" & vbTab & _defaultInsideTemperature.HeatDB.ToString)

        ' With Qi at 1 this equals the rated stage's high saturation temperature, so
        ' CalculationST_R32UL6mini must run first.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB

        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        debugConsole("高圧圧力(BB14)" & vbTab & _preHighPressure)
        debugConsole("高圧飽和温度(BB15)" & vbTab & _preHighPressureSaturationTemperature)

        ' Low side starts from the whole-unit rated low pressure, the same input the rated stage
        ' used.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        debugConsole("低圧圧力(BB16)" & vbTab & _preLowPressure)

        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        debugConsole("低圧飽和温度(BB17)" & vbTab & _preLowPressureSaturationTemperature)

        Dim sigmaDeltaEYosei As Decimal = 0

        Dim buff As Decimal = _preLowPressureSaturationTemperature

        ' Same cubic as the rated stage and the same pressure, so this equals the enthalpy first
        ' set in _resultBase1 before its adjustments.
        sigmaDeltaEYosei = (0.000295465097800582 * buff ^ 3 + 0.02372061 * buff ^ 2 + 1.733412246 * buff + 9.41350948)

        _preLowPressureSaturationEnthalpy = sigmaDeltaEYosei

        debugConsole("低圧飽温飽和E(BB18)" & vbTab & _preLowPressureSaturationEnthalpy)

    End Sub

#End Region

End Class
