' Estimates heating-mode capacity ratio, input ratio and COP for a set of outdoor units at the
' current outside and inside temperatures, measured against a standard-condition run.
' Calculation_Uxpr5yvrf is the entry point. It adjusts the outside wet bulb, derives a compressed
' capacity-ratio factor, and gives every outdoor unit its own result object in each of three
' result sets. It then fills _resultBase1 at default temperatures through CalculationST_Uxpr5yvrf.
' Unless an early-exit case applies, it then runs the Base2 preparation, which writes the shared
' _pre* fields from _resultBase1, followed by later passes. CalculationFinal_Ulr5vrf also reads
' those _pre* fields, _resultBase1 and _resultBase2, so it must run only after they are filled.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    ''' <summary>
    ''' Final pass that writes into _result. It derives the low side from an enthalpy gap scaled by
    ''' air mass flow and bounds the capacity by _preCapacityRatioQi and surplus energy. It then
    ''' rebuilds the pressures from the temperature differences and derives compressor input, fan
    ''' input, input ratio and COP relative to _resultBase1.
    ''' </summary>
    Private Sub CalculationFinal_Ulr5vrf()	' Ulr5vrf Sheet'S39～BE39
#Region "Indoor Unit Heat Exchanger"	' Indoor Unit Heat Exchanger
        'Outside Temperature Part.3
        ' + Outside Temperature Part.1 + Outside Temperature Part.2
        '            •    Outside Temperature Part.1
        '                    S39
        Dim result1 As PACCalculationHeatResultBase2 = Me._result

        '上の基本処理を追加　2017/04/21
        result1.AirRatioCapacity = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)

        '            ●   Outside Temperature Part.2
        '                    T39,U39
        result1.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._parent.OutsideTemperature.HeatWB)

        'outdoor_internal_Part
        ' + outdoor_internal_Part
        result1.OutsideVolumeWindQuantity = 0D
        ' Total air volume is rebuilt from zero on each run, so calling the pass again does not
        ' accumulate earlier sums.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In result1.OutdoorUnitResults
            '空気吹出し量の計算
            '                    I6
            resultOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(resultOutdoorUnit.OutdoorUnit.HeatFanRPM, resultOutdoorUnit.OutdoorUnit.HeatFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            result1.OutsideVolumeWindQuantity += resultOutdoorUnit.VolumeWindQuantity
        Next
        ' + outdoor_internal_Part
        If result1.AirRatioCapacity <> 0 Then
            ' Mass flow is volume divided by the air ratio capacity. When that capacity is zero,
            ' the field keeps whatever value it already had.
            result1.OutsideMassQuantity = result1.OutsideVolumeWindQuantity / result1.AirRatioCapacity
        End If
        ' Enthalpy gap between outside air (taken from _resultBase2) and the pre low-pressure
        ' saturation enthalpy, scaled by _preCapacityRatioQi. For example, 40 minus 30 with Qi 1
        ' gives 10.
        result1.DeltaE_Revision = (Me._resultBase2.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi

        Dim sigma As Decimal = 0D
        ' Recomputes the current air mass flow independently of result1, so that the gap can be
        ' rescaled by the ratio of standard-condition mass flow to current mass flow.
        Dim airRatioCapacity As Decimal = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)
        For Each resultOutdoorUnit As PACResultOutdoorUnit In result1.OutdoorUnitResults
            sigma += Formula_CapacityWindQuantity(resultOutdoorUnit.OutdoorUnit.HeatFanRPM, resultOutdoorUnit.OutdoorUnit.HeatFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
        Next
        If airRatioCapacity <> 0 Then
            sigma = sigma / airRatioCapacity
            ' For example, DeltaE_Revision 10, base1 mass 100 and current mass 125 give
            ' SigmaDeltaE 8. When the air ratio capacity is zero, SigmaDeltaE is not updated.
            result1.SigmaDeltaE = (result1.DeltaE_Revision * Me._resultBase1.OutsideMassQuantity) / sigma
        Else
            sigma = 0D
        End If

        '                    U39
        Dim low_pressureT As Decimal = Formula_LowPressureSaturationEnthalpy(Me._parent.OutsideTemperature.HeatWB)
        ' A zero formula result leaves both the working enthalpy and the saved enthalpy unchanged.
        If low_pressureT <> 0 Then
            result1.LowPressureSaturationEnthalpy = low_pressureT - result1.SigmaDeltaE
            ' The saved copy survives the overwrite further down. It is later compared against
            ' _resultBase2's saved value to choose how the rated capacity is computed.
            result1.SaveLowPressureSaturationEnthalpy = result1.LowPressureSaturationEnthalpy
        End If

        '                    L39 
        result1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(result1.LowPressureSaturationEnthalpy)
        ' DeltaTc starts from the pre high saturation temperature. The DeltaTc/DeltaTe ratio
        ' stored here is reused later to stretch DeltaTe when the maximum capacity exceeds the
        ' rated one.
        result1.DeltaTc = Me._preHighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB
        result1.DeltaTe = Me._parent.OutsideTemperature.HeatWB - result1.LowPressureSaturationTemperature
        If result1.DeltaTe <> 0 Then
            result1.DeltaTcDivideDeltaTe = result1.DeltaTc / result1.DeltaTe
        End If
        result1.LowPressure = Formula_LowPressure(result1.LowPressureSaturationTemperature)
        ' Both pressures are offset by 0.1 before the ratio is taken. The ratio is skipped only
        ' when the offset low pressure is exactly zero.
        If (result1.LowPressure + 0.1D) <> 0 Then
            result1.CompressionRatio = (Me._preHighPressure + 0.1D) / (result1.LowPressure + 0.1D)
        End If
        result1.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(result1.LowPressure)

        ' Below 6 on the outside wet bulb, LPcalc_miniVRF replaces the low pressure. The two lines
        ' after this recompute temperature and enthalpy from whichever low pressure is in effect.
        If (Me._parent.OutsideTemperature.HeatWB < 6D) Then
            result1.LowPressure = LPcalc_miniVRF(result1.OutsideTemperatureEnthalpy, result1.SaveLowPressureSaturationEnthalpy, result1.SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity)
        End If
        result1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(result1.LowPressure)
        result1.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(result1.LowPressureSaturationTemperature)
#End Region 'Indoor Unit Heat Exchanger
        '実能力割合　2017/04/20
        Dim ratedC As Decimal = 0D
        ' When the current saved enthalpy is lower than Base2's, capacity comes from
        ' Capa_calc_miniVRF times Qi. Otherwise it is Qi itself.
        If result1.SaveLowPressureSaturationEnthalpy < Me._resultBase2.SaveLowPressureSaturationEnthalpy Then
            ratedC = Capa_calc_miniVRF(low_pressureT, result1.SaveLowPressureSaturationEnthalpy, result1.SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity) * Me._preCapacityRatioQi
        Else
            ratedC = Me._preCapacityRatioQi
        End If

        ' Caps the rated capacity at Qi. For example, with Qi 1, a computed 0.9 stays 0.9 and a
        ' computed 1.1 becomes 1.
        If ratedC > Me._preCapacityRatioQi Then
            result1.CapacityRatioRatedHz = Me._preCapacityRatioQi
        Else
            result1.CapacityRatioRatedHz = ratedC
        End If

        '░░余剰能力取得 2015/6/3
        'Surplus Capacity Take
        Me._toRatedCapacitySurplusEnergy = 0D
        ' Surplus factor is the whole-unit surplus energy divided by the capacity-ratio factor,
        ' then passed through the flowchart. It stays zero when the factor is zero, which also
        ' makes the maximum capacity below zero.
        If Me._forCalcCapacityRatio <> 0 Then
            Me._toRatedCapacitySurplusEnergy = Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / Me._forCalcCapacityRatio
            Me._toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(Me._toRatedCapacitySurplusEnergy)
        End If

        '            ●	MAX容量の計算（Q10～S10）
        If (result1.CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy) < Me._preCapacityRatioQi Then
            ' Maximum capacity is the smaller of rated times surplus and Qi, then scaled by the
            ' capacity-ratio factor. For example, 0.9 times 1.2 gives 1.08, capped to 1.0, and
            ' then times 1.075 gives 1.075.
            result1.CapacityRatioMaxHz = result1.CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy
        Else
            result1.CapacityRatioMaxHz = Me._preCapacityRatioQi
        End If
        result1.CapacityRatioMaxHz = result1.CapacityRatioMaxHz * Me._forCalcCapacityRatio

        '            ●	高圧圧力／飽和温度の推定（Q11,Q12）
        If Me._preCapacityRatioQi <> 0 Then
            ' Scales the condensing difference by max capacity over Qi above the indoor dry bulb.
            ' For example, DeltaTc 20 with 1.075/1 on indoor 20 gives 41.5.
            result1.HighPressureSaturationTemperature = result1.DeltaTc * (result1.CapacityRatioMaxHz / Me._preCapacityRatioQi) + Me._parent.InsideTemperature.HeatDB
        End If

        result1.HighPressure = Formula_HighPressure(result1.HighPressureSaturationTemperature)
        ' DeltaTc becomes the scaled difference. If Qi was zero, the saturation temperature was
        ' not updated, so DeltaTc is rebuilt from its previous value.
        result1.DeltaTc = result1.HighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB
        result1.DeltaTe = Me._parent.OutsideTemperature.HeatWB - result1.LowPressureSaturationTemperature
        ' Only when the max capacity exceeds the rated one is DeltaTe stretched, keeping the
        ' DeltaTc/DeltaTe ratio found earlier.
        If result1.CapacityRatioMaxHz > result1.CapacityRatioRatedHz Then
            If result1.DeltaTcDivideDeltaTe <> 0 Then
                result1.DeltaTe = result1.DeltaTc / result1.DeltaTcDivideDeltaTe
            End If
        End If
#Region "std 125%→138%"	' std 125%→138%
        '            ●	下限圧力／飽和温度の推定　補正からコピー (U13～W13)
        '                    T13,U13
        ' + std 125%→138%
#End Region 'std 125%→138%
        ' The low side is rebuilt from DeltaTe: saturation temperature first, then enthalpy and
        ' pressure from that temperature.
        result1.LowPressureSaturationTemperature = Me._parent.OutsideTemperature.HeatWB - result1.DeltaTe
        result1.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(result1.LowPressureSaturationTemperature)
        result1.LowPressure = Formula_LowPressure(result1.LowPressureSaturationTemperature)

        If (result1.LowPressure + 0.1D) <> 0 Then
            result1.CompressionRatio = (result1.HighPressure + 0.1D) / (result1.LowPressure + 0.1D)
        End If

        '            ●	成績係数の推定　補正からコピー
        '                    Q19,Q20
        result1.CompCOP = Formula_CompCOP(result1.CompressionRatio, Me._parent.CalculationMode)
        If (result1.CompCOP + 1D) <> 0 Then
            ' Compressor input is rated capacity times max capacity divided by (COP + 1). For
            ' example, 28 × 1.075 / 4 = 7.525.
            result1.CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * result1.CapacityRatioMaxHz) / (result1.CompCOP + 1D)
        End If

#Region "Outside Unit Heat Exchanger"	' Outside Unit Heat Exchanger
        'Fan Input Part.2
        '            ●	室外機の計算
        '                    室外機の｢送風機入力｣　
        result1.FanInput = 0D
        ' Per-unit fan input is summed into a total reset just above.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In result1.OutdoorUnitResults
            resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.OutdoorUnit.HeatFanRPM, resultOutdoorUnit.OutdoorUnit.HeatFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            result1.FanInput += resultOutdoorUnit.FanInput
        Next
#End Region 'Outside Unit Heat Exchanger
        ' Input ratio compares this pass's total input with the standard-condition total, and is
        ' left unchanged when that total is zero.
        result1.OutsideInput = result1.CompInput + result1.FanInput
        If Me._resultBase1.OutsideInput <> 0 Then
            result1.InputRatio = result1.OutsideInput / Me._resultBase1.OutsideInput
        End If
        'std138直接往復端避追加　2017/04/20
        ' + (std138直接往復端避追加)
        Dim preCompInput_4_16Next As Decimal = Me._preCompInput
        ' When the input ratio exceeds PiRatioH, CAPA_R_calc receives the temperature differences,
        ' pressures and a local holding _preCompInput to produce the capacity ratio. Otherwise the
        ' capacity ratio is simply the max capacity.
        If result1.InputRatio > Me._parent.PiRatioH Then
            CAPA_R_calc(Me._parent.InsideTemperature.HeatDB, _
                Me._parent.OutsideTemperature.HeatWB, _
                result1.DeltaTc, _
                result1.DeltaTe, _
                Me._resultBase1.DeltaTc, _
                result1.HighPressureSaturationTemperature, _
                result1.LowPressureSaturationEnthalpy, _
                preCompInput_4_16Next, _
                Me._parent.WholeOutdoorUnits.HeatRatedCapacity, _
                result1.CapacityRatio, _
                result1.CompressionRatio, _
                Me._parent.CalculationMode)
        Else
            result1.CapacityRatio = result1.CapacityRatioMaxHz
        End If
        Dim OriginalOutTemp As Decimal = Me._parent.OriginalOutTemp.HeatWB
        'std228直接往復端避追加　2018/02/13
        If (Me._parent.WholeOutdoorUnits.HorsePower = 10) Then
            If 5 <= Me._parent.OriginalOutTemp.HeatWB Then
                result1.CapacityRatio = result1.CapacityRatio * 1D
            ElseIf -1 < Me._parent.OriginalOutTemp.HeatWB Then
                result1.CapacityRatio = result1.CapacityRatio * (0.0017 * OriginalOutTemp ^ 2 + 0.01 * OriginalOutTemp + 0.9233)
            Else
                result1.CapacityRatio = result1.CapacityRatio * (0.0004 * OriginalOutTemp ^ 2 + 0.0146 * OriginalOutTemp + 0.9293)
            End If
        End If

        ' Floors the compression ratio at 2.1 before COP is re-derived, so low ratios never feed
        ' Formula_CompCOP.
        If (result1.CompressionRatio < 2.1D) Then
            result1.CompressionRatio = 2.1D
        End If
        result1.CompCOP = Formula_CompCOP(result1.CompressionRatio, Me._parent.CalculationMode)
        If (result1.CompCOP + 1D) <> 0 Then
            ' Compressor input is recomputed with the final capacity ratio. Fan input is reused
            ' unchanged.
            result1.CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * result1.CapacityRatio) / (result1.CompCOP + 1D)
        End If
        result1.OutsideInput = result1.CompInput + result1.FanInput
        If Me._resultBase1.OutsideInput <> 0 Then
            result1.InputRatio = result1.OutsideInput / Me._resultBase1.OutsideInput
        End If

        '            ●	成績係数の計算　補正からコピー
        '                    Q31～S31
        If (Me._resultBase1.OutsideInput * result1.InputRatio) <> 0 Then
            ' The denominator equals this pass's total input whenever the base1 total is nonzero,
            ' so COP is delivered capacity over current input.
            result1.COP = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * result1.CapacityRatio) / (Me._resultBase1.OutsideInput * result1.InputRatio)
        End If
    End Sub

    ''' <summary>
    ''' Entry point. Every path returns True and sets _inputRatio, _capacityRatio and _COP from
    ''' _resultBase1, _resultBase2 or _result, depending on how far the temperatures and ratio are
    ''' from default.
    ''' </summary>
    Private Function Calculation_Uxpr5yvrf() As Boolean
