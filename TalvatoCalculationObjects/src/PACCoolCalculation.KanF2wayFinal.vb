Option Strict On

Imports Talvato.Common
Imports Talvato.Common.Interface

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region " Fields "

#Region " Temporary "

#End Region
#End Region

#Region " Methods "
#Region " CalculationIntervalFinal "
    ''' <summary>
    ''' Final cooling pass for this unit type. It needs _result, _resultBase1, _resultBase2, the
    ''' _pre* fields and the _wb19 ratios to be set before it runs. Every value is written into
    ''' _result, because resultSpecialCondition refers to that same object.
    ''' </summary>
    Private Sub CalculationFinal_KanF2way()
        Dim resultSpecialCondition As PACCalculationCoolResultBase2 = Me._result

        ' All console tracing in this method is off unless this local is set to True.
        Dim DEBUG_PRINT As Boolean = False

        If DEBUG_PRINT Then
            Console.WriteLine("能力比Qi" & vbTab & Me._preCapacityRatioQi)
            Console.WriteLine("準備：能力" & vbTab & Me._preCapacity)
            Console.WriteLine("準備：高圧飽和温度" & vbTab & Me._preHighPressureSaturationTemperature)
            Console.WriteLine("準備：高圧圧力" & vbTab & Me._preHighPressure)
            Console.WriteLine("準備：低圧飽和温度" & vbTab & Me._preLowPressureSaturationTemperature)
            Console.WriteLine("準備：低圧圧力" & vbTab & Me._preLowPressure)
            Console.WriteLine("準備：室外入力" & vbTab & Me._preOutsideInput)
            Console.WriteLine("準備：コンプ入力" & vbTab & Me._preCompInput)
            Console.WriteLine("準備：高圧(2.1)" & vbTab & Me._preHighPressure_Ratio2point1 & vbCrLf)
        End If

        '室内室外条件を取得する
        Dim insideWB As Decimal = Me._parent.InsideTemperature.CoolWB
        ' These are the requested cooling conditions, indoor wet bulb and outdoor dry bulb. Later
        ' steps compare them with _defaultInsideTemperature and _defaultOutsideTemperature to
        ' choose between the standard path and the corrected path, so both must be read before any
        ' of those tests.
        Dim outsideDB As Decimal = Me._parent.OutsideTemperature.CoolDB

        If DEBUG_PRINT Then
            Console.WriteLine(vbCrLf & "**********" & "Final計算" & "**********")
            Console.WriteLine("室内WB" & vbTab & insideWB)
            Console.WriteLine("室外DB" & vbTab & outsideDB)
            Console.WriteLine("温度ST時の能力比" & vbTab & Me._wb19CapacityRatio)
            Console.WriteLine("温度ST時の入力比" & vbTab & Me._wb19InputRatio & vbCrLf)
        End If

        '空気比容積
        resultSpecialCondition.AirRatioCapacity = Formula_AirRateCapacity(outsideDB)

        If DEBUG_PRINT Then
            Console.WriteLine("空気比容積" & vbTab & resultSpecialCondition.AirRatioCapacity)
        End If

        '室外風量
        resultSpecialCondition.OutsideVolumeWindQuantity = 0

        ' The total starts at zero and each outdoor unit's volume airflow is added to it. Each
        ' unit also keeps its own VolumeWindQuantity, because the fan-speed loop near the end
        ' scales that stored value by the change in total mass flow.
        For Each r As PACResultOutdoorUnit In resultSpecialCondition.OutdoorUnitResults


            ' This first pass works from the configured cooling fan RPM, fan count and horsepower
            ' of each unit, together with the parent's calculation mode. If OutdoorUnitResults is
            ' empty, the total stays at zero.
            r.VolumeWindQuantity = Me.Formula_VolumeWindQuantity(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            resultSpecialCondition.OutsideVolumeWindQuantity += r.VolumeWindQuantity

        Next

        If DEBUG_PRINT Then
            Console.WriteLine("室外風量(m3/min)" & vbTab & resultSpecialCondition.OutsideVolumeWindQuantity)
        End If

        '室外風量(m3/min)→室外風量(kg/min)
        If resultSpecialCondition.AirRatioCapacity <> 0 Then
            ' Volume flow divided by air specific volume (空気比容積) gives mass flow. A zero
            ' specific volume leaves OutsideMassQuantity unchanged.
            resultSpecialCondition.OutsideMassQuantity = resultSpecialCondition.OutsideVolumeWindQuantity / resultSpecialCondition.AirRatioCapacity
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("室外風量(kg/min)" & vbTab & resultSpecialCondition.OutsideMassQuantity & vbCrLf)
        End If

        ' The prepared condensing temperature difference is divided by the airflow ratio
        ' against base2. For example, a prepared high saturation temperature of 45 with a
        ' default outdoor DB of 35 gives 10. With a mass ratio of 1.25 this becomes ΔT 8.
        resultSpecialCondition.DeltaT = (Me._preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB) / (resultSpecialCondition.OutsideMassQuantity / Me._resultBase2.OutsideMassQuantity)

        If DEBUG_PRINT Then
            Console.WriteLine("ΔT(コンデ)" & vbTab & resultSpecialCondition.DeltaT)
        End If

        ' Evaporator temperature difference is indoor WB minus the prepared low saturation
        ' temperature.
        resultSpecialCondition.DeltaTe = insideWB - Me._preLowPressureSaturationTemperature

        If DEBUG_PRINT Then
            Console.WriteLine("ΔT(エバ)" & vbTab & resultSpecialCondition.DeltaTe)
        End If

        ' The ΔTc/ΔTe ratio is kept and reused to rescale ΔTe each time the condensing difference
        ' is revised, so the two stay in proportion. For example, ΔT 8 and ΔTe 10 give 0.8. If ΔTe
        ' is zero, the ratio keeps its previous value, and the later rescaling steps that test it
        ' for zero may be skipped.
        If resultSpecialCondition.DeltaTe <> 0 Then
            resultSpecialCondition.DeltaTcDivideDeltaTe = resultSpecialCondition.DeltaT / resultSpecialCondition.DeltaTe
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("dtc/dte" & vbTab & resultSpecialCondition.DeltaTcDivideDeltaTe)
        End If

        ' The condensing temperature is taken at the actual outdoor dry bulb. For example, an
        ' outdoor DB of 30 with ΔT 8 gives 38.
        resultSpecialCondition.HighPressureSaturationTemperature = outsideDB + resultSpecialCondition.DeltaT

        If DEBUG_PRINT Then
            Console.WriteLine("高圧飽和温度" & vbTab & resultSpecialCondition.HighPressureSaturationTemperature)
        End If

        ' This local captures the uncorrected high saturation temperature. It is not the field
        ' Me._preHighPressureSaturationTemperature of the same name. It is passed to the first
        ' compression-ratio correction and is the divisor when the low saturation temperature is
        ' scaled near the end.
        Dim preHighPressureSaturationTemperature As Decimal = resultSpecialCondition.HighPressureSaturationTemperature

        '高圧圧力
        resultSpecialCondition.HighPressure = Me.Formula_HighPressure(resultSpecialCondition.HighPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("高圧圧力" & vbTab & resultSpecialCondition.HighPressure)
        End If

        ' This first ratio pairs the newly computed high pressure with the prepared low pressure.
        ' The steps after the corrections divide by the recomputed LowPressure instead.
        If (Me._preLowPressure + 0.1D) <> 0 Then
            ' The ratio uses pressures offset by 0.1. For example, high 2.0 and low 0.7 give
            ' 2.1 / 0.8 = 2.625.
            resultSpecialCondition.CompressionRatio = (resultSpecialCondition.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比" & vbTab & resultSpecialCondition.CompressionRatio)
        End If

        '理論
        resultSpecialCondition.CompCOP = Me.Formula_CompCOP(resultSpecialCondition.CompressionRatio, Me._parent.CalculationMode)

        If DEBUG_PRINT Then
            Console.WriteLine("コンプCOP" & vbTab & resultSpecialCondition.CompCOP)
        End If

        ' Compressor input here is the prepared capacity divided by the theoretical COP. For
        ' example, 28 / 3.5 gives 8. A zero COP leaves CompInput unchanged. The value is compared
        ' with _preCompInput to decide whether the compression-ratio correction runs.
        If resultSpecialCondition.CompCOP <> 0 Then
            resultSpecialCondition.CompInput = Me._preCapacity / resultSpecialCondition.CompCOP
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("コンプ入力" & vbTab & resultSpecialCondition.CompInput)
        End If

        'ファン入力
        resultSpecialCondition.FanInput = 0

        ' Fan input is summed from the configured cooling fan RPM. The second fan-input loop uses
        ' the FanRPM derived from the corrected airflow instead.
        For Each r As PACResultOutdoorUnit In resultSpecialCondition.OutdoorUnitResults
            r.FanInput = Me.Formula_FanInput(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            resultSpecialCondition.FanInput += r.FanInput
        Next

        If DEBUG_PRINT Then
            Console.WriteLine("ファン入力(全体)" & vbTab & resultSpecialCondition.FanInput)
        End If

        '室外入力
        resultSpecialCondition.OutsideInput = resultSpecialCondition.CompInput + resultSpecialCondition.FanInput

        If DEBUG_PRINT Then
            Console.WriteLine("室外入力" & vbTab & resultSpecialCondition.OutsideInput)
        End If

        '入力比
        If Me._resultBase1.OutsideInput <> 0 Then
            ' This input ratio is provisional. It is overwritten at the end, either by the capped
            ' ratio or by the ratio from the recomputed outdoor input. It survives only if base1
            ' input is zero there as well.
            resultSpecialCondition.InputRatio = resultSpecialCondition.OutsideInput / Me._resultBase1.OutsideInput
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("入力比" & vbTab & resultSpecialCondition.InputRatio & vbCrLf)
        End If

        '高圧圧力保存
        If (resultSpecialCondition.HighPressure < Me._preHighPressure_Ratio2point1) Then
            '圧縮比2.1以上を保証

            resultSpecialCondition.HighPressure = Me._preHighPressure_Ratio2point1
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("高圧圧力(圧縮比2.1補正)" & vbTab & resultSpecialCondition.HighPressure)
        End If

        ' HighPressure has just been raised to at least _preHighPressure_Ratio2point1.
        ' SaveHighPressure is therefore never below that floor. The later `<=` test on it passes
        ' only when the two are equal, which means the floor was applied or the computed pressure
        ' matched it exactly.
        resultSpecialCondition.SaveHighPressure = resultSpecialCondition.HighPressure

        ' The ratio is recomputed from the possibly raised high pressure and the prepared low
        ' pressure, using the same 0.1 offset. For example, a raised pressure of 2.3 over a low
        ' pressure of 0.9 gives 2.4 / 1.0 = 2.4.
        If (Me._parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> 0 Then
            resultSpecialCondition.CompressionRatio = (resultSpecialCondition.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比ここまで" & vbTab & resultSpecialCondition.CompressionRatio)
        End If

        ' The snapshot is converted to Double, and the comparison after the correction converts
        ' the new ratio the same way. The test therefore sees a change only if the correction step
        ' actually assigned a different value.
        Dim preCompressionRatio As Double = CDbl(resultSpecialCondition.CompressionRatio)

        '高圧飽和温度
        If (insideWB <> Me._defaultInsideTemperature.CoolWB) OrElse (outsideDB <> Me._defaultOutsideTemperature.CoolDB) Then
            ' The high saturation temperature is re-derived from the possibly raised pressure only
            ' when either actual condition differs from its default. At the default conditions it
            ' keeps outdoor DB + ΔT from the first pass.
            resultSpecialCondition.HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(resultSpecialCondition.HighPressure)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("高圧飽和温度" & vbTab & resultSpecialCondition.HighPressureSaturationTemperature)
        End If

        ' Snapshot used to tell whether the corrections below changed the high saturation
        ' temperature. If they did not, ΔTc falls back to ΔT.
        Dim preHSTDash As Decimal = resultSpecialCondition.HighPressureSaturationTemperature

        '高圧圧力が飽和温度より小さい時補正
        If (resultSpecialCondition.DeltaT <> 0) And (resultSpecialCondition.DeltaTe <> 0) Then
            '高圧圧力、低圧圧力、ΔTS、ΔTCを算出する
            '高圧圧力とΔTC（室外温度-高圧飽和温度）は反復計算により能力比が指定能力比より-0.02～0.02になるよう求める
            '低圧圧力はΔTS（室内温度-低圧飽和温度）
            '高圧圧力、低圧圧力、ΔTS、ΔTCより複数台の圧縮比を求める
            If (resultSpecialCondition.CompInput > Me._preCompInput) Then

                '圧縮比１．３以下の時は圧縮比補正計算を行わない
                '圧縮比1.3に対する高圧飽和温度を求める

                resultSpecialCondition.CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(outsideDB, insideWB, resultSpecialCondition.DeltaT, resultSpecialCondition.DeltaTe, Me._resultBase1.DeltaTe, preHighPressureSaturationTemperature, Me._preLowPressureSaturationTemperature, Me._preCompInput, Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio))

            End If
        End If

        ' The correction above runs only when ΔT and ΔTe are both nonzero and the computed
        ' compressor input exceeds _preCompInput. Otherwise CompressionRatio still equals
        ' preCompressionRatio, and the flowchart step below is skipped.
        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比(補正)" & vbTab & resultSpecialCondition.CompressionRatio)
        End If

        '温度TSTにて圧縮比が変わっていたら、高圧飽和温度を見直す
        If preCompressionRatio <> CDbl(resultSpecialCondition.CompressionRatio) Then
            ' The flowchart is given the corrected compression ratio and returns a matching
            ' high saturation temperature.
            resultSpecialCondition.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(outsideDB, insideWB, resultSpecialCondition.DeltaT, resultSpecialCondition.DeltaTe, resultSpecialCondition.HighPressureSaturationTemperature, Me._preLowPressureSaturationTemperature, resultSpecialCondition.CompressionRatio)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("高圧飽和温度補正" & vbTab & resultSpecialCondition.HighPressureSaturationTemperature & vbCrLf)
        End If


        ' When the temperature changed, ΔTc is taken from the new temperature. For example, a high
        ' saturation temperature of 40 with outdoor DB 30 gives ΔTc 10.
        If resultSpecialCondition.HighPressureSaturationTemperature <> preHSTDash Then
            resultSpecialCondition.DeltaTc = resultSpecialCondition.HighPressureSaturationTemperature - outsideDB
        Else
            resultSpecialCondition.DeltaTc = resultSpecialCondition.DeltaT
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTc(コンデ)" & vbTab & resultSpecialCondition.DeltaTc)
        End If

        If resultSpecialCondition.DeltaTcDivideDeltaTe <> 0 Then
            ' ΔTe is rescaled so that ΔTc/ΔTe keeps the first-pass ratio. For example, ΔTc 10 with
            ' a ratio of 0.8 gives ΔTe 12.5. A zero ratio leaves ΔTe unchanged.
            resultSpecialCondition.DeltaTe = resultSpecialCondition.DeltaTc / resultSpecialCondition.DeltaTcDivideDeltaTe
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTe(エバ)" & vbTab & resultSpecialCondition.DeltaTe)
        End If

        ' The evaporating temperature follows from the rescaled ΔTe. For example, WB 19 minus 12.5
        ' gives 6.5.
        resultSpecialCondition.LowPressureSaturationTemperature = insideWB - resultSpecialCondition.DeltaTe

        If DEBUG_PRINT Then
            Console.WriteLine("低圧飽和温度補正" & vbTab & resultSpecialCondition.LowPressureSaturationTemperature)
        End If

        '高圧圧力
        resultSpecialCondition.HighPressure = Me.Formula_HighPressure(resultSpecialCondition.HighPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("高圧圧力" & vbTab & resultSpecialCondition.HighPressure)
        End If

        ' preHighPressure holds the pressure recomputed from the corrected saturation temperature.
        ' It is passed to the F2WAY flowchart, and the MaxPressure tests below are made against
        ' it. Later reassignments of HighPressure do not change it.
        Dim preHighPressure As Decimal = resultSpecialCondition.HighPressure

        '低圧圧力
        resultSpecialCondition.LowPressure = Me.Formula_LowPressure(resultSpecialCondition.LowPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("低圧圧力" & vbTab & resultSpecialCondition.LowPressure)
        End If

        '圧縮比
        If (resultSpecialCondition.LowPressure + 0.1D) <> 0 Then
            ' From this point the compression ratio uses the recomputed low pressure rather than
            ' the prepared one.
            resultSpecialCondition.CompressionRatio = (resultSpecialCondition.HighPressure + 0.1D) / (resultSpecialCondition.LowPressure + 0.1D)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比(補正)2" & vbTab & resultSpecialCondition.CompressionRatio)
        End If

        '高圧飽和温度
        resultSpecialCondition.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature_F2WAY(preHighPressure, resultSpecialCondition.HighPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("高圧飽和温度(補正)2" & vbTab & resultSpecialCondition.HighPressureSaturationTemperature & vbCrLf)
        End If

        ' This second comparison uses the same snapshot. When the temperature changed, preHSTDash
        ' moves to the new value, so the third comparison reacts only to a further change. The
        ' else branch sets ΔTc back to the first-pass ΔT. Any ΔTc from the first correction is
        ' discarded.
        If resultSpecialCondition.HighPressureSaturationTemperature <> preHSTDash Then
            resultSpecialCondition.DeltaTc = resultSpecialCondition.HighPressureSaturationTemperature - outsideDB

            preHSTDash = resultSpecialCondition.HighPressureSaturationTemperature
        Else
            resultSpecialCondition.DeltaTc = resultSpecialCondition.DeltaT
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTc(コンデ)" & vbTab & resultSpecialCondition.DeltaTc)
        End If

        ' ΔTe is rescaled again with the unchanged first-pass ratio, and from it the low
        ' saturation temperature, low pressure and compression ratio are recomputed.
        If resultSpecialCondition.DeltaTcDivideDeltaTe <> 0 Then
            resultSpecialCondition.DeltaTe = resultSpecialCondition.DeltaTc / resultSpecialCondition.DeltaTcDivideDeltaTe
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTe(エバ)" & vbTab & resultSpecialCondition.DeltaTe)
        End If

        resultSpecialCondition.LowPressureSaturationTemperature = insideWB - resultSpecialCondition.DeltaTe

        If DEBUG_PRINT Then
            Console.WriteLine("低圧飽和温度補正" & vbTab & resultSpecialCondition.LowPressureSaturationTemperature)
        End If

        '高圧圧力
        resultSpecialCondition.HighPressure = Me.Formula_HighPressure(resultSpecialCondition.HighPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("高圧圧力" & vbTab & resultSpecialCondition.HighPressure)
        End If

        '低圧圧力
        resultSpecialCondition.LowPressure = Me.Formula_LowPressure(resultSpecialCondition.LowPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("低圧圧力" & vbTab & resultSpecialCondition.LowPressure)
        End If

        '圧縮比
        If (resultSpecialCondition.LowPressure + 0.1D) <> 0 Then
            ' High and low pressures are now both derived from the twice-corrected saturation
            ' temperatures.
            resultSpecialCondition.CompressionRatio = (resultSpecialCondition.HighPressure + 0.1D) / (resultSpecialCondition.LowPressure + 0.1D)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比(補正)3" & vbTab & resultSpecialCondition.CompressionRatio & vbCrLf)
        End If

        ' Equality with MaxPressure is enough to trigger this scaling and the compression-ratio
        ' correction below. The flowchart step further down requires preHighPressure to be
        ' strictly greater.
        If preHighPressure >= Me._parent.MaxPressure Then
            ' The low saturation temperature is scaled by how far the high saturation
            ' temperature moved from its uncorrected value. For example, 50 / 55 × 10 gives
            ' about 9.09.
            resultSpecialCondition.LowPressureSaturationTemperature = (resultSpecialCondition.HighPressureSaturationTemperature / preHighPressureSaturationTemperature) * resultSpecialCondition.LowPressureSaturationTemperature
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("低圧飽和温度補正2" & vbTab & resultSpecialCondition.LowPressureSaturationTemperature)
        End If

        '低圧圧力
        resultSpecialCondition.LowPressure = Me.Formula_LowPressure(resultSpecialCondition.LowPressureSaturationTemperature)

        If DEBUG_PRINT Then
            Console.WriteLine("低圧圧力2" & vbTab & resultSpecialCondition.LowPressure)
        End If

        '圧縮比
        If (resultSpecialCondition.LowPressure + 0.1D) <> 0 Then
            ' HighPressure has not changed since the third recomputation. Only the low pressure
            ' moves here, and only when the scaling above applied.
            resultSpecialCondition.CompressionRatio = (resultSpecialCondition.HighPressure + 0.1D) / (resultSpecialCondition.LowPressure + 0.1D)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比(補正)4" & vbTab & resultSpecialCondition.CompressionRatio)
        End If

        ' ΔTe is rebuilt from the low saturation temperature. If the scaling was skipped, this
        ' returns the same ΔTe apart from decimal rounding, because that temperature was itself
        ' insideWB − ΔTe.
        resultSpecialCondition.DeltaTe = insideWB - resultSpecialCondition.LowPressureSaturationTemperature

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTe(エバ)" & vbTab & resultSpecialCondition.DeltaTe & vbCrLf)
        End If

        ' The ratio is replaced with one built from the current ΔTc and ΔTe. The rescaling step
        ' below uses this new ratio, not the first-pass one.
        resultSpecialCondition.DeltaTcDivideDeltaTe = resultSpecialCondition.DeltaTc / resultSpecialCondition.DeltaTe

        If DEBUG_PRINT Then
            Console.WriteLine("dtc/dte2" & vbTab & resultSpecialCondition.DeltaTcDivideDeltaTe)
        End If

        '高圧圧力が最大圧力以上のとき実施
        If preHighPressure >= Me._parent.MaxPressure Then   '新REP対応　2009/4/17
            ' This second correction receives the current ΔTc, ΔTe and both current saturation
            ' temperatures, where the first call received first-pass values. Its Double result is
            ' converted to Decimal with CDec.
            resultSpecialCondition.CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(outsideDB, insideWB, resultSpecialCondition.DeltaTc, resultSpecialCondition.DeltaTe, Me._resultBase1.DeltaTe, resultSpecialCondition.HighPressureSaturationTemperature, resultSpecialCondition.LowPressureSaturationTemperature, Me._preCompInput, Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio))
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("圧縮比(補正)5" & vbTab & resultSpecialCondition.CompressionRatio)
        End If

        '高圧圧力が最大圧力より大きいとき実施
        If preHighPressure > Me._parent.MaxPressure Then   '新REP対応　2009/4/17
            ' DeltaT still holds the first-pass condensing difference at this point, because it is
            ' not reassigned until after the capacity ratio is set.
            resultSpecialCondition.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(outsideDB, insideWB, resultSpecialCondition.DeltaT, resultSpecialCondition.DeltaTe, resultSpecialCondition.HighPressureSaturationTemperature, resultSpecialCondition.LowPressureSaturationTemperature, resultSpecialCondition.CompressionRatio)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("高圧飽和温度(補正)3" & vbTab & resultSpecialCondition.HighPressureSaturationTemperature)
        End If

        ' There is no else branch here. When the temperature is unchanged, ΔTc keeps the value set
        ' after the second comparison.
        If resultSpecialCondition.HighPressureSaturationTemperature <> preHSTDash Then
            resultSpecialCondition.DeltaTc = resultSpecialCondition.HighPressureSaturationTemperature - outsideDB
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTc(コンデ)4" & vbTab & resultSpecialCondition.DeltaTc)
        End If

        ' ΔTe is rescaled with the ratio recomputed just above. It is the numerator of the
        ' capacity ratio.
        If resultSpecialCondition.DeltaTcDivideDeltaTe <> 0 Then
            resultSpecialCondition.DeltaTe = resultSpecialCondition.DeltaTc / resultSpecialCondition.DeltaTcDivideDeltaTe
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ΔTe(エバ)5" & vbTab & resultSpecialCondition.DeltaTe & vbCrLf)
        End If

        '2004.12外部用に対応
        If Me._forCalcCapacityRatio > 1 Then
            ' The capacity ratio is ΔTe relative to base1's ΔTe. With a specified ratio above 1,
            ' the factor applies only when the indoor WB is at or above its default. For example,
            ' with ΔTe 12, base ΔTe 10 and factor 1.1, the result is 1.32, or 1.2 below the
            ' default WB.
            If insideWB >= Me._defaultInsideTemperature.CoolWB Then
                resultSpecialCondition.CapacityRatio = (resultSpecialCondition.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
            Else
                resultSpecialCondition.CapacityRatio = resultSpecialCondition.DeltaTe / Me._resultBase1.DeltaTe
            End If
        Else
            ' At a specified ratio of 1 or less, the factor is always applied. For example, 12 /
            ' 10 × 0.9 gives 1.08.
            resultSpecialCondition.CapacityRatio = (resultSpecialCondition.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("能力比" & vbTab & resultSpecialCondition.CapacityRatio)
        End If

        'セントラルコントローラ用の補正の前の値を取得する
        Dim capacityRatioCentral As Decimal = resultSpecialCondition.CapacityRatio

        '2004.12外部用に対応WB30以外
        If (Me._forCalcCapacityRatio > 1) AndAlso (insideWB < Me._defaultInsideTemperature.CoolWB) Then

            'SPA-646798【SPO:ボトムアップ】準備（指定能力比と指定室内温度が100%以上の時のＩＰ制御生産値）Warning対応
            '温度ＳＴ時の能力比をとる
            If ((resultSpecialCondition.CapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100D) >= Me._wb19CapacityRatio Then
                ' The ratio is scaled by CoolCapacityRatioIndoorAndOutdoorUnits, treated as a
                ' percentage, and capped at _wb19CapacityRatio. For example, 1.2 × 90 / 100 gives
                ' 1.08. With a cap of 1.05 the result is 1.05; with a cap of 1.10 it stays 1.08.
                resultSpecialCondition.CapacityRatio = Me._wb19CapacityRatio
            Else
                resultSpecialCondition.CapacityRatio = (resultSpecialCondition.CapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100D
            End If

            If DEBUG_PRINT Then
                Console.WriteLine("能力比(容量100%以上補正)" & vbTab & resultSpecialCondition.CapacityRatio)
            End If

        End If

        'ΔT
        resultSpecialCondition.DeltaT = resultSpecialCondition.HighPressureSaturationTemperature - outsideDB

        If DEBUG_PRINT Then
            Console.WriteLine("ΔT(コンデ)" & vbTab & resultSpecialCondition.DeltaT)
        End If

        ' This snapshot of mass flow is taken before any recalculation. It is the divisor that
        ' gives each unit its share of the new airflow.
        Dim preOutsideMassQuantity As Decimal = resultSpecialCondition.OutsideMassQuantity

        '室外風量
        '室外風量(kg/min)
        If (resultSpecialCondition.SaveHighPressure <= Me._preHighPressure_Ratio2point1) Then
            ' Mass flow is set inversely to the new ΔT, relative to base2. For example, base2 flow
            ' 100 with base2 ΔT 10 and ΔT 8 gives 125. Otherwise the flow from the first pass is
            ' kept, and every unit's share stays unchanged.
            resultSpecialCondition.OutsideMassQuantity = Me._resultBase2.OutsideMassQuantity * (Me._resultBase2.DeltaT / resultSpecialCondition.DeltaT)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("室外風量(kg/min)" & vbTab & resultSpecialCondition.OutsideMassQuantity)
        End If

        '室外風量(kg/min→m3/min)
        resultSpecialCondition.OutsideVolumeWindQuantity = resultSpecialCondition.OutsideMassQuantity * resultSpecialCondition.AirRatioCapacity

        If DEBUG_PRINT Then
            Console.WriteLine("室外風量(m3/min)" & vbTab & resultSpecialCondition.OutsideVolumeWindQuantity)
        End If

        '室外機
        Dim index As Integer = 0

        ' Each unit's redistributed airflow gives a fan speed. That FanRPM, not the configured
        ' CoolFanRPM, feeds the fan-input loop below.
        For Each r As PACResultOutdoorUnit In resultSpecialCondition.OutdoorUnitResults


            ' Each unit keeps its share of the total. For example, 100 m3/min with total mass
            ' flow going from 120 to 108 gives 90.
            r.WindQuantity = (r.VolumeWindQuantity * resultSpecialCondition.OutsideMassQuantity) / preOutsideMassQuantity

            If DEBUG_PRINT Then
                Console.WriteLine("室外風量" & index & vbTab & r.WindQuantity)
            End If

            'ファン回転数
            r.FanRPM = Formula_FanRPM(r.WindQuantity, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, Me._parent.CalculationMode)

            If DEBUG_PRINT Then
                Console.WriteLine("ファン回転数" & index & vbTab & r.FanRPM)
            End If
        Next

        '理論
        resultSpecialCondition.CompCOP = Me.Formula_CompCOP(resultSpecialCondition.CompressionRatio, Me._parent.CalculationMode)

        If DEBUG_PRINT Then
            Console.WriteLine(vbCrLf & "コンプCOP" & vbTab & resultSpecialCondition.CompCOP)
        End If

        ' Compressor input is now based on rated capacity times the final capacity ratio, not on
        ' the prepared capacity. For example, 28 × 1.05 / 3.5 gives 8.4. A zero COP leaves
        ' CompInput unchanged.
        If resultSpecialCondition.CompCOP <> 0 Then
            resultSpecialCondition.CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * resultSpecialCondition.CapacityRatio / resultSpecialCondition.CompCOP
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("コンプ入力" & vbTab & resultSpecialCondition.CompInput)
        End If

        'ファン入力
        resultSpecialCondition.FanInput = 0

        ' Fan input is summed again from the derived FanRPM of each unit, after resetting the
        ' total to zero.
        For Each r As PACResultOutdoorUnit In resultSpecialCondition.OutdoorUnitResults
            r.FanInput = Me.Formula_FanInput(r.FanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            resultSpecialCondition.FanInput += r.FanInput
        Next

        If DEBUG_PRINT Then
            Console.WriteLine("ファン入力" & vbTab & resultSpecialCondition.FanInput)
        End If

        '室外入力
        resultSpecialCondition.OutsideInput = resultSpecialCondition.CompInput + resultSpecialCondition.FanInput

        If DEBUG_PRINT Then
            Console.WriteLine("室外入力" & vbTab & resultSpecialCondition.OutsideInput)
        End If

        '外部用
        If ((Me._forCalcCapacityRatio > 1) AndAlso ((insideWB) < Me._defaultInsideTemperature.CoolWB)) Then
            ' The provisional ratio comes from the recomputed outdoor input. It is forced to
            ' _wb19InputRatio when the uncapped capacity ratio in capacityRatioCentral would have
            ' reached the WB19 capacity cap. The smaller of the two is then kept. For example,
            ' 1.15 against 1.10 gives 1.10.
            Dim tempInputRatio As Decimal = resultSpecialCondition.OutsideInput / Me._resultBase1.OutsideInput

            'SPA-646798【SPO:ボトムアップ】準備（指定能力比と指定室内温度が100%以上の時のＩＰ制御生産値）Warning対応
            If ((capacityRatioCentral * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100D) >= Me._wb19CapacityRatio Then
                tempInputRatio = Me._wb19InputRatio
            End If

            'ＷＢ１９．０の入力比と計算入力比の比較
            If tempInputRatio <= Me._wb19InputRatio Then
                '計算値の方が小さい場合
                resultSpecialCondition.InputRatio = tempInputRatio
            Else
                'ＷＢ１９の方が小さい場合
                resultSpecialCondition.InputRatio = Me._wb19InputRatio
            End If

        Else
            '標準時
            If (Me._resultBase1.OutsideInput <> 0) Then
                ' In the standard case the ratio comes directly from the recomputed outdoor input.
                ' A zero base1 input leaves InputRatio unchanged.
                resultSpecialCondition.InputRatio = (resultSpecialCondition.OutsideInput / Me._resultBase1.OutsideInput)
            End If
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("入力比" & vbTab & resultSpecialCondition.InputRatio)
        End If

        'ＣＯＰ
        If Me._resultBase1.OutsideInput * resultSpecialCondition.InputRatio <> 0 Then
            ' COP divides capacity by the input rebuilt from the ratio, not by OutsideInput. A
            ' capped input ratio therefore changes COP. For example, 28 × 1.0 / (8 × 1.1)
            ' gives about 3.18.
            resultSpecialCondition.COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * resultSpecialCondition.CapacityRatio) / (Me._resultBase1.OutsideInput * resultSpecialCondition.InputRatio)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("ＣＯＰ" & vbTab & resultSpecialCondition.COP)
        End If

        If DEBUG_PRINT Then
            Console.WriteLine("**********" & "Final計算終了" & "**********" & vbCrLf & vbCrLf)
        End If

        ' Only the local alias is cleared. Every value written through it stays in _result.
        resultSpecialCondition = Nothing
    End Sub
#End Region
#End Region

End Class
