Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Fields"
#End Region

#Region "Properties"
#End Region

#Region "Methods"

#Region "外気温度テスト6"
    ''' <summary>
    ''' 外気温度テスト6
    ''' </summary>
    Private Sub CalculationOutsideTemperature6()
        ' Intermediate stage at the default outdoor wet-bulb, writing into _resultBase2. The
        ' final stage reads its outdoor enthalpy and, for the default mode branch, its saved
        ' enthalpy and specific volume.
        With _resultBase2
            '送風量[m3/h]
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            '外気温度エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            ' Reset before summing so a repeated call does not add onto the previous total.
            .OutsideVolumeWindQuantity = 0
            ' Scratch total that is reused by the ΣΔE step below, where it is reset to zero before
            ' it accumulates again.
            Dim wk_OutsideVolumeWindQuantity As Decimal
            ' Each outdoor unit's airflow is stored on its own result entry and added to the stage
            ' total, so a unit listed twice is counted twice.
            For Each wk_oresult As PACResultOutdoorUnit In .OutdoorUnitResults
                ' The per-unit airflow depends only on that unit's heating fan RPM, fan count and
                ' horsepower and on the calculation mode, so it does not vary with the outdoor
                ' temperature.
                wk_oresult.VolumeWindQuantity = Formula_CapacityWindQuantity(wk_oresult.OutdoorUnit.HeatFanRPM, wk_oresult.OutdoorUnit.HeatFanCount, wk_oresult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .OutsideVolumeWindQuantity += wk_oresult.VolumeWindQuantity
            Next
            '外気質量流量[kg/h]
            If .AirRatioCapacity <> 0 Then
                ' With a zero air ratio capacity the mass flow is left unchanged rather than
                ' divided.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            'ΔE
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            'ΣΔE
            wk_OutsideVolumeWindQuantity = 0
            ' This uses the same call and argument as AirRatioCapacity above, so the ΣΔE division
            ' below works from the same denominator as OutsideMassQuantity.
            Dim wk_OutsideTemperatureMassQuantity As Decimal = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            For Each wk_oresult As PACResultOutdoorUnit In .OutdoorUnitResults
                wk_OutsideVolumeWindQuantity += Formula_CapacityWindQuantity(wk_oresult.OutdoorUnit.HeatFanRPM, wk_oresult.OutdoorUnit.HeatFanCount, wk_oresult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Next
            ' After this division, the scratch total holds this stage's outdoor mass flow rather
            ' than a volume.
            If wk_OutsideTemperatureMassQuantity <> 0 Then
                wk_OutsideVolumeWindQuantity = wk_OutsideVolumeWindQuantity / wk_OutsideTemperatureMassQuantity
                ' SigmaDeltaE is ΔE scaled by the first test's mass flow over this stage's mass
                ' flow. Example: ΔE 10, first-test flow 1000 and this flow 800 give 10 × 1000 /
                ' 800 = 12.5.
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / wk_OutsideVolumeWindQuantity
            Else
                ' With a zero air ratio capacity, SigmaDeltaE keeps whatever value it already
                ' held.
                wk_OutsideVolumeWindQuantity = 0
            End If
            '低圧飽和エンタルピ
            .LowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - .SigmaDeltaE
            ' This copy is taken before the low-side enthalpy is rebuilt from the low pressure
            ' further down. The capacity comparison below uses this copy, and so does the final
            ' stage's default-mode correction.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            ' This temperature is provisional. It sets ΔTe and the low pressure, and it is then
            ' replaced by the value derived back from that pressure.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            '△Tc
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            '△Te
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            '△Tc/△Te
            If .DeltaTe <> 0 Then
                ' The ratio is kept so that the MiniVRF, Ren6N3way and NorF2way branch further
                ' down can rebuild ΔTe from a new ΔTc. If ΔTe is zero, the ratio keeps its
                ' previous value.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比
            If .LowPressure + 0.1D <> 0 Then
                ' This provisional ratio pairs the previous high pressure with the new low
                ' pressure, each offset by 0.1. Example: 2.4 and 0.4 give 2.5 / 0.5 = 5. It is
                ' recomputed once the new high pressure is known.
                .CompressionRatio = ((_preHighPressure + 0.1D) / (.LowPressure + 0.1D))
            End If
            '冷媒比容量
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            '低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            '低圧飽和エンタルピ
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            '暫定容量比
            Dim wk_CapacityRatioRatedHz As Decimal = 0
            ' Capacity is reduced only when the saved enthalpy is below the first test's.
            ' Otherwise the full _preCapacityRatioQi is used.
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                '外気温度テスト5の値が、ファーストテストの値より大きい(この場合は逆だが？)
                Dim wk_CapacityRatioTest As Decimal = 0
                ' The mode picks which helper produces the capacity-reduction factor from the
                ' saved enthalpy and the first test's specific volume.
                Select Case Me._parent.CalculationMode
                    Case PACCalculation.PACCalculationModeKeys.MiniVRF,
                         PACCalculation.PACCalculationModeKeys.Ren6N3way
                        ' MiniVRF and Ren6N3way pass the outdoor enthalpy here, as
                        ' NorF2way does. Both use the same function.
                        wk_CapacityRatioTest = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity)
                    ' The NorF2way case passes the same arguments as the MiniVRF case.
                    Case PACCalculation.PACCalculationModeKeys.NorF2way
                        wk_CapacityRatioTest = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity)
                    Case Else
                        ' The default modes pass only the two low-side enthalpies and the first
                        ' test's specific volume. Neither the outdoor enthalpy nor SigmaDeltaE is
                        ' passed.
                        wk_CapacityRatioTest = Capa_calc(.SaveLowPressureSaturationEnthalpy, _resultBase1.LowPressureSaturationEnthalpy, _resultBase1.RefrigerantRatioCapacity)
                End Select
                ' The test result is a factor applied to _preCapacityRatioQi, not a capacity
                ' ratio by itself.
                wk_CapacityRatioRatedHz = wk_CapacityRatioTest * _preCapacityRatioQi
            Else
                ' With no reduction, the provisional ratio equals the pre-stage ratio, and the cap
                ' below leaves it unchanged.
                wk_CapacityRatioRatedHz = _preCapacityRatioQi
            End If
            '定格相当容量比
            If wk_CapacityRatioRatedHz > _preCapacityRatioQi Then
                ' The rated-equivalent ratio never exceeds the pre-stage ratio. Example: a factor
                ' of 1.1 with a pre ratio of 0.9 gives 0.99, which is capped to 0.9.
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = wk_CapacityRatioRatedHz
            End If
            '定格相当最大容量比
            If (.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy) < _preCapacityRatioQi Then
                ' The maximum ratio is the rated ratio raised by the units' surplus, but no higher
                ' than the pre ratio. Example: 0.8 × 1.2 = 0.96, which becomes 0.9 if the pre
                ' ratio is 0.9.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                ' Only the rated-times-surplus value is capped here. The indoor/outdoor scaling on
                ' the next line is applied afterwards.
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            ' The scaling comes after the cap, so Max can exceed the pre ratio when
            ' _forCalcCapacityRatio is above 1. Example: 0.9 × 1.05 = 0.945.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio
            '高圧飽和温度
            If _preCapacityRatioQi <> 0 Then
                ' DeltaTc is scaled by Max / pre on top of indoor DB. Example: 20 × 0.8 + 20 =
                ' 36. When pre is zero, the previous temperature stays.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB
            End If
            '高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '△Tc
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            '△Te
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' For these three modes, ΔTe is re-derived from the new ΔTc only when Max exceeds
            ' Rated, keeping the ΔTc/ΔTe ratio from above. The low-side temperature, enthalpy and
            ' pressure are then rebuilt from ΔTe. Example: ΔTc 30 with ratio 3 gives ΔTe 10, and a
            ' wet-bulb of 6 then gives a low-side temperature of -4. Other modes keep the low
            ' pressure found earlier.
            If Me._parent.CalculationMode = PACCalculation.PACCalculationModeKeys.MiniVRF Or
             Me._parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Ren6N3way Or
             Me._parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                    If .DeltaTcDivideDeltaTe <> 0 Then
                        .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
                    End If
                End If
                ' This runs even when ΔTe was not re-derived. In that case it rebuilds the low
                ' side from the ΔTe just computed from the pressure-derived temperature.
                .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
                .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
                .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            End If
            '圧縮比
            If .LowPressure + 0.1D <> 0 Then
                ' This ratio now uses the high pressure derived from Max and feeds the first COP
                ' and compressor power.
                .CompressionRatio = ((.HighPressure + 0.1D) / (.LowPressure + 0.1D))
            End If
            '圧縮機の理論COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            '圧縮機動力
            If (.CompCOP + 1) <> 0 Then
                ' Compressor power is rated capacity times Max over COP plus 1. Example: 10 × 0.9
                ' / (4 + 1) = 1.8.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If
            '室外機ファンの動力
            .FanInput = 0
            ' Fan power depends on the same unit inputs as the airflow. It is summed into
            ' FanInput, which was reset to zero just above so a repeated call does not accumulate.
            For Each wk_oresult As PACResultOutdoorUnit In .OutdoorUnitResults
                wk_oresult.FanInput = Formula_FanInput(wk_oresult.OutdoorUnit.HeatFanRPM, wk_oresult.OutdoorUnit.HeatFanCount, wk_oresult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += wk_oresult.FanInput
            Next
            '室外機動力
            .OutsideInput = .CompInput + .FanInput
            '室外機動力比
            If _resultBase1.OutsideInput <> 0 Then
                ' The ratio is taken against the first test's total outdoor power. If that power
                ' is zero, InputRatio keeps its previous value.
                .InputRatio = (.OutsideInput / _resultBase1.OutsideInput)
            End If
            '室内外比較
            If .InputRatio > _parent.PiRatio Then
                ' When the power ratio exceeds the parent's PiRatio limit, the capacity ratio and
                ' compression ratio are handed to CAPA_R_calc. The call also receives this stage's
                ' temperature differences, the high-side temperature and low-side enthalpy, the
                ' previous compressor power and the rated capacity.
                CAPA_R_calc(_parent.InsideTemperature.HeatDB,
                            _defaultOutsideTemperature.HeatWB,
                            .DeltaTc,
                            .DeltaTe,
                            _resultBase1.DeltaTc,
                            .HighPressureSaturationTemperature,
                            .LowPressureSaturationEnthalpy,
                            _preCompInput,
                            _parent.WholeOutdoorUnits.HeatRatedCapacity,
                            .CapacityRatio,
                            .CompressionRatio,
                            Me._parent.CalculationMode)
            Else
                ' Within the limit, the capacity ratio is simply the maximum ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            ' The 2.1 floor is applied only after the power check. The first COP used the
            ' unfloored ratio, while the recomputation below uses the floored one.
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D
            '圧縮機の理論COP(再計算)
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            '圧縮機動力(再計算)
            If (.CompCOP + 1) <> 0 Then
                ' The recomputation uses CapacityRatio where the first pass used
                ' CapacityRatioMaxHz. The fan power from the first pass is reused unchanged.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            '室外機動力(再計算)
            .OutsideInput = .CompInput + .FanInput
            '室外機動力比(再計算)
            If _resultBase1.OutsideInput <> 0 Then
                ' This refreshed ratio replaces the one used for the PiRatio comparison and feeds
                ' the COP below.
                .InputRatio = (.OutsideInput / _resultBase1.OutsideInput)
            End If
            'COP
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' With a nonzero first-test power, the denominator equals OutsideInput. Example:
                ' 10 × 1.05 × 0.9 = 9.45, and over an outdoor power of 2.5 this gives a COP of
                ' 3.78.
                .COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _forCalcCapacityRatio * .CapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub
#End Region

#Region "計算(外気温度テストの最終）"
    ''' <summary>
    ''' 計算(外気温度テストの最終）
    ''' </summary>
    Private Sub CalculationFinal()
        ' Final stage at the actual outdoor wet-bulb, writing into _result. It follows stage 6
        ' with the differences noted below.
        With _result
            '送風量[m3/h]
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            '外気温度エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            ' Reset before summing, as in stage 6, so a repeated call does not accumulate.
            .OutsideVolumeWindQuantity = 0
            Dim wk_OutsideVolumeWindQuantity As Decimal
            For Each wk_oresult As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Per-unit airflow is stored on this stage's own result entries, which are
                ' separate from stage 6's.
                wk_oresult.VolumeWindQuantity = Formula_CapacityWindQuantity(wk_oresult.OutdoorUnit.HeatFanRPM, wk_oresult.OutdoorUnit.HeatFanCount, wk_oresult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .OutsideVolumeWindQuantity += wk_oresult.VolumeWindQuantity
            Next
            '外気質量流量[kg/h]
            If .AirRatioCapacity <> 0 Then
                ' With a zero air ratio capacity, the mass flow keeps its previous value.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            'ΔE
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            'ΣΔE
            wk_OutsideVolumeWindQuantity = 0
            ' Same air-rate call as AirRatioCapacity above, at the actual outdoor wet-bulb.
            Dim wk_OutsideTemperatureMassQuantity As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each wk_oresult As PACResultOutdoorUnit In .OutdoorUnitResults
                wk_OutsideVolumeWindQuantity += Formula_CapacityWindQuantity(wk_oresult.OutdoorUnit.HeatFanRPM, wk_oresult.OutdoorUnit.HeatFanCount, wk_oresult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Next
            If wk_OutsideTemperatureMassQuantity <> 0 Then
                wk_OutsideVolumeWindQuantity = wk_OutsideVolumeWindQuantity / wk_OutsideTemperatureMassQuantity
                ' Example: ΔE 8 with a first-test flow of 1000 and this flow of 1250 gives 8 ×
                ' 1000 / 1250 = 6.4.
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / wk_OutsideVolumeWindQuantity
            Else
                wk_OutsideVolumeWindQuantity = 0
            End If
            '低圧飽和エンタルピ
            Dim wk_SaveLowPressureSaturationEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            ' With a zero enthalpy, both LowPressureSaturationEnthalpy and its saved copy keep
            ' their previous values.
            If wk_SaveLowPressureSaturationEnthalpy <> 0 Then
                ' The starting enthalpy is taken at the actual wet-bulb. Stage 6 instead started
                ' from the first test's outdoor enthalpy.
                .LowPressureSaturationEnthalpy = wk_SaveLowPressureSaturationEnthalpy - .SigmaDeltaE
                ' This saved copy survives the pressure round trip below. It feeds LPcalc,
                ' LPcalc_miniVRF and the capacity-factor comparison.
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            ' If the guard above was skipped, this converts whatever enthalpy the result already
            ' held.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            '△Tc
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            '△Te
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            '△Tc/△Te
            If .DeltaTe <> 0 Then
                ' As in stage 6, the ratio is kept for the three-mode ΔTe rebuild further down.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比
            If .LowPressure + 0.1D <> 0 Then
                ' This is a provisional ratio built from the previous high pressure. It is
                ' overwritten once the new high pressure is known.
                .CompressionRatio = ((_preHighPressure + 0.1D) / (.LowPressure + 0.1D))
            End If
            '冷媒比容量
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            '低圧(再計算)
            Dim wk_LowPressureSaturationEnthalpyTest As Decimal = 0
            ' The specific volume stays 0 until one of the two derivation blocks sets it. NorF2way
            ' sets it before the low-pressure correction, and the other modes set it after.
            Dim wk_TmpTi As Decimal = 0
            ' NorF2way needs this specific volume first, because its low-pressure correction below
            ' passes wk_TmpTi instead of the first test's value.
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                '低圧時蒸発器 飽和温度
                Dim wk_LowPressureSaturationTemperature As Decimal = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
                '低圧飽和エンタルピ
                Dim wk_LowPressureSaturationEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(wk_LowPressureSaturationTemperature)
                ' Example: first-test enthalpy 30, rated low-side enthalpy 20, ratio 1.05
                ' gives ΔH 10.5 and a corrected enthalpy of 19.5.
                Dim wk_tmpDH As Decimal = (_resultBase1.OutsideTemperatureEnthalpy - wk_LowPressureSaturationEnthalpy) * _forCalcCapacityRatio
                '修正エンタルピ
                Dim wk_hi As Decimal = _resultBase1.OutsideTemperatureEnthalpy - wk_tmpDH
                '低圧飽和温度
                Dim wk_LS As Decimal = Formula_LowPressureSaturationTemperatureFromEnthalpy(wk_hi)
                '低圧飽和エンタルピ
                Dim wk_LowPressureSaturationEnthalpy2 As Decimal = Formula_LowPressureSaturationEnthalpy(wk_LS)
                ' Multiplying by 1 leaves the difference unchanged. The test enthalpy on the next
                ' step therefore works out to wk_LowPressureSaturationEnthalpy2.
                Dim wk_DeltaH As Decimal = (_resultBase1.OutsideTemperatureEnthalpy - wk_LowPressureSaturationEnthalpy2) * 1
                '修正エンタルピ
                wk_LowPressureSaturationEnthalpyTest = _resultBase1.OutsideTemperatureEnthalpy - wk_DeltaH
                ' The test enthalpy is turned into a temperature, then a pressure, and finally the
                ' specific volume at that pressure.
                Dim wk_UL As Decimal = Formula_LowPressureSaturationTemperatureFromEnthalpy(wk_LowPressureSaturationEnthalpyTest)
                '低圧時蒸発器 圧力
                Dim wk_pLp As Decimal = Formula_LowPressure(wk_UL)
                '冷媒比容量
                wk_TmpTi = Formula_RefrigerantRatioCapacity(wk_pLp)
            End If
            '補正MAX
            If _parent.OutsideTemperature.HeatWB < 6D Then
                ' The low pressure is corrected only when the actual wet-bulb is below 6. At 6 or
                ' above, it keeps the value derived from the enthalpy.
                Select Case Me._parent.CalculationMode
                    Case PACCalculation.PACCalculationModeKeys.MiniVRF,
                         PACCalculation.PACCalculationModeKeys.Ren6N3way
                        ' MiniVRF and Ren6N3way correct using the first test's specific volume.
                        .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity)
                    Case PACCalculation.PACCalculationModeKeys.NorF2way
                        ' NorF2way corrects using the specific volume derived above from the rated
                        ' low pressure.
                        .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, wk_TmpTi)
                    Case Else
                        ' The default modes correct against stage 6's saved enthalpy and
                        ' specific volume, so stage 6 must have run first.
                        .LowPressure = LPcalc(.SaveLowPressureSaturationEnthalpy, _resultBase2.SaveLowPressureSaturationEnthalpy, _resultBase2.RefrigerantRatioCapacity)
                End Select
            End If
            '低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            '低圧飽和エンタルピ
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            '--ここから------容量比-----
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
            Else
                '低圧時蒸発器 飽和温度
                Dim wk_LowPressureSaturationTemperature As Decimal = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
                '低圧飽和エンタルピ
                Dim wk_LowPressureSaturationEnthalpy As Decimal = Formula_LowPressureSaturationEnthalpy(wk_LowPressureSaturationTemperature)
                ' Same derivation as the NorF2way block, done after the correction for the
                ' other modes.
                Dim wk_tmpDH As Decimal = (_resultBase1.OutsideTemperatureEnthalpy - wk_LowPressureSaturationEnthalpy) * _forCalcCapacityRatio
                '修正エンタルピ
                Dim wk_hi As Decimal = _resultBase1.OutsideTemperatureEnthalpy - wk_tmpDH
                '低圧飽和温度
                Dim wk_LS As Decimal = Formula_LowPressureSaturationTemperatureFromEnthalpy(wk_hi)
                '低圧飽和エンタルピ
                Dim wk_LowPressureSaturationEnthalpy2 As Decimal = Formula_LowPressureSaturationEnthalpy(wk_LS)
                ' As in the NorF2way block, multiplying by 1 leaves the test enthalpy equal to the
                ' round-tripped enthalpy wk_LowPressureSaturationEnthalpy2.
                Dim wk_DeltaH2 As Decimal = (_resultBase1.OutsideTemperatureEnthalpy - wk_LowPressureSaturationEnthalpy2) * 1
                '修正エンタルピ
                wk_LowPressureSaturationEnthalpyTest = _resultBase1.OutsideTemperatureEnthalpy - wk_DeltaH2
                ' This round trip produces wk_TmpTi, which every mode other than NorF2way passes
                ' to its capacity helper below.
                Dim wk_UL2 As Decimal = Formula_LowPressureSaturationTemperatureFromEnthalpy(wk_LowPressureSaturationEnthalpyTest)
                '低圧時蒸発器 圧力
                Dim wk_pLp2 As Decimal = Formula_LowPressure(wk_UL2)
                '冷媒比容量
                wk_TmpTi = Formula_RefrigerantRatioCapacity(wk_pLp2)
            End If
            ' This starts at 0 and first holds the raw factor from the helper. It is then
            ' multiplied by the pre ratio, so it ends as a capacity ratio.
            Dim wk_CapacityRatioTest As Decimal = 0
            ' This compares against the derived test enthalpy, whereas stage 6 compared
            ' against the first test's enthalpy.
            If .SaveLowPressureSaturationEnthalpy < wk_LowPressureSaturationEnthalpyTest Then
                '外気温度テスト5の値が、ファーストテストの値より大きい(この場合は逆だが？)
                Select Case Me._parent.CalculationMode
                    ' All three modes pass the derived specific volume wk_TmpTi instead of the
                    ' first test's value.
                    Case PACCalculation.PACCalculationModeKeys.MiniVRF,
                         PACCalculation.PACCalculationModeKeys.Ren6N3way,
                         PACCalculation.PACCalculationModeKeys.NorF2way
                        ' Here all three modes pass the enthalpy at the outdoor wet-bulb.
                        wk_CapacityRatioTest = Capa_calc_miniVRF(wk_SaveLowPressureSaturationEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, wk_TmpTi)
                    Case Else
                        ' The default modes compare the saved enthalpy against the derived test
                        ' enthalpy, using the derived specific volume.
                        wk_CapacityRatioTest = Capa_calc(.SaveLowPressureSaturationEnthalpy, wk_LowPressureSaturationEnthalpyTest, wk_TmpTi)
                End Select

                ' As in stage 6, the helper's factor scales the pre-stage ratio.
                wk_CapacityRatioTest = wk_CapacityRatioTest * _preCapacityRatioQi
            Else
                ' With no reduction, the ratio is the full pre-stage ratio.
                wk_CapacityRatioTest = _preCapacityRatioQi
            End If
            '--ここまで------容量比-----
            '定格相当容量
            '--ここから------定格相当容量比-----
            If wk_CapacityRatioTest > _preCapacityRatioQi Then
                ' Cap so the rated-equivalent ratio never exceeds the pre ratio.
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                ' The rated-equivalent ratio is kept when it is at or below the pre ratio.
                .CapacityRatioRatedHz = wk_CapacityRatioTest
            End If
            '--ここまで------定格相当容量比-----
            '定格相当最大能力比(Hz)
            _toRatedCapacitySurplusEnergy = 0
            ' The field is reset to zero first, so a zero capacity ratio leaves no surplus from an
            ' earlier call.
            If _forCalcCapacityRatio <> 0 Then
                ' The surplus is divided by the capacity ratio. Example: 1.2 / 1.05 ≈ 1.143.
                ' With a zero ratio the surplus stays 0, so Max becomes 0 whenever pre is
                ' positive.
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                    ' For NorF2way only, the divided surplus is further adjusted by
                    ' Flowchart_ToRatedCapacitySurplusEnergy before it is used.
                    _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
                End If
            End If
            ' Same cap-then-scale order as stage 6, but using the adjusted surplus.
            If (.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy) < _preCapacityRatioQi Then
                ' Example: a rated ratio of 0.8 with a surplus of 1.143 gives about 0.914. This is
                ' kept only if it is below the pre ratio.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                ' Otherwise the cap applies and Max is the pre ratio before scaling.
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            ' The scaling is applied after the cap, as in stage 6.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio
            '高圧飽和温度
            If _preCapacityRatioQi <> 0 Then
                ' Example: ΔTc 25, Max 0.72 and pre 0.9 give 25 × 0.8 + 20 = 40 with an indoor
                ' dry-bulb of 20. If pre is zero, the previous temperature stays.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB
            End If
            '高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '△Tc
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            '△Te
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' Same three-mode rebuild of the low side as in stage 6, here using the actual outdoor
            ' wet-bulb.
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.MiniVRF Or
             _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Ren6N3way Or
             _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                    If .DeltaTcDivideDeltaTe <> 0 Then
                        .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
                    End If
                End If
                ' This runs even when ΔTe was not re-derived, overwriting the corrected low
                ' pressure found above.
                .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe
                .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
                .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            End If
            '圧縮比
            If .LowPressure + 0.1D <> 0 Then
                ' This recomputes the ratio from the new high pressure and the final low pressure.
                .CompressionRatio = ((.HighPressure + 0.1D) / (.LowPressure + 0.1D))
            End If
            '圧縮機の理論COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機動力
            If (.CompCOP + 1) <> 0 Then
                ' The first power estimate uses the maximum ratio.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If
            '室外機ファンの動力
            .FanInput = 0
            ' Fan power is summed per unit into this stage's own result entries.
            For Each wk_oresult As PACResultOutdoorUnit In .OutdoorUnitResults
                wk_oresult.FanInput = Formula_FanInput(wk_oresult.OutdoorUnit.HeatFanRPM, wk_oresult.OutdoorUnit.HeatFanCount, wk_oresult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += wk_oresult.FanInput
            Next
            '室外機動力
            .OutsideInput = .CompInput + .FanInput
            '室外機動力比
            If _resultBase1.OutsideInput <> 0 Then
                ' If the first test's power is zero, InputRatio keeps its previous value.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '室内外比較
            If .InputRatio > _parent.PiRatio Then
                ' Same hand-off to CAPA_R_calc as stage 6, but at the actual outdoor wet-bulb.
                CAPA_R_calc(_parent.InsideTemperature.HeatDB,
                            _parent.OutsideTemperature.HeatWB,
                            .DeltaTc,
                            .DeltaTe,
                            _resultBase1.DeltaTc,
                            .HighPressureSaturationTemperature,
                            .LowPressureSaturationEnthalpy,
                            _preCompInput,
                            _parent.WholeOutdoorUnits.HeatRatedCapacity,
                            .CapacityRatio,
                            .CompressionRatio,
                            Me._parent.CalculationMode)
            Else
                ' Within the PiRatio limit, the capacity ratio equals Max.
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            ' The floor is applied after the power check, as in stage 6.
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D
            '圧縮機の理論COP(再計算)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機動力(再計算)
            If (.CompCOP + 1) <> 0 Then
                ' The recomputation uses CapacityRatio in place of Max and reuses the fan power.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            '室外機動力(再計算)
            .OutsideInput = .CompInput + .FanInput
            '室外機動力比(再計算)
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            'COP
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' Unlike stage 6, this COP omits _forCalcCapacityRatio. Example: 10 × 0.9 over 2.5
                ' gives 3.6.
                .COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

#End Region

#Region "Oce7b-2way-100%計算"
    ''' <summary>
    ''' Every shown path returns True. It sets _inputRatio, _capacityRatio and _COP from the
    ''' last stage that ran.
    ''' </summary>
    Private Function Calculation_Oce7b2way() As Boolean
        ' Only Oce7b2way and Eu7b3way adjust the wet-bulb. Other modes keep the parent's value.
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Oce7b2way Then
            ' This overwrites the parent's outdoor wet-bulb in place, so every later
            ' comparison and stage uses the adjusted value.
            _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB(_parent.OutsideTemperature.HeatWB)
        ElseIf _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Eu7b3way Then
            ' Eu7b3way uses its own adjustment, and it overwrites the parent's wet-bulb in the
            ' same way.
            _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Eu7b3way(_parent.OutsideTemperature.HeatWB)
        End If

        ' The raw indoor/outdoor ratio is read as a percentage before it is clamped and compressed
        ' below.
        Me._forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        ' Clamp to 130, then compress above 100 as 0.25x + 75, then convert to a fraction.
        ' Example: 120 gives 105, which gives 1.05. 130 gives 107.5, which gives 1.075. 100
        ' stays 1.0.
        If _forCalcCapacityRatio > 130D Then _forCalcCapacityRatio = 130D
        If _forCalcCapacityRatio > 100D Then
            ' 0.25 is a Double, so the expression is evaluated in Double and converted back to
            ' Decimal with CDec.
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If
        ' Dividing by 100 turns the percentage into a fraction. Example: 90 gives 0.9.
        _forCalcCapacityRatio = _forCalcCapacityRatio / 100D

        ' Each result set gets its own per-unit object sharing the same OutdoorUnit, so
        ' per-unit VolumeWindQuantity and FanInput in one stage do not overwrite another's.
        ' The lists must be filled before the stages loop over them.
        For Each oUnit As PACOutdoorUnit In _parent.OutdoorUnits
            ' This entry belongs to the first-test results.
            Dim wk_result As New PACResultOutdoorUnit
            wk_result.OutdoorUnit = oUnit
            _resultBase1.OutdoorUnitResults.Add(wk_result)
            '機種
            wk_result = New PACResultOutdoorUnit
            wk_result.OutdoorUnit = oUnit
            ' A separate entry for the same unit goes to the default-temperature stage's results.
            _resultBase2.OutdoorUnitResults.Add(wk_result)
            '結果
            wk_result = New PACResultOutdoorUnit
            wk_result.OutdoorUnit = oUnit
            ' A third entry for the same unit goes to the final stage's results.
            _result.OutdoorUnitResults.Add(wk_result)
        Next
        '機種
        CalculationST_Oce7b2way()
        ' This tests the raw, unclamped ratio against 100, and the wet-bulb as already
        ' adjusted above.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D And
           _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And
           _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

            ' At rated ratio and temperatures, the ratios are exactly 1 and COP is the first
            ' test's.
            _inputRatio = 1
            ' The capacity ratio is fixed at exactly 1 on this rated path.
            _capacityRatio = 1
            ' The rated path takes its COP straight from the first test.
            _COP = _resultBase1.COP
            ' No further stage runs on this path.
            Return True
        Else
            ' The preparation for stage 2 runs before the stage-6 variant, which reads what that
            ' preparation leaves in the shared fields.
            CalculationPreparation_Oce7b2way_Base2()
            CalculationOutsideTemperature6_Oce7b2way()
            ' When only the capacity ratio differs from rated, the default-temperature stage
            ' is the answer and the final stage is skipped.
            If (_parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB) AndAlso
               (_parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then
                ' The default-temperature stage's results become the answer when only the capacity
                ' ratio is off-rated.
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio
                _COP = _resultBase2.COP
                ' On this path the final-stage preparation and the final stage are never run.
                Return True
            Else
                '計算(外気温度テストの準備2)
                CalculationPreparation_Oce7b2way_Final()
                '計算(外気温度テストの最終）
                CalculationFinal_Oce7b2way()
                ' These values come from _result, which only the final stage fills.
                _inputRatio = _result.InputRatio
                _capacityRatio = _result.CapacityRatio
                _COP = _result.COP
                ' The result is True here as well, so every path through the function returns
                ' True.
                Return True
            End If
        End If
    End Function

#End Region

#End Region

End Class