#Region "CalculationPreparation"	' CalculationPreparation()
        ' The parent's outside wet bulb is overwritten here. All later comparisons with the
        ' default temperature therefore use the adjusted value.
        Me._parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Uxpr5yvrf(Me._parent.OutsideTemperature.HeatWB)

#End Region 'CalculationPreparation

#Region "Calculation Section Preparation Uxpr5yvrf"	' Calculation Section Preparation Uxpr5yvrf()
        '室内機がすべて暖房定格条件の場合、運転容量比を130%まで復帰（試運転後に有効、機種特性を考慮する必要はない）
        '             ●	負荷率によって復帰を考慮 
        '                    D123 ～ D126+B56 ～ B59
        Me._forCalcCapacityRatio = Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits
        ' The percentage is capped at 130, then anything above 100 is compressed to 0.25x + 75,
        ' and the result is divided by 100. So 130 becomes 1.075, 120 becomes 1.05, and 80 stays
        ' 0.8.
        If Me._forCalcCapacityRatio > 130D Then
            Me._forCalcCapacityRatio = 130D
        End If
#Region "std 100%以上	Pattern V"	' std 100%以上	Pattern V
        If Me._forCalcCapacityRatio > 100D Then
            Me._forCalcCapacityRatio = 0.25 * Me._forCalcCapacityRatio + 75D
        End If

        Me._forCalcCapacityRatio /= 100D
