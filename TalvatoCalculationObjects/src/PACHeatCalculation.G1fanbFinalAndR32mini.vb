' Computes heating-mode performance for a set of outdoor units in stages. Calculation_R32mini
' first normalizes the indoor/outdoor capacity ratio and creates matching per-unit result objects
' for the ST, Base2 and Final stages. It then runs the stages in order and stops early when the
' inputs match the default conditions. CalculationFinal_G1fanb is a final-stage pass: it reads the
' ST result (_resultBase1), the Base2 result (_resultBase2) and the _pre* values left by earlier
' steps, and writes evaporator, condenser, pressure, input and COP figures into _result. Each step
' feeds later ones through that shared result object, so the order of assignments matters.
Option Strict On
Option Explicit On
Option Infer On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase


#Region "計算結果保持用、インナー"
#End Region

#Region "定格計算用保持値"

#End Region


#Region "最終計算"
    ''' <summary>
    ''' Runs a fixed chain of steps. It starts with the evaporator side, from outdoor air and fan
    ''' flow. It then sets a capacity ratio limited by _preCapacityRatioQi and the surplus energy,
    ''' and scales the condenser temperature by that ratio. Next come compressor and fan input, then
    ''' a correction driven by the input ratio, and finally COP. _resultBase1, _resultBase2, the
    ''' _pre* fields and _forCalcCapacityRatio are all read, so they must be set before this runs.
    ''' </summary>
    Private Sub CalculationFinal_G1fanb()
        debugConsole(vbCrLf + "----------Final計算開始----------" + vbCrLf)

        ' Every assignment below writes into _result and later steps read earlier ones. Where a
        ' divisor is zero, the guarded step is skipped and the property keeps its previous value.
        With _result
            ' 空気比容積
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            debugConsole("空気比容積" & vbTab & .AirRatioCapacity
                                 )
            ' 外気温エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            debugConsole("外気温エンタルピ" & vbTab & .OutsideTemperatureEnthalpy & vbCrLf)
            ' 室外風量
            .OutsideVolumeWindQuantity = 0D
            ' Stores each unit's air flow on its own result and adds it to the total, which is
            ' reset to zero just before the loop.
            For Each odu In .OutdoorUnitResults
                ' 容量風量
                odu.VolumeWindQuantity = Formula_CapacityWindQuantity(odu.OutdoorUnit.HeatFanRPM, odu.OutdoorUnit.HeatFanCount, odu.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += odu.VolumeWindQuantity
            Next
            debugConsole("室外風量(総和)" & vbTab & .OutsideVolumeWindQuantity
                                 )
            ' 室外風量(kg/min)
            If .AirRatioCapacity <> 0 Then
                ' Converts volume flow to mass flow by dividing by the air specific volume.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            debugConsole("室外風量(kg/min)" & vbTab & .OutsideMassQuantity
                                 )

            ' ΔE(エバ)
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            debugConsole("ΔE(エバ)" & vbTab & .DeltaE_Revision
                                 )

            ' ΣΔE
            Dim _totalOutsideVolumeWindQuantity As Decimal = 0D
            ' Recomputes the same total flow and specific volume as above to get the current mass
            ' flow. SigmaDeltaE is therefore DeltaE_Revision scaled by ST mass flow over current
            ' mass flow; for example, DeltaE 2.0 with ST flow 100 and current flow 80 gives 2.5. A
            ' zero specific volume leaves SigmaDeltaE unchanged.
            Dim _airRateCapacity As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each o In .OutdoorUnitResults
                _totalOutsideVolumeWindQuantity += Formula_CapacityWindQuantity(o.OutdoorUnit.HeatFanRPM, o.OutdoorUnit.HeatFanCount, o.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If _airRateCapacity <> 0 Then
                _totalOutsideVolumeWindQuantity /= _airRateCapacity
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / _totalOutsideVolumeWindQuantity
            Else
                _totalOutsideVolumeWindQuantity = 0D
            End If
            debugConsole("ΣΔE" & vbTab & .SigmaDeltaE
                                 )

            '低圧飽和E
            Dim _formerLowPressureSaturationEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            '低圧飽和エンタルピが0 以外の場合処理を実行
            If _formerLowPressureSaturationEnthalpy <> 0D Then
                ' Subtracts the evaporator correction from the saturation enthalpy at the outdoor
                ' wet bulb. SaveLowPressureSaturationEnthalpy keeps this value because
                ' LowPressureSaturationEnthalpy is overwritten twice further down. If the formula
                ' returns zero, both keep their previous values.
                .LowPressureSaturationEnthalpy = _formerLowPressureSaturationEnthalpy - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy
                                 )

            ' The temperature obtained from this enthalpy sets the first-pass ΔTe below.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature
                                 )
            ' ΔTc(コンデ)
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc
                                 )
            ' ΔTe(エバ)
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe
                                 )
            ' dTc/dTe
            If .DeltaTe <> 0 Then
                ' Keeps the ratio of the condenser difference (built from
                ' _preHighPressureSaturationTemperature) to the evaporator difference. It is
                ' reused later to rebuild ΔTe when max-Hz capacity exceeds rated-Hz capacity.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            debugConsole("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe
                                 )
            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧" & vbTab & .LowPressure
                                 )
            ' 圧縮比
            If (.LowPressure + 0.1D) <> 0D Then
                ' Both pressures are offset by 0.1 before dividing, so a zero low pressure still
                ' gives a defined ratio; this first ratio is replaced further down.
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            debugConsole("圧縮比" & vbTab & .CompressionRatio
                                 )
            ' 冷媒比容積
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            debugConsole("冷媒比容積" & vbTab & .RefrigerantRatioCapacity & vbCrLf & vbCrLf
                                 )

            ' Below a wet bulb of 6 the low pressure is replaced by the LPcalc_miniVRF result,
            ' which uses Base2's refrigerant specific volume rather than the one just computed.
            ' Saturation temperature and enthalpy are then rederived from whichever pressure
            ' applies, replacing the enthalpy-based values.
            If _parent.OutsideTemperature.HeatWB < 6 Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy,
                                              .SaveLowPressureSaturationEnthalpy,
                                              .SigmaDeltaE,
                                              _resultBase2.RefrigerantRatioCapacity)
            End If
            debugConsole("低圧圧力(補正)" & vbTab & .LowPressure
                                 )

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature
                                 )
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy
                                 )

            Dim capacityRatioRatedHz As Decimal = 0D
            ' The Capa_calc_miniVRF reduction applies only when this run's saved enthalpy is below
            ' Base2's saved enthalpy, and it receives the outdoor saturation enthalpy before
            ' SigmaDeltaE was subtracted. Otherwise the rated-Hz ratio starts at
            ' _preCapacityRatioQi.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                capacityRatioRatedHz = Capa_calc_miniVRF(_formerLowPressureSaturationEnthalpy,
                                            .SaveLowPressureSaturationEnthalpy,
                                            .SigmaDeltaE,
                                            _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                capacityRatioRatedHz = _preCapacityRatioQi
            End If

            ' 能力比(定格Hz)
            If capacityRatioRatedHz > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = capacityRatioRatedHz
            End If
            debugConsole("能力比(定格Hz)" & vbTab & .CapacityRatioRatedHz
                                 )

            ' 定格余力蓄熱量
            _toRatedCapacitySurplusEnergy = 0D
            ' _toRatedCapacitySurplusEnergy is a field and is reset to zero on every run. With a
            ' zero _forCalcCapacityRatio it stays zero, and CapacityRatioMaxHz ends at zero
            ' because it is also multiplied by that ratio.
            If _forCalcCapacityRatio <> 0 Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)

            End If

            ' 能力比(MaxHz)
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                ' The max-Hz ratio is the rated-Hz ratio times the surplus factor, capped at
                ' _preCapacityRatioQi; for example, 0.8 × 1.1 = 0.88 stays below a cap of 1.0.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            debugConsole("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz
                                 )

            ' 能力比(MaxHz)
            .CapacityRatioMaxHz *= _forCalcCapacityRatio
            debugConsole("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz
                                 )

            ' 高圧飽和温度
            If _preCapacityRatioQi <> 0 Then
                ' Once MaxHz is scaled by _forCalcCapacityRatio (0.88 × 1.05 = 0.924), the
                ' first-pass ΔTc is scaled by MaxHz over _preCapacityRatioQi. A ΔTc of 20 with a
                ' cap of 1.0 puts the high saturation temperature 18.48 above the indoor dry bulb.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _parent.InsideTemperature.HeatDB
            End If
            debugConsole("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature
                                 )
            ' 高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            debugConsole("高圧" & vbTab & .HighPressure
                                 )
            ' ΔTc(コンデ)
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc
                                 )
            ' ΔTe(エバ)
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe & vbCrLf
                                 )

            ' ΔTe(エバ)(補正)
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                ' When max-Hz capacity exceeds rated-Hz capacity, ΔTe is rebuilt from the new ΔTc
                ' using the first-pass ratio, so both differences shrink or grow together.
                ' Otherwise ΔTe follows the current low saturation temperature.
                If .DeltaTcDivideDeltaTe <> 0 Then
                    .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
                End If
            End If
            debugConsole("ΔTe(エバ)(補正)" & vbTab & .DeltaTe
                                 )

            ' The low side is rederived from ΔTe in order (temperature, then enthalpy, then
            ' pressure), so all three agree with the corrected ΔTe.
            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe
            debugConsole("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧(補正)" & vbTab & .LowPressure & vbCrLf)

            ' 圧縮比
            If (.LowPressure + 0.1D) <> 0D Then
                ' This ratio uses the high pressure derived from the scaled condenser temperature.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            debugConsole("圧縮比" & vbTab & .CompressionRatio
                                 )
            ' コンプCOP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & vbTab & .CompCOP
                                 )
            ' コンプ入力
            If (.CompCOP + 1D) <> 0D Then
                ' Compressor input is rated heating capacity times the capacity ratio divided by
                ' CompCOP + 1; for example, 10 × 0.924 / 4 = 2.31.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1D)
            End If
            debugConsole("コンプ入力" & vbTab & .CompInput
                                 )

            ' ファン入力(総和)
            .FanInput = 0D
            ' Fan input depends only on fan speed, count, horsepower and mode, so it is summed
            ' once and reused in the second OutsideInput below.
            For Each odu In .OutdoorUnitResults
                odu.FanInput = Formula_FanInput(odu.OutdoorUnit.HeatFanRPM, odu.OutdoorUnit.HeatFanCount, odu.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += odu.FanInput
            Next
            debugConsole("ファン入力" & vbTab & .FanInput
                                 )

            ' 室外入力
            .OutsideInput = .CompInput + .FanInput
            debugConsole("室外入力" & vbTab & .OutsideInput
                                 )
            ' 入力比
            If _resultBase1.OutsideInput <> 0D Then
                ' The input ratio is measured against the ST stage's outdoor input; a zero ST
                ' input leaves the previous ratio.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            debugConsole("入力比" & vbTab & .InputRatio
                                 )
            ' infb holds _preCompInput, which is passed to CAPA_R_calc in place of a compressor
            ' input computed here.
            Dim infb As Decimal = _preCompInput

            ' 能力比(補正)
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB,
                            _parent.OutsideTemperature.HeatWB,
                            .DeltaTc,
                            .DeltaTe,
                            _resultBase1.DeltaTc,
                            .HighPressureSaturationTemperature,
                            .LowPressureSaturationEnthalpy,
                            infb,
                            _parent.WholeOutdoorUnits.HeatRatedCapacity,
                            .CapacityRatio,
                            .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = _result.CapacityRatioMaxHz
            End If
            debugConsole("能力比(補正)" & vbTab & .CapacityRatio
                                 )

            ' 圧縮比(補正)
            If .CompressionRatio < _parent.DefaultCompression Then
                ' The compression ratio is floored at DefaultCompression before CompCOP and the
                ' inputs are recomputed.
                .CompressionRatio = _parent.DefaultCompression
            End If
            debugConsole("圧縮比(補正)" & vbTab & .CompressionRatio
                                 )

            ' コンプCOP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & vbTab & .CompCOP
                                 )
            ' コンプ入力
            If (.CompCOP + 1D) <> 0D Then
                ' Recomputed with the corrected CapacityRatio rather than CapacityRatioMaxHz.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1D)
            End If
            debugConsole("コンプ入力" & vbTab & .CompInput
                                 )
            ' 室外入力
            .OutsideInput = .CompInput + .FanInput
            debugConsole("室外入力" & vbTab & .OutsideInput
                                 )
            ' 入力比
            If _resultBase1.OutsideInput <> 0D Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            debugConsole("入力比" & vbTab & .InputRatio & vbCrLf
                                 )
            ' ST input times InputRatio equals OutsideInput whenever the ST input is nonzero, so
            ' COP is delivered capacity over outdoor input. The guard skips COP when either factor
            ' is zero.
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP
                .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If
            debugConsole("COP" & vbTab & .COP
                                 )
        End With
    End Sub

    ''' <summary>
    ''' The body is empty, so any value passed in is discarded and the trace calls produce no
    ''' output.
    ''' </summary>
    Private Sub debugConsole(s As Object)
    End Sub

#End Region

#Region "計算メイン関数"

    ''' <summary>
    ''' Overwrites the outdoor wet bulb on _parent with its Flowchart_HeatWB value, so the default
    ''' comparisons below see the corrected temperature. It returns True on every path and copies
    ''' the outputs from whichever stage finishes last.
    ''' </summary>
    Private Function Calculation_R32mini() As Boolean
        '外気温補正
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB(_parent.OutsideTemperature.HeatWB)

        '計算値＞130なら130に補正
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        ' The capacity ratio is clamped at 130, values above 100 are compressed by 0.25x + 75, and
        ' the result becomes a fraction. For example, 120 becomes 105 and then 1.05, 130 becomes
        ' 1.075, and 90 stays 0.9; the two rules meet at 100, so there is no jump.
        If _forCalcCapacityRatio > 130D Then
            _forCalcCapacityRatio = 130D
        End If

        '計算値>100の場合処理を実行
        If _forCalcCapacityRatio > 100D Then
            _forCalcCapacityRatio = CDec(0.25 * Convert.ToDouble(_forCalcCapacityRatio) + 75.0)
        End If

        _forCalcCapacityRatio /= 100D


        ' Each outdoor unit gets three separate result objects pointing at the same unit, one per
        ' stage, so per-unit values from different stages are kept apart.
        For Each u In _parent.OutdoorUnits
            ' ST用結果オブジェクト
            Dim rst1 As New PACResultOutdoorUnit
            rst1.OutdoorUnit = u
            _resultBase1.OutdoorUnitResults.Add(rst1)
            ' Base2用結果オブジェクト
            Dim rst2 As New PACResultOutdoorUnit
            rst2.OutdoorUnit = u
            _resultBase2.OutdoorUnitResults.Add(rst2)
            ' Final用結果オブジェクト
            Dim rst As New PACResultOutdoorUnit
            rst.OutdoorUnit = u
            _result.OutdoorUnitResults.Add(rst)
        Next


        'ST計算処理を実行
        CalculationST_R32mini()

        ' Stops after ST only when the raw, unclamped capacity ratio is exactly 100 and both
        ' temperatures equal the defaults. The input and capacity ratios are then set to 1, and
        ' COP and input come from ST.
        If (_parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D) And
           (_parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB) And
           (_parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then

            _inputRatio = 1D
            _capacityRatio = 1D
            _COP = _resultBase1.COP
            _outsideInput = _resultBase1.OutsideInput

            debugConsole(vbCrLf + "----------ST計算で終了----------")
            debugConsole("能力比" & vbTab & _capacityRatio)
            debugConsole("入力比" & vbTab & _inputRatio)
            debugConsole("COP" & vbTab & _COP)

            Return True

        End If

        '第2計算準備
        CalculationPreparation_R32mini_Base2()

        'パラメータ(外気温)の更新
        CalculationOutsideTemperature6_R32mini()

        ' After CalculationOutsideTemperature6_R32mini, default temperatures end the run at Base2
        ' whatever the capacity ratio; otherwise the final preparation and final stage run.
        If (_parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB) AndAlso
       (_parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then

            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            _outsideInput = _resultBase2.OutsideInput

            debugConsole(vbCrLf + "----------Base2計算で終了----------")
            debugConsole("能力比" & vbTab & _capacityRatio)
            debugConsole("入力比" & vbTab & _inputRatio)
            debugConsole("COP" & vbTab & _COP)

            Return True

        End If

        'Final計算の準備(定格計算)
        CalculationPreparation_R32mini_Final()

        '最終計算(部分負荷計算)
        CalculationFinal_R32mini()

        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        _outsideInput = _result.OutsideInput

        debugConsole(vbCrLf + "----------Final計算で終了----------")
        debugConsole("能力比" & vbTab & _capacityRatio)
        debugConsole("入力比" & vbTab & _inputRatio)
        debugConsole("COP" & vbTab & _COP)

        Return True

    End Function

#End Region

End Class
