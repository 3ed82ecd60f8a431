Option Strict On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    ' Callした物件の室外機台数が一台の時の処理に変な部分が有りました
    Private Sub CalculationTemperatureST_KanF2way()

        ' Set to True to print every intermediate value to the console, tab separated.
        Dim test As Boolean = False

        ' The values printed here are the preparatory results (the underscore-prefixed pre fields)
        ' that the rest of this method reads, so they must be filled before it runs.
        If test = True Then
            Console.WriteLine("能力比Qi" & vbTab & _preCapacityRatioQi)
            Console.WriteLine("準備：能力" & vbTab & _preCapacity)
            Console.WriteLine("準備：高圧圧力" & vbTab & _preHighPressure)
            Console.WriteLine("準備：高圧飽和温度" & vbTab & _preHighPressureSaturationTemperature)
            Console.WriteLine("準備：低圧圧力" & vbTab & _preLowPressure)
            Console.WriteLine("準備：低圧飽和温度" & vbTab & _preLowPressureSaturationTemperature)
            Console.WriteLine("準備：低圧飽和エンタルピ" & vbTab & _preLowPressureSaturationEnthalpy & vbCrLf)
            Console.WriteLine("準備：室外入力" & vbTab & _preOutsideInput)
            Console.WriteLine("準備：コンプ入力" & vbTab & _preCompInput)
            Console.WriteLine("準備：ΔE(エバ)" & vbTab & _preDeltaE)
            Console.WriteLine(vbCrLf & vbCrLf & "**********Base2計算**********" & vbCrLf)
        End If

        ' The surplus-energy factor is divided by the capacity-ratio multiplier and then floored
        ' at 1. This means it can only keep or raise the rated-Hz ratio when the MaxHz ratio is
        ' derived. For example, 1.2 / 1.5 = 0.8, which becomes 1.
        _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
        If _toRatedCapacitySurplusEnergy < 1 Then _toRatedCapacitySurplusEnergy = 1

        ' Every result below is written into _resultBase2. Several steps also read _resultBase1,
        ' namely its low-pressure saturation enthalpy, refrigerant specific volume, ΔTc and
        ' outdoor input, so the Base1 pass must already have run.
        With _resultBase2

            ' Both design points come from the default heating conditions: indoor dry bulb for the
            ' condenser side and outdoor wet bulb for the evaporator side.
            Dim insideTemperatureDB = _defaultInsideTemperature.HeatDB
            Dim outsideTemperatureWB = _defaultOutsideTemperature.HeatWB

            ' The air specific volume is used only as the divisor that turns the summed volumetric
            ' airflow into a mass flow.
            .AirRatioCapacity = Formula_AirRateCapacity(outsideTemperatureWB)
            If test = True Then Console.WriteLine("空気比容積" & vbTab & .AirRatioCapacity)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(outsideTemperatureWB)
            If test = True Then Console.WriteLine("外気温エンタルピ" & vbTab & .OutsideTemperatureEnthalpy & vbCrLf)
            ' The total is reset here because the loop below adds each unit's flow onto it.
            .OutsideVolumeWindQuantity = 0D
            For Each item In .OutdoorUnitResults
                ' Above ratio 1 a linear fan curve is used per unit. Zero RPM gives zero flow
                ' rather than the negative intercept. For example, 800 RPM with 2 fans gives
                ' (206.38 - 3.77) * 2 = 405.2.
                If _forCalcCapacityRatio > 1 Then
                    If Not item.OutdoorUnit.HeatFanRPM = 0 Then
                        item.VolumeWindQuantity = CDec((0.2579787234042553 * CDbl(item.OutdoorUnit.HeatFanRPM) - 3.769345238095238) * CDbl(item.OutdoorUnit.HeatFanCount))
                    Else
                        item.VolumeWindQuantity = 0D
                    End If
                Else
                    ' At a multiplier of 1 or less, the flow comes from the shared formula, which
                    ' also takes horsepower and the calculation mode.
                    item.VolumeWindQuantity = Formula_CapacityWindQuantity(item.OutdoorUnit.HeatFanRPM, item.OutdoorUnit.HeatFanCount, item.OutdoorUnit.HorsePower, _parent.CalculationMode)
                End If
                .OutsideVolumeWindQuantity += item.VolumeWindQuantity
            Next
            If test = True Then Console.WriteLine("室外風量(m3/min)" & vbTab & .OutsideVolumeWindQuantity)
            ' If the specific volume is zero, the mass flow keeps its previous value.
            If .AirRatioCapacity <> 0D Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            If test = True Then Console.WriteLine("室外風量(kg/min)" & vbTab & .OutsideMassQuantity)

            ' The evaporator enthalpy difference is the gap between outdoor air enthalpy and the
            ' preparatory low-pressure saturation enthalpy, scaled by Qi. For example, (40 - 30) *
            ' 0.8 = 8.
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            If test = True Then Console.WriteLine("ΔE(エバ)" & vbTab & .DeltaE_Revision)

            ' SigmaDeltaEは足しているだけのように見えるが。
            .SigmaDeltaE = .DeltaE_Revision
            If test = True Then Console.WriteLine("ΣΔE" & vbTab & .SigmaDeltaE)

            ' A copy of this first low-pressure enthalpy is saved because the live field is
            ' overwritten twice later, while the rated-Hz decision compares against the saved
            ' value.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            If test = True Then Console.WriteLine("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            If test = True Then Console.WriteLine("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            ' ΔTc starts from the preparatory high-pressure saturation temperature. FirstDeltaTc
            ' keeps this value, since ΔTc is recomputed after the high pressure is scaled.
            .DeltaTc = _preHighPressureSaturationTemperature - insideTemperatureDB
            .FirstDeltaTc = .DeltaTc
            If test = True Then Console.WriteLine("ΔTc(コンデ)" & vbTab & .DeltaTc)

            .DeltaTe = outsideTemperatureWB - .LowPressureSaturationTemperature
            If test = True Then Console.WriteLine("ΔTe(エバ)" & vbTab & .DeltaTe)
            ' The ΔTc/ΔTe ratio is stored so the evaporator difference can be rescaled later. For
            ' example, 20 / 5 gives 4. If ΔTe is zero, the ratio from before is kept.
            If Not .DeltaTe = 0D Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            If test = True Then Console.WriteLine("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe)

            ' The low pressure taken from this saturation temperature feeds the first compression
            ' ratio and the refrigerant specific volume.
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If test = True Then Console.WriteLine("低圧" & vbTab & .LowPressure)

            ' The same 0.1 offset is added to both pressures before dividing. For example, 2.9
            ' and 0.6 give 3.0 / 0.7 = 4.29. If the guard fails, the previous ratio is kept.
            If (.LowPressure + 0.1D) <> 0 Then .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            If test = True Then Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)

            ' The saturation temperature and enthalpy are recomputed from the pressure, so
            ' later steps use values consistent with the pressure formulas.
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            If test = True Then Console.WriteLine("冷媒比容積" & vbTab & .RefrigerantRatioCapacity & vbCrLf)

            If test = True Then Console.WriteLine("低圧圧力(補正)" & vbTab & .LowPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            If test = True Then Console.WriteLine("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            If test = True Then Console.WriteLine("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            ' The rated-Hz ratio comes from Capa_calc_miniVRF, scaled by Qi, only when the saved
            ' enthalpy lies below Base1's. Otherwise it is Qi itself. Either way, it is then
            ' capped at Qi.
            Dim forCalcMaxHzCapaRatio As Decimal = 0D
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                forCalcMaxHzCapaRatio = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                forCalcMaxHzCapaRatio = _preCapacityRatioQi
            End If
            ' 能力比初期値が基本能力比
            If forCalcMaxHzCapaRatio > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = forCalcMaxHzCapaRatio
            End If
            If test = True Then Console.WriteLine("能力比(定格Hz)" & vbTab & .CapacityRatioRatedHz)

            ' 元々は仮室内機が複数台ある時の能力比算出値補正、という内容なのだけれど、条件が何だかおかしい
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                ' Since the surplus factor is at least 1 and the rated-Hz ratio is at most Qi, the
                ' MaxHz ratio falls between the rated-Hz ratio and Qi at this point. For example,
                ' 0.7 * 1.2 = 0.84, which is kept if Qi is 0.9.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            ' The scaling comes after the cap at Qi, so the final MaxHz ratio can exceed Qi
            ' when _forCalcCapacityRatio > 1.
            .CapacityRatioMaxHz *= _forCalcCapacityRatio
            If test = True Then Console.WriteLine("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz)

            ' ΔTc is scaled by MaxHz / Qi. For example, ΔTc 20, ratio 0.9 and indoor 20 give
            ' 38. If Qi is zero, the previous temperature is kept.
            If _preCapacityRatioQi <> 0D Then .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + insideTemperatureDB
            If test = True Then Console.WriteLine("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)
            ' The high pressure is derived from the scaled saturation temperature, and it replaces
            ' the preparatory high pressure in the second compression ratio.
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            If test = True Then Console.WriteLine("高圧" & vbTab & .HighPressure)

            ' Both differences are refreshed. ΔTc now reflects the scaled high side, while ΔTe
            ' uses the saturation temperature recomputed from the low pressure.
            .DeltaTc = .HighPressureSaturationTemperature - insideTemperatureDB
            If test = True Then Console.WriteLine("ΔTc(コンデ)" & vbTab & .DeltaTc)
            .DeltaTe = outsideTemperatureWB - .LowPressureSaturationTemperature
            If test = True Then Console.WriteLine("ΔTe(エバ)" & vbTab & .DeltaTe & vbCrLf)

            ' When the MaxHz ratio exceeds the rated-Hz ratio, ΔTe is rebuilt from the new ΔTc so
            ' the stored ΔTc/ΔTe proportion holds. For example, ΔTc 24 with ratio 4 gives ΔTe 6.
            ' Otherwise ΔTe stays as just computed.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                If .DeltaTcDivideDeltaTe <> 0D Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            If test = True Then Console.WriteLine("ΔTe(エバ)(補正)" & vbTab & .DeltaTe)

            ' The low side is rebuilt from the corrected ΔTe in order: saturation temperature,
            ' then enthalpy, then pressure.
            .LowPressureSaturationTemperature = outsideTemperatureWB - .DeltaTe
            If test = True Then Console.WriteLine("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            If test = True Then Console.WriteLine("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If test = True Then Console.WriteLine("低圧(補正)" & vbTab & .LowPressure & vbCrLf)

            ' This second compression ratio uses the scaled high pressure instead of the
            ' preparatory one, with the same 0.1 offset on both sides.
            If (.LowPressure + 0.1D) <> 0 Then
                ' 小数点第2位をカバーしていないので直接代入
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            If test = True Then Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)

            ' The compressor COP from this pass sizes a first compressor input. This input only
            ' decides whether the input-ratio limit is exceeded.
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If test = True Then Console.WriteLine("コンプCOP" & vbTab & .CompCOP)

            If (.CompCOP + 1) <> 0 Then
                ' Compressor input is rated capacity times the ratio over COP + 1. For
                ' example, 28 * 1.0 / (3 + 1) = 7.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If
            If test = True Then Console.WriteLine("コンプ入力" & vbTab & .CompInput)

            ' 室外機毎にファン入力を算出（室内機に依らない）し、集計
            .FanInput = 0D
            ' The per-unit fan inputs computed here are reused unchanged in the final outdoor
            ' input.
            For Each item In .OutdoorUnitResults
                item.FanInput = Formula_FanInput(item.OutdoorUnit.HeatFanRPM,
                                                 item.OutdoorUnit.HeatFanCount,
                                                 item.OutdoorUnit.HorsePower,
                                                 _parent.CalculationMode)
                .FanInput += item.FanInput
            Next
            If test = True Then Console.WriteLine("ファン入力" & vbTab & .FanInput)

            ' The first outdoor input is compared against Base1's outdoor input. If Base1's input
            ' is zero, InputRatio keeps its previous value.
            .OutsideInput = .CompInput + .FanInput
            If test = True Then Console.WriteLine("室外入力" & vbTab & .OutsideInput)

            If _resultBase1.OutsideInput <> 0D Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            If test = True Then Console.WriteLine("入力比" & vbTab & .InputRatio)

            ' Above the PiRatioH input limit, the capacity ratio is left to CAPA_R_calc.
            ' Otherwise it equals the MaxHz ratio.
            If .InputRatio > _parent.PiRatioH Then
                ' The arguments mix Base2 temperatures and pressures with Base1's ΔTc and the
                ' preparatory compressor input. The printouts that follow show CapacityRatio and
                ' CompressionRatio as they stand after the call.
                CAPA_R_calc(insideTemperatureDB, outsideTemperatureWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc,
                            .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput,
                            _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            If test = True Then Console.WriteLine("能力比(補正)" & vbTab & .CapacityRatio)
            If test = True Then Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)
            ' The compression ratio is floored at 2.1 before COP and compressor input are
            ' recomputed with the corrected capacity ratio. Fan input is reused unchanged.
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D
            If test = True Then Console.WriteLine("圧縮比(補正)" & vbTab & .CompressionRatio)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If test = True Then Console.WriteLine("コンプCOP" & vbTab & .CompCOP)
            If (.CompCOP + 1) <> 0 Then
                ' Compressor input is recomputed with the corrected capacity ratio instead of the
                ' MaxHz ratio. For example, 28 * 0.8 / (3 + 1) = 5.6.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            If test = True Then Console.WriteLine("コンプ入力" & vbTab & .CompInput)
            ' The outdoor input and input ratio are refreshed from the recomputed compressor
            ' input. These are the values the cold-region correction starts from.
            .OutsideInput = .CompInput + .FanInput
            If test = True Then Console.WriteLine("室外入力" & vbTab & .OutsideInput)
            If _resultBase1.OutsideInput <> 0D Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            If test = True Then Console.WriteLine("入力比" & vbTab & .InputRatio & vbCrLf)

            ' This capacity before cold-region correction is the reference that the cold-region
            ' capacity is subtracted from. For example, 0.8 * 28 = 22.4.
            Dim preCapacity As Decimal = .CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity
            If test = True Then Console.WriteLine("能力(補正)" & vbTab & preCapacity)

            Dim preOutsideTemperatureWB = outsideTemperatureWB

            ' 寒冷地補正
            If preOutsideTemperatureWB >= _defaultOutsideTemperature.HeatWB Then
                .CapacityRatio_Correct1 = .CapacityRatio
            ElseIf preOutsideTemperatureWB >= 3 Then
                .CapacityRatio_Correct1 = _preCapacityRatioQi * _forCalcCapacityRatio * (1 - ((0.08D * (preOutsideTemperatureWB - _defaultOutsideTemperature.HeatWB)) / 3))
            ElseIf preOutsideTemperatureWB >= -8 Then
                .CapacityRatio_Correct1 = _preCapacityRatioQi * _forCalcCapacityRatio * (1 + ((0.08D * (preOutsideTemperatureWB + 8)) / 9))
            ElseIf preOutsideTemperatureWB >= -15 Then
                .CapacityRatio_Correct1 = _preCapacityRatioQi * _forCalcCapacityRatio
            ElseIf preOutsideTemperatureWB >= -18 Then
                .CapacityRatio_Correct1 = CDec((0.16 * CDbl(preOutsideTemperatureWB) + 3.88) * CDbl(.CapacityRatio))
            Else
                .CapacityRatio_Correct1 = .CapacityRatio
            End If
            If test = True Then Console.WriteLine("能力比補正(寒冷地)" & vbTab & .CapacityRatio_Correct1)

            ' This ratio compares the uncorrected base (Qi times the multiplier) with the
            ' cold-corrected ratio. It is read only in the below -15 branch.
            Dim preSThikaku As Decimal = (_preCapacityRatioQi * _forCalcCapacityRatio) / .CapacityRatio_Correct1
            If test = True Then Console.WriteLine("STとの比較" & vbTab & preSThikaku)

            ' Below -15 the ratio is raised by at most 5%. For example, with a base of 1.0 and
            ' Correct1 of 0.9, preSThikaku is 1.111 and 1.111 / 0.9 = 1.235 > 1.05, so
            ' Correct2 = 0.945. If Correct1 is zero, Correct2 keeps its previous value.
            If preOutsideTemperatureWB < -15 Then
                If .CapacityRatio_Correct1 <> 0 Then
                    If (preSThikaku / .CapacityRatio_Correct1) > 1.05D Then
                        .CapacityRatio_Correct2 = .CapacityRatio_Correct1 * 1.05D
                    Else
                        .CapacityRatio_Correct2 = _preCapacityRatioQi * _forCalcCapacityRatio
                    End If
                End If
            Else
                .CapacityRatio_Correct2 = .CapacityRatio_Correct1
            End If
            If test = True Then Console.WriteLine("能力比補正②(寒冷地)" & vbTab & .CapacityRatio_Correct2)

            ' The cold-region capacity uses Correct2, which below -15 may have been raised by up
            ' to 5%.
            Dim preCapacity_Cold As Decimal = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio_Correct2
            If test = True Then Console.WriteLine("能力(寒冷地)" & vbTab & preCapacity_Cold)

            ' The difference is negative when the cold correction lowered capacity. It is added to
            ' the outdoor input before the quadratic factor is applied.
            Dim preCapacityDifferential As Decimal = preCapacity_Cold - preCapacity
            If test = True Then Console.WriteLine("能力差分" & vbTab & preCapacityDifferential & vbCrLf)

            Dim preCorrectionRatio As Decimal

            ' The input correction has its own bands. At or above the default wet bulb, the input
            ' is unchanged. From -15 up, a quadratic factor multiplies the input plus the capacity
            ' difference. Below -15, the input rises by 40% only when Correct2 is under the base
            ' ratio.
            If preOutsideTemperatureWB >= _defaultOutsideTemperature.HeatWB Then
                .OutsideInput_Collect1 = .OutsideInput
            ElseIf preOutsideTemperatureWB >= -15 Then
                preCorrectionRatio = 0D
                ' power8 stays True only when every outdoor unit is 8 HP, and the loop stops at
                ' the first other size. An empty unit list leaves it True.
                Dim power8 As Boolean = True

                For Each item In _parent.OutdoorUnits
                    If item.HorsePower <> 8D Then
                        power8 = False
                        Exit For
                    End If
                Next

                If power8 = True Then
                    ' Each quadratic gives the correction factor from the outdoor wet bulb. For
                    ' example, at -5 the 8 HP curve gives -0.01 + 0.023 + 0.8191 = 0.8321, and the
                    ' other curve gives 1.0113.
                    preCorrectionRatio = CDec(-0.0004 * Math.Pow(CDbl(outsideTemperatureWB), 2) - 0.0046 * CDbl(outsideTemperatureWB) + 0.8191)
                Else
                    preCorrectionRatio = CDec(-0.0006 * Math.Pow(CDbl(outsideTemperatureWB), 2) - 0.0085 * CDbl(outsideTemperatureWB) + 0.9838)
                End If

                ' For example, a capacity difference of 2 and an input of 8 give (2 + 8) * 0.8321
                ' = 8.321.
                .OutsideInput_Collect1 = preCorrectionRatio * (preCapacityDifferential + .OutsideInput)

            ' This branch is reached only below -15.
            ElseIf .CapacityRatio_Correct2 < _preCapacityRatioQi * _forCalcCapacityRatio Then
                .OutsideInput_Collect1 = .OutsideInput * 1.4D
            Else
                .OutsideInput_Collect1 = .OutsideInput
            End If
            If test = True Then Console.WriteLine("室外入力補正(寒冷地)" & vbTab & .OutsideInput_Collect1)

            ' This keeps the corrected input between OutsideInput and _preOutsideInput. The
            ' ceiling is tested first, so when _preOutsideInput is below OutsideInput,
            ' _preOutsideInput wins.
            If .OutsideInput_Collect1 > _preOutsideInput Then
                .OutsideInput_Collect2 = _preOutsideInput
            ElseIf .OutsideInput_Collect1 > .OutsideInput Then
                .OutsideInput_Collect2 = .OutsideInput_Collect1
            Else
                .OutsideInput_Collect2 = .OutsideInput
            End If
            If test = True Then Console.WriteLine("室外入力補正②(寒冷地)" & vbTab & .OutsideInput_Collect2)

            ' The clamped input is expressed relative to Base1's outdoor input. The COP step
            ' multiplies it back, so that step divides by the clamped input itself.
            .InputRatio_Correct = .OutsideInput_Collect2 / _resultBase1.OutsideInput
            If test = True Then Console.WriteLine("入力比補正(寒冷地)" & vbTab & .InputRatio_Correct)

            ' COP is capacity from CapacityRatio_Correct1 over the clamped input, because
            ' InputRatio_Correct * base input equals OutsideInput_Collect2. For example, 0.9 *
            ' 28 / 8 = 3.15.
            If (_resultBase1.OutsideInput * .InputRatio_Correct) <> 0 Then
                .COP = (.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio_Correct * _resultBase1.OutsideInput)
            End If
            If test = True Then Console.WriteLine("ＣＯＰ" & vbTab & .COP)

            If test = True Then Console.WriteLine(vbCrLf & "**********Base2計算終了**********" & vbCrLf & vbCrLf)

        End With

    End Sub

End Class