#End Region 'std 100%以上	Pattern V
#End Region 'Calculation Section Preparation Uxpr5yvrf

#Region "CalculationST"
        ' Each outdoor unit gets a separate result object in each of the three result sets, so
        ' each pass writes its own volume and fan input. The lists are appended to, not cleared.
        For Each outdoorUnit As PACOutdoorUnit In Me._parent.OutdoorUnits
            Dim resultOutdoorUnit As New PACResultOutdoorUnit()
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            Me._resultBase1.OutdoorUnitResults.Add(resultOutdoorUnit)

            resultOutdoorUnit = New PACResultOutdoorUnit()
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            Me._resultBase2.OutdoorUnitResults.Add(resultOutdoorUnit)

            resultOutdoorUnit = New PACResultOutdoorUnit()
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            Me._result.OutdoorUnitResults.Add(resultOutdoorUnit)
        Next

        ' Must follow list population, because the standard pass iterates _resultBase1's unit
        ' results.
        CalculationST_Uxpr5yvrf()

#End Region 'CalculationST

        ' At exactly 100% ratio and default temperatures, the ratios are 1 and the COP comes
        ' straight from the standard run.
        If Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D And _
            Me._parent.OutsideTemperature.HeatWB = Me._defaultOutsideTemperature.HeatWB And _
            Me._parent.InsideTemperature.HeatDB = Me._defaultInsideTemperature.HeatDB Then
            Me._inputRatio = 1D
            Me._capacityRatio = 1D
            Me._COP = Me._resultBase1.COP
            Return True
        Else
            ' Base2 preparation fills the _pre* fields consumed by the next step. When the
            ' temperatures are still default, Base2 results are returned without the final pass.
            CalculationPreparation_Uxpr5yvrf_Base2()

            CalculationOutsideTemperature6_Uxpr5yvrf()

            If Me._parent.OutsideTemperature.HeatWB = Me._defaultOutsideTemperature.HeatWB AndAlso _
                Me._parent.InsideTemperature.HeatDB = Me._defaultInsideTemperature.HeatDB Then
                Me._inputRatio = Me._resultBase2.InputRatio
                Me._capacityRatio = Me._resultBase2.CapacityRatio
                Me._COP = Me._resultBase2.COP
                Return True
            Else
                CalculationPreparation_Uxpr5yvrf_Final()

                CalculationFinal_Uxpr5yvrf()

                Me._inputRatio = Me._result.InputRatio
                Me._capacityRatio = Me._result.CapacityRatio
                Me._COP = Me._result.COP
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Standard-condition pass into _resultBase1 using default temperatures and the whole-unit high
    ''' and low pressures. Its COP, inputs and mass flow are the reference for every later ratio.
    ''' </summary>
    Private Sub CalculationST_Uxpr5yvrf()
        '     ●	仮定圧からの成績係数推定
        '             ●	仮定圧１および仮定圧2は計算 ・・・閾値表にて定義
        '                    計算方法は、別途指定
        Dim baseResult As PACCalculationHeatResultBase1 = Me._resultBase1

        'Outside Temperature Part.3
        ' + Outside Temperature Part.1 + Outside Temperature Part.2
        '            •    Outside Temperature Part.1
        '                    D39
        baseResult.AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)

        '	Outside Temperature Part.2
        '                    E39,F39
        baseResult.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB)

        'Outdoor_internal_Part

        ' + outdoor_internal_Part
        baseResult.OutsideVolumeWindQuantity = 0D
        For Each resultOutdoorUnit As PACResultOutdoorUnit In baseResult.OutdoorUnitResults
            '空気吹出し量の計算
            '                        I6
            resultOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity( _
                                        resultOutdoorUnit.OutdoorUnit.HeatFanRPM, _
                                        resultOutdoorUnit.OutdoorUnit.HeatFanCount, _
                                        resultOutdoorUnit.OutdoorUnit.HorsePower, _
                                        Me._parent.CalculationMode)
            baseResult.OutsideVolumeWindQuantity += resultOutdoorUnit.VolumeWindQuantity
        Next

        ' + outdoor_internal_Part
        If baseResult.AirRatioCapacity <> 0 Then
            ' Left unset when the air ratio capacity is zero. Later passes divide by this mass
            ' flow.
            baseResult.OutsideMassQuantity = baseResult.OutsideVolumeWindQuantity / baseResult.AirRatioCapacity
        End If

        '下限圧力／飽和温度の推定	S6,T6
        '                    G6o/u H6i/u  J6i/u K6i/u
        baseResult.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatHighPressure)
        baseResult.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatLowPressure)

        'std138直接往復端避追加　2017/04/20
        Dim sigma As Decimal = 0D
        Dim low_temp As Decimal = baseResult.LowPressureSaturationTemperature
        ' Cubic fit from low saturation temperature to enthalpy. At 0 it yields 9.41350948.
        sigma = 0.000295465097800582 * low_temp ^ 3 + 0.02372061 * low_temp ^ 2 + 1.733412246 * low_temp + 9.41350948
        baseResult.LowPressureSaturationEnthalpy = sigma
        'ΔE再考慮　std168,std188で追加
        baseResult.DeltaE_Revision = baseResult.OutsideTemperatureEnthalpy - baseResult.LowPressureSaturationEnthalpy
        ' Subtracting the gap from outside enthalpy restores the same enthalpy. The temperature is
        ' then re-derived from it and the cubic is applied again, twice in total.
        baseResult.LowPressureSaturationEnthalpy = baseResult.OutsideTemperatureEnthalpy - baseResult.DeltaE_Revision
        baseResult.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(baseResult.LowPressureSaturationEnthalpy)
        low_temp = baseResult.LowPressureSaturationTemperature
        sigma = 0.000295465097800582 * low_temp ^ 3 + 0.02372061 * low_temp ^ 2 + 1.733412246 * low_temp + 9.41350948
        baseResult.LowPressureSaturationEnthalpy = sigma
        'ΔE再考慮　std168,std188で追加
        baseResult.DeltaE_Revision = baseResult.OutsideTemperatureEnthalpy - baseResult.LowPressureSaturationEnthalpy
        baseResult.LowPressureSaturationEnthalpy = baseResult.OutsideTemperatureEnthalpy - baseResult.DeltaE_Revision
        baseResult.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(baseResult.LowPressureSaturationEnthalpy)
        'std138直接往復端避追加　2017/04/20

        baseResult.DeltaTc = baseResult.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
        ' The DeltaTc/DeltaTe ratio is only stored when DeltaTe is nonzero.
        baseResult.DeltaTe = Me._defaultOutsideTemperature.HeatWB - baseResult.LowPressureSaturationTemperature
        If baseResult.DeltaTe <> 0 Then
            baseResult.DeltaTcDivideDeltaTe = baseResult.DeltaTc / baseResult.DeltaTe
        End If
        '                    Q6p/u  H6p/u  I6p/u
        baseResult.LowPressure = Formula_LowPressure(baseResult.LowPressureSaturationTemperature)
        ' Uses the whole-unit high pressure, offset by 0.1 like the low pressure. There is no zero
        ' guard here.
        baseResult.CompressionRatio = (Me._parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (baseResult.LowPressure + 0.1D)
        baseResult.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(baseResult.LowPressure)

        '            •    Lower limit Pressure,Saturation Temperature
        '                     I6,J6
        baseResult.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(baseResult.LowPressure)
        'prep. W6
        baseResult.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(baseResult.LowPressureSaturationTemperature)

        '            •    Adapt Saturation Temperature and Pressure
        '                     W6,N6
        baseResult.HighPressureSaturationTemperature = baseResult.DeltaTc + Me._defaultInsideTemperature.HeatDB
        ' High pressure is re-derived from a saturation temperature rebuilt as DeltaTc above the
        ' default indoor dry bulb.
        baseResult.HighPressure = Formula_HighPressure(baseResult.HighPressureSaturationTemperature)

        '            •    Outside Temperature5 Part.6	
        '                     K16
        baseResult.DeltaTc = baseResult.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
        ' DeltaTe is refreshed with the recomputed low saturation temperature, and then the low
        ' side is rebuilt from it.
        baseResult.DeltaTe = Me._defaultOutsideTemperature.HeatWB - baseResult.LowPressureSaturationTemperature

        '            •    Lower limit Pressure,Saturation Temperature2
        '                     J16           K16
        baseResult.LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - baseResult.DeltaTe

        '            •    Outside Temperature5 Part.6
        '                     L16
        baseResult.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(baseResult.LowPressureSaturationTemperature)
        baseResult.LowPressure = Formula_LowPressure(baseResult.LowPressureSaturationTemperature)
#Region "std 125%→138%"	' std 125%→138%
        '            •    compC OP Part.4
        '                     K19,L19,M19
        '             ●	運転容量比の計算
        '                     std11はstd4, std8よりも遅れる
        '                     ・	条件1の場合  由来Sigma
        '                     std11=std9 / std10*std12
#End Region 'std 125%→138%
        ' Second compression ratio, using the reconstructed high pressure. It feeds the standard
        ' COP.
        baseResult.CompressionRatio = (baseResult.HighPressure + 0.1D) / (baseResult.LowPressure + 0.1D)

#Region "COP Computation Formula Module"	' COP Computation Formula Module()
        '             ●	圧縮機入力
        '                     std24の計算には std5 と std6とstd23 std11 が必要
        '                     N19 運転容量比（順次計算）
        baseResult.CompCOP = Formula_CompCOP(baseResult.CompressionRatio, Me._parent.CalculationMode)
        ' Compressor input at capacity ratio 1. For example, rated 28 with COP 3 gives 7.
        baseResult.CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * 1D) / (baseResult.CompCOP + 1D)

#End Region 'COP Computation Formula Module

        baseResult.FanInput = 0D
        ' Sums fan input over this set's unit results.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In baseResult.OutdoorUnitResults
            '                    ●	室外機の送風機入力
            '                        O17
            resultOutdoorUnit.FanInput = Formula_FanInput( _
                               resultOutdoorUnit.OutdoorUnit.HeatFanRPM, _
                               resultOutdoorUnit.OutdoorUnit.HeatFanCount, _
                               resultOutdoorUnit.OutdoorUnit.HorsePower, _
                               Me._parent.CalculationMode)
            baseResult.FanInput += resultOutdoorUnit.FanInput
        Next

        ' Total standard input. For example, 7 plus 0.5 of fan input gives 7.5, and the COP below
        ' becomes 28 / 7.5 ≈ 3.73.
        baseResult.OutsideInput = baseResult.CompInput + baseResult.FanInput

        '            •	暖房運転モード成績係数の時を計算 2015/6/3
        '                     BD33
        baseResult.COP = Me._parent.WholeOutdoorUnits.HeatRatedCapacity / baseResult.OutsideInput
    End Sub

    ''' <summary>
    ''' Seeds the shared _pre* fields from _resultBase1. Qi is fixed at 1, so the pre high
    ''' saturation temperature equals base1's.
    ''' </summary>
    Private Sub CalculationPreparation_Uxpr5yvrf_Base2()	' Uxpr5yvrf Base2
        Dim resultBase1 As PACCalculationHeatResultBase1 = Me._resultBase1

        Me._preCapacityRatioQi = 1D
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio

        Me._preHighPressureSaturationTemperature = (resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * Me._preCapacityRatioQi + Me._defaultInsideTemperature.HeatDB

        Me._preHighPressure = Formula_HighPressure(Me._preHighPressureSaturationTemperature)
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure

        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._preLowPressure)

        Dim sigma As Decimal = 0D
        Dim low_temp As Decimal = Me._preLowPressureSaturationTemperature
        ' The same cubic enthalpy fit as the standard pass, evaluated at the pre low saturation
        ' temperature.
        sigma = 0.000295465 * low_temp ^ 3 + 0.02372061 * low_temp ^ 2 + 1.733412246 * low_temp + 9.41350948
        Me._preLowPressureSaturationEnthalpy = sigma

        'std138直接往復端避追加　2017/04/20
        Me._preDeltaE = (resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio
        ' The enthalpy gap is scaled by the capacity-ratio factor. For example, outside 40, low
        ' side 30 and factor 1.075 give a gap of 10.75 and an enthalpy of 29.25. The temperature
        ' is then re-derived and the cubic reapplied.
        Me._preLowPressureSaturationEnthalpy = resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy)

        low_temp = Me._preLowPressureSaturationTemperature
        sigma = 0.000295465097800582 * low_temp ^ 3 + 0.02372061 * low_temp ^ 2 + 1.733412246 * low_temp + 9.41350948
        Me._preLowPressureSaturationEnthalpy = sigma
        'std138直接往復端避追加　2017/04/20


        Me._preOutsideInput = resultBase1.OutsideInput * Me._parent.PiRatioH
        ' Pre outside input scales the standard total by PiRatioH, and compressor input removes
        ' the standard fan share. For example, 7.5 × 1.1 − 0.5 = 7.75.
        Me._preCompInput = Me._preOutsideInput - resultBase1.FanInput
    End Sub
End Class
