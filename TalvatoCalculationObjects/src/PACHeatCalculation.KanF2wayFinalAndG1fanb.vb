' Computes heating performance for a set of outdoor units under given indoor and outdoor
' temperatures and an indoor-to-outdoor capacity ratio. Calculation_G1fanb rescales that ratio and
' gives every outdoor unit its own entry in each of three result sets (_resultBase1, _resultBase2,
' _result). It then runs the ST step, then the base-2 preparation and per-temperature steps, then
' the final preparation and final steps. It stops early with base-1 or base-2 values when
' conditions match the defaults. CalculationFinal_KanF2way fills _result from the _pre* fields,
' _resultBase1, _resultBase2 and _forCalcCapacityRatio, so those must already be set. It derives
' airflow, low and high pressure, capacity ratios, compressor and fan input, then applies
' cold-region corrections to capacity, input and COP.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region " フィールド "

    '##ST・G1fanb用

#End Region


#Region "メソッド"

#Region " ST"

#End Region

#Region " G1fanb"

    ''' <summary>最終計算開始</summary>
    ''' <remarks></remarks>
    Private Sub CalculationFinal_KanF2way()

        '■デバッグ用==============================================================================
        Dim DebugMode As Boolean = False
        ' Console traces here and below run only when DebugMode is True and do not change any
        ' result.
        If DebugMode = True Then

            Console.WriteLine("能力比Qi" & vbTab & _preCapacityRatioQi)

            Console.WriteLine("準備：能力" & vbTab & _preCapacity)

            Console.WriteLine("準備：高圧圧力" & vbTab & _preHighPressure)
            Console.WriteLine("準備：高圧飽和温度" & vbTab & _preHighPressureSaturationTemperature)
            Console.WriteLine("準備：低圧圧力(Base2のまま)" & vbTab & _preLowPressure)
            Console.WriteLine("準備：低圧飽和温度(Base2のまま)" & vbTab & _preLowPressureSaturationTemperature)
            Console.WriteLine("準備：低圧飽和エンタルピ(Base2のまま)" & vbTab & _preLowPressureSaturationEnthalpy & vbCrLf)

            Console.WriteLine("準備：室外入力" & vbTab & _preOutsideInput)
            Console.WriteLine("準備：コンプ入力" & vbTab & _preCompInput)
            Console.WriteLine("準備：ΔE(エバ)" & vbTab & _preDeltaE)

            Console.WriteLine(vbCrLf & vbCrLf & "**********Final計算**********" & vbCrLf)

        End If
        '■デバッグ用==============================================================================


        _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
        ' The surplus factor is the whole-unit value divided by the scaled capacity ratio and
        ' floored at 1, so the max-Hz ratio below never falls under the rated-Hz ratio; e.g.
        ' 1.2/1.05≈1.143 is kept, while 1.0/1.05≈0.952 becomes 1.
        If _toRatedCapacitySurplusEnergy < 1 Then
            _toRatedCapacitySurplusEnergy = 1
        End If

        With _result

            Dim wInsideHeatDB As Decimal = _parent.InsideTemperature.HeatDB
            ' The flowchart-adjusted wet bulb drives air properties and ΔTe, while the raw HeatWB
            ' read later selects the cold-region bands.
            Dim wFlowchartHeatWB As Decimal = Flowchart_HeatWB(_parent.OutsideTemperature.HeatWB)

            '空気比容積
            .AirRatioCapacity = _
            Formula_AirRateCapacity( _
            wFlowchartHeatWB)

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("空気比容積" & vbTab & .AirRatioCapacity)

            '外気温エンタルピ
            .OutsideTemperatureEnthalpy = _
            Formula_OutsideTemperatureEnthalpy( _
            wFlowchartHeatWB)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("外気温エンタルピ" _
                                                       & vbTab & .OutsideTemperatureEnthalpy _
                                                       & vbCrLf)

            '室外風量(m3/min)
            .OutsideVolumeWindQuantity = 0
            ' The total airflow is reset just above and rebuilt as the sum of each unit's airflow,
            ' which is also stored on that unit's result.
            For Each itemOU As PACResultOutdoorUnit In .OutdoorUnitResults
                ' When the scaled ratio exceeds 1, airflow is a linear fit in fan RPM times fan
                ' count, e.g. RPM 800 with 2 fans gives (206.38−3.77)×2≈405.2; a zero RPM gives 0
                ' rather than the negative constant.
                If (_forCalcCapacityRatio > 1) Then
                    If (itemOU.OutdoorUnit.HeatFanRPM <> 0) Then
                        itemOU.VolumeWindQuantity = _
                        (0.2579787234042553 * itemOU.OutdoorUnit.HeatFanRPM - 3.769345238095238) _
                        * itemOU.OutdoorUnit.HeatFanCount
                    Else
                        itemOU.VolumeWindQuantity = 0
                    End If
                Else
                    itemOU.VolumeWindQuantity = _
                    Formula_CapacityWindQuantity( _
                    itemOU.OutdoorUnit.HeatFanRPM, _
                    itemOU.OutdoorUnit.HeatFanCount, _
                    itemOU.OutdoorUnit.HorsePower, _
                    _parent.CalculationMode)

                End If

                .OutsideVolumeWindQuantity += itemOU.VolumeWindQuantity

            Next

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("室外風量(m3/min)" & vbTab & .OutsideVolumeWindQuantity)


            '室外風量(kg/min)
            If .AirRatioCapacity <> 0 Then
                ' Mass flow is volume flow divided by air specific volume; when the specific
                ' volume is zero the previous mass value is kept.
                .OutsideMassQuantity = _
                .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("室外風量(kg/min)" & vbTab & .OutsideMassQuantity)


            'ΔE(エバ)
            .DeltaE_Revision = _
            (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) _
            * _preCapacityRatioQi
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΔE(エバ)" & vbTab & .DeltaE_Revision)


            'ΣΔE
            If (.OutsideMassQuantity <> 0) Then
                ' ΣΔE scales this step's evaporator enthalpy drop by base-2 mass flow over this
                ' mass flow, so more air lowers it; e.g. ΔE 10, base-2 mass 100, this mass 125
                ' gives 8.
                .SigmaDeltaE = _
                .DeltaE_Revision * _resultBase2.OutsideMassQuantity / .OutsideMassQuantity
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΣΔE" & vbTab & .SigmaDeltaE)


            '低圧飽和E
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            ' Keeps the airflow-derived enthalpy before later steps overwrite it; LPcalc_miniVRF,
            ' the base-2 comparison and Capa_calc_miniVRF all read this saved value.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)


            '低圧飽和温度
            .LowPressureSaturationTemperature = _
            Formula_LowPressureSaturationTemperatureFromEnthalpy( _
            .LowPressureSaturationEnthalpy)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)


            'ΔTc(コンデ)
            .DeltaTc = _preHighPressureSaturationTemperature - wInsideHeatDB
            ' FirstDeltaTc holds the condenser difference from the prepared high-pressure
            ' temperature, before DeltaTc is recomputed from the new high pressure.
            .FirstDeltaTc = .DeltaTc
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΔTc(コンデ)" & vbTab & .DeltaTc)


            'ΔTe(エバ)
            .DeltaTe = _
            wFlowchartHeatWB - .LowPressureSaturationTemperature
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΔTe(エバ)" & vbTab & .DeltaTe)


            'dTc/dTe
            If (.DeltaTe <> 0) Then
                ' This ratio comes from the uncorrected ΔTe and is held fixed later to rebuild
                ' ΔTe; when ΔTe is zero the previous ratio stays.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe)


            '低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧" & vbTab & .LowPressure)


            '圧縮比
            '　２０．６－（－０．１ｋｇ／cm2G）
            If (.LowPressure + 0.1D) <> 0 Then
                ' This first ratio uses the prepared high pressure and is replaced once the high
                ' pressure is recomputed.
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)


            '冷媒比容積
            .RefrigerantRatioCapacity = _
            Formula_RefrigerantRatioCapacity(.LowPressure)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("冷媒比容積" & vbTab _
                                                        & .RefrigerantRatioCapacity _
                                                        & vbCrLf)


            '低圧圧力補正
            If (wFlowchartHeatWB < _defaultOutsideTemperature.HeatWB) Then
                ' Below the default outside wet bulb, the low pressure is recomputed from the
                ' enthalpies and the base-2 refrigerant specific volume. The saturation
                ' temperature and enthalpy below are then re-derived from that pressure.
                .LowPressure = _
                LPcalc_miniVRF( _
                .OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, _
                .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧圧力(補正)" & vbTab & .LowPressure)


            '低圧飽和温度
            .LowPressureSaturationTemperature = _
            Formula_LowPressureSaturationTemperature( _
            .LowPressure)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)


            '低圧飽和E
            .LowPressureSaturationEnthalpy = _
            Formula_LowPressureSaturationEnthalpy( _
            .LowPressureSaturationTemperature)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)


            '基本となる能力比
            Dim wBeforeCapacityRatioRatedHz As Decimal = 0.0
            ' Only when this saved enthalpy is below base-2's is the rated-Hz ratio recomputed
            ' through Capa_calc_miniVRF and scaled by Qi; otherwise Qi itself is used.
            If (.SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy) Then

                wBeforeCapacityRatioRatedHz = _
                Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, _
                                  .SaveLowPressureSaturationEnthalpy, _
                                  .SigmaDeltaE, _
                                  _resultBase2.RefrigerantRatioCapacity) _
                * _preCapacityRatioQi

            Else

                wBeforeCapacityRatioRatedHz = _preCapacityRatioQi

            End If

            ' Caps the rated-Hz ratio at Qi; e.g. Qi 0.95 with a computed 1.02 gives 0.95.
            If (wBeforeCapacityRatioRatedHz > _preCapacityRatioQi) Then

                .CapacityRatioRatedHz = _preCapacityRatioQi

            Else

                .CapacityRatioRatedHz = wBeforeCapacityRatioRatedHz

            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力比(定格Hz)" & vbTab & .CapacityRatioRatedHz)


            '能力比(最大Hz)
            If (.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi) Then

                ' The max-Hz ratio is rated-Hz times the surplus factor, capped at Qi, then
                ' multiplied by the scaled capacity ratio; e.g. 0.8×1.143≈0.914 stays under Qi
                ' 0.95, then ×1.05≈0.960.
                .CapacityRatioMaxHz = _
                .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy

            Else

                .CapacityRatioMaxHz = _preCapacityRatioQi

            End If

            '20130320 最大Hz能力比を定格Hz能力比の1.3倍にしてしまうから。
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz)


            '高圧飽和温度
            If (_preCapacityRatioQi <> 0) Then
                ' The condenser difference is scaled by max-Hz over Qi and added to indoor DB;
                ' e.g. ΔTc 25, 0.96/0.95, indoor 20 gives ≈45.26. When Qi is zero the previous
                ' temperature stays.
                .HighPressureSaturationTemperature = _
                (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + wInsideHeatDB
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)


            '高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("高圧" & vbTab & .HighPressure)


            'ΔTc(コンデ)
            .DeltaTc = .HighPressureSaturationTemperature - wInsideHeatDB
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΔTc(コンデ)" & vbTab & .DeltaTc)


            'ΔTe(エバ)
            .DeltaTe = wFlowchartHeatWB - .LowPressureSaturationTemperature
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΔTe(エバ)" & vbTab & .DeltaTe & vbCrLf)


            'dTc/dTe一定
            If (.CapacityRatioMaxHz > .CapacityRatioRatedHz) Then

                ' When max-Hz exceeds rated-Hz, ΔTe is rebuilt from the new ΔTc and the stored
                ' ratio, so both differences grow together; e.g. ΔTc 26 with ratio 2 gives ΔTe 13.
                ' The low-pressure temperature then becomes wet bulb minus ΔTe.
                If (.DeltaTcDivideDeltaTe <> 0) Then
                    '②ΔTe(エバ)
                    .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
                End If

            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ΔTe(エバ)(補正)" & vbTab & .DeltaTe)


            '低圧飽和温度(補正)
            .LowPressureSaturationTemperature = _
            wFlowchartHeatWB - .DeltaTe
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)


            '低圧飽和E(補正)
            .LowPressureSaturationEnthalpy = _
            Formula_LowPressureSaturationEnthalpy( _
            .LowPressureSaturationTemperature)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)


            '低圧(補正)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("低圧(補正)" & vbTab & .LowPressure & vbCrLf)


            '圧縮比
            '　２０．６－（－０．１ｋｇ／cm2G）
            If (.LowPressure + 0.1D) <> 0 Then
                ' Recomputed with both the new high pressure and the corrected low pressure, using
                ' the same 0.1 offset.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)


            'コンプCOP
            .CompCOP = _
            Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("コンプCOP" & vbTab & .CompCOP)


            'コンプ入力
            If (.CompCOP + 1 <> 0) Then
                ' Compressor input is rated capacity times the max-Hz ratio over COP+1; e.g. 20 ×
                ' 0.96 / (3+1) = 4.8.
                .CompInput = _
                (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1)
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("コンプ入力" & vbTab & .CompInput)


            'ファン入力
            .FanInput = 0
            ' Fan input is reset just above and summed per unit; it is computed once and reused
            ' when the outside input is corrected.
            For Each itemOU As PACResultOutdoorUnit In .OutdoorUnitResults
                itemOU.FanInput = _
                Formula_FanInput( _
                itemOU.OutdoorUnit.HeatFanRPM, _
                itemOU.OutdoorUnit.HeatFanCount, _
                itemOU.OutdoorUnit.HorsePower, _
                _parent.CalculationMode)

                .FanInput += itemOU.FanInput

            Next
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ファン入力" & vbTab & .FanInput)


            '室外入力
            .OutsideInput = .CompInput + .FanInput
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("室外入力" & vbTab & .OutsideInput)


            '入力比
            If (_resultBase1.OutsideInput <> 0) Then
                ' The input ratio is relative to the base-1 (ST) outside input; a zero base keeps
                ' the previous ratio.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("入力比" & vbTab & .InputRatio)

            'MAX入力 20130102
            If (.InputRatio > _parent.PiRatioH) Then

                ' Above the parent's PiRatioH limit, CapacityRatio is not assigned here. It is
                ' passed with the compression ratio, temperatures, differences, prepared
                ' compressor input and rated capacity to CAPA_R_calc. Otherwise the capacity ratio
                ' is the max-Hz ratio.
                CAPA_R_calc( _
                        wInsideHeatDB, _
                        wFlowchartHeatWB, _
                        .DeltaTc, _
                        .DeltaTe, _
                        _resultBase2.FirstDeltaTc, _
                        .HighPressureSaturationTemperature, _
                        .LowPressureSaturationEnthalpy, _
                        _preCompInput, _
                        _parent.WholeOutdoorUnits.HeatRatedCapacity, _
                        .CapacityRatio, _
                        .CompressionRatio, _
                        _parent.CalculationMode)

            Else

                '能力比(補正)  d
                .CapacityRatio = .CapacityRatioMaxHz

            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力比(補正)" & vbTab & .CapacityRatio)

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)

            ' The compression ratio is floored at 2.1 before COP, compressor input and input ratio
            ' are recomputed from it.
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D '20120622

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("圧縮比(補正)" & vbTab & .CompressionRatio)

            'コンプCOP
            .CompCOP = _
            Formula_CompCOP( _
            .CompressionRatio, _
            _parent.CalculationMode)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("コンプCOP" & vbTab & .CompCOP)


            'コンプ入力(補正)
            If (.CompCOP + 1 <> 0) Then
                ' Compressor input is recomputed from the corrected capacity ratio, and the
                ' earlier fan total is added back below.
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1)
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("コンプ入力" & vbTab & .CompInput)


            '室外入力(補正)
            .OutsideInput = .CompInput + .FanInput
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("室外入力" & vbTab & .OutsideInput)


            '入力比(補正)
            If (_resultBase1.OutsideInput <> 0) Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("入力比" & vbTab & .InputRatio & vbCrLf)


            '能力
            Dim wCapacity1 As Decimal
            ' Uncorrected capacity, later subtracted from the cold-region capacity to form the
            ' difference used in the defrost input.
            wCapacity1 = .CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力(補正)" & vbTab & wCapacity1)


            '■寒冷地対応
            '能力比補正(寒冷地)
            Dim wOutsideTemperatureHeatWB As Decimal = _parent.OutsideTemperature.HeatWB

            ' Select Case takes the first matching band of the raw wet bulb. At or above default
            ' the ratio is unchanged; from 3 up to default, from −8 to 3, and from −15 to −8 use
            ' the Qi-based formulas; from −18 to −15 uses a linear factor; below −18 it is
            ' unchanged.
            Select Case wOutsideTemperatureHeatWB

                Case Is >= _defaultOutsideTemperature.HeatWB

                    .CapacityRatio_Correct1 = _
                    .CapacityRatio

                Case Is >= 3

                    ' Adds 0.08 per 3 degrees below default to Qi times the scaled ratio; e.g. 3
                    ' degrees below with Qi×ratio 1.0 gives 1−0.08×(−3)/3 = 1.08.
                    .CapacityRatio_Correct1 = _
                    _preCapacityRatioQi _
                    * _forCalcCapacityRatio _
                    * (1 - ((0.08D * (wOutsideTemperatureHeatWB - _defaultOutsideTemperature.HeatWB)) / 3))

                Case Is >= -8

                    ' Rises from factor 1 at −8 to 1.08 at 1, e.g. 1+0.08×9/9; like the band
                    ' above, it ignores CapacityRatio and starts from Qi times the scaled ratio.
                    .CapacityRatio_Correct1 = _
                    _preCapacityRatioQi _
                    * _forCalcCapacityRatio _
                    * (1 + ((0.08D * (wOutsideTemperatureHeatWB - (-8))) / 9))

                Case Is >= -15

                    ' From −15 up to −8, the ratio is flat at Qi times the scaled ratio.
                    .CapacityRatio_Correct1 = _
                    _preCapacityRatioQi _
                    * _forCalcCapacityRatio

                Case Is >= -18

                    ' The factor runs from 1.48 at −15 (−2.4+3.88) down to 1.0 at −18 (−2.88+3.88)
                    ' and multiplies the current capacity ratio.
                    .CapacityRatio_Correct1 = _
                    (0.16 * wOutsideTemperatureHeatWB + 3.88) _
                    * .CapacityRatio

                Case Else

                    .CapacityRatio_Correct1 = _
                    .CapacityRatio

            End Select
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力比補正(寒冷地)" & vbTab & .CapacityRatio_Correct1)

            'STとの比較
            Dim wComparisonST As Decimal

            ' Values above 1 mean the cold-region ratio sits below Qi times the scaled ratio; only
            ' the below −15 branch reads it.
            wComparisonST = (_preCapacityRatioQi * _forCalcCapacityRatio) / .CapacityRatio_Correct1
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("STとの比較" & vbTab & wComparisonST)


            '補正２
            If (wOutsideTemperatureHeatWB < -15) Then

                ' Below −15, a comparison above 1.05 raises Correct1 by 5%, e.g. Correct1 1.2
                ' against 1.3 (1.083) gives 1.26; otherwise Qi times the scaled ratio is used. A
                ' zero Correct1 leaves Correct2 unchanged.
                If (.CapacityRatio_Correct1 <> 0) Then

                    If (wComparisonST > 1.05D) Then

                        .CapacityRatio_Correct2 = _
                        .CapacityRatio_Correct1 * 1.05D

                    Else

                        .CapacityRatio_Correct2 = _
                        _preCapacityRatioQi _
                        * _forCalcCapacityRatio

                    End If

                End If

            Else

                .CapacityRatio_Correct2 = _
                .CapacityRatio_Correct1

            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力比補正②(寒冷地)" & vbTab & .CapacityRatio_Correct2)

            ' Cold-region capacity from Correct2; the difference from wCapacity1 below is added to
            ' the input in the defrost band.
            Dim wCapacity2 As Decimal = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio_Correct2

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力(寒冷地)" & vbTab & wCapacity2)

            '20101102 デフロスト考慮(計算用室外入力)
            Dim wDifferenceCapacity As Decimal = wCapacity2 - wCapacity1

            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("能力差分" & vbTab _
                                                       & wDifferenceCapacity _
                                                       & vbCrLf)

            ' Same band edges as above for input. At or above default it is unchanged; from −15 up
            ' to default it uses a defrost rate; below −15 it is raised by 40% only when Correct2
            ' stays under Qi times the scaled ratio.
            Select Case wOutsideTemperatureHeatWB

                Case Is >= _defaultOutsideTemperature.HeatWB

                    .OutsideInput_Collect1 = _
                    .OutsideInput

                Case Is >= -15

                    Dim wDefrostRateMax As Decimal = 0

                    ' Stays True only when every outdoor unit has HorsePower 8; the loop exits at
                    ' the first other unit, and an empty unit list leaves it True.
                    Dim Is8Flag As Boolean = True

                    For Each itemOU As PACOutdoorUnit In _parent.OutdoorUnits

                        If (itemOU.HorsePower <> 8) Then

                            '■20100927
                            Is8Flag = False '20110624
                            Exit For

                        End If

                    Next

                    Dim wOutsideTemperature As Decimal = _parent.OutsideTemperature.HeatWB

                    ' Each branch is a quadratic in the raw wet bulb; e.g. at 0 the rate is 0.8191
                    ' with all 8-HP units and 0.9838 otherwise.
                    If (Is8Flag = True) Then

                        '20101102
                        wDefrostRateMax = _
                        -0.0004 * (wOutsideTemperature ^ 2) _
                        - 0.0046 * wOutsideTemperature _
                        + 0.8191

                    Else

                        '20110624
                        wDefrostRateMax = _
                        -0.0006 * (wOutsideTemperature ^ 2) _
                        - 0.0085 * wOutsideTemperature _
                        + 0.9838

                    End If

                    ' The defrost rate multiplies the outside input plus the capacity difference,
                    ' so a larger cold-region capacity raises the corrected input.
                    .OutsideInput_Collect1 = wDefrostRateMax _
                                             * (wDifferenceCapacity + .OutsideInput)

                Case Else

                    ' Below −15 the input is raised 40% only when Correct2 is under Qi times the
                    ' scaled ratio; e.g. input 5 becomes 7.
                    If (.CapacityRatio_Correct2 < _preCapacityRatioQi * _forCalcCapacityRatio) Then

                        .OutsideInput_Collect1 = _
                        .OutsideInput * 1.4D

                    Else

                        .OutsideInput_Collect1 = _
                        .OutsideInput

                    End If

            End Select
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("室外入力補正(寒冷地)" & vbTab & .OutsideInput_Collect1)


            '20100925
            'MAX入力
            If (.OutsideInput_Collect1 > _preOutsideInput) Then

                ' Capped at the prepared outside input only when Collect1 exceeds it; otherwise
                ' the larger of Collect1 and the uncorrected input is used. E.g. prepared 6,
                ' Collect1 5.5, input 5 gives 5.5.
                .OutsideInput_Collect2 = _preOutsideInput

            ElseIf (.OutsideInput_Collect1 > .OutsideInput) Then

                .OutsideInput_Collect2 = .OutsideInput_Collect1

            Else

                .OutsideInput_Collect2 = .OutsideInput

            End If
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("室外入力補正②(寒冷地)" & vbTab & .OutsideInput_Collect2)


            '入力比補正(寒冷地)
            .InputRatio_Correct = .OutsideInput_Collect2 / _resultBase1.OutsideInput
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("入力比補正(寒冷地)" & vbTab & .InputRatio_Correct)


            'ＣＯＰ
            If _resultBase1.OutsideInput * .InputRatio_Correct <> 0 Then _
               .COP = _
               (.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity) _
               / (.InputRatio_Correct * _resultBase1.OutsideInput)
            '■デバッグ用
            If DebugMode = True Then Console.WriteLine("ＣＯＰ" & vbTab & .COP)


            '■デバッグ用
            If DebugMode = True Then Console.WriteLine(vbCrLf & "**********Final計算終了**********" & vbCrLf & vbCrLf)
            '■デバッグ用==============================================================================


        End With
        ' The method returns no value; all outputs, including the COP computed just above as
        ' Correct1 capacity over the corrected input, stay on _result.
        Return
    End Sub

    ''' <summary>ST・G1fanb計算開始（暖房）</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Calculation_G1fanb() As Boolean

        '能力比（室内と室外の比率）
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        '大きい場合には補正していたが以下のように修正（ただし、G1fanbの場合）
        If (_forCalcCapacityRatio > 130) Then
            ' The percentage ratio is first capped at 130.
            _forCalcCapacityRatio = 130
        End If

        If (_forCalcCapacityRatio > 100) Then
            ' Above 100, only a quarter of the excess counts; e.g. 120 becomes 105, and a capped
            ' 130 becomes 107.5.
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        ' Converts to a fraction: 107.5 gives 1.075, while 80 passes through unchanged as 0.8.
        _forCalcCapacityRatio /= 100

        '■室外機
        Dim resultOU As PACResultOutdoorUnit

        ' Each unit gets three separate result objects referencing it, one per result set, so each
        ' stage writes its own per-unit airflow and fan values. The lists are appended to, not
        ' cleared.
        For Each itemOU As PACOutdoorUnit In _parent.OutdoorUnits

            'そのまま結果へ
            resultOU = New PACResultOutdoorUnit
            resultOU.OutdoorUnit = itemOU
            _resultBase1.OutdoorUnitResults.Add(resultOU)

            '室外機の情報のみ転記
            resultOU = New PACResultOutdoorUnit
            resultOU.OutdoorUnit = itemOU
            _resultBase2.OutdoorUnitResults.Add(resultOU)

            '室外機の情報のみ転記
            resultOU = New PACResultOutdoorUnit
            resultOU.OutdoorUnit = itemOU
            _result.OutdoorUnitResults.Add(resultOU)

        Next

        '■ST計算（暖房）
        CalculationST_G1fanb()

        ' With ratio 100 and both temperatures at default, only the ST step runs, and its base-1
        ' COP and input are returned with input and capacity ratios of 1.
        If (_parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100) And
           (_parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB) And
           (_parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            _outsideInput = _resultBase1.OutsideInput
            Return True
        End If


        '■KanF2way計算（計算準備）Base2用
        CalculationPreparation_G1fanb_Base2()

        '■KanF2way計算（室外気温ごとの計算６：暖房）
        CalculationOutsideTemperature6_G1fanb()

        ' Default temperatures with a non-100 ratio stop after the base-2 steps and return the
        ' base-2 values.
        If (_parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB) AndAlso (_parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB) Then
            '定格の場合
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            _outsideInput = _resultBase2.OutsideInput
            Return True
        End If

        '■KanF2way計算（計算準備：寒冷地対応のためBase1からコピーしてからは最終計算用として進める）
        CalculationPreparation_G1fanb_Final()

        '■KanF2way計算（最終計算）
        CalculationFinal_G1fanb()

        ' Otherwise the outputs come from the final result set after both final steps.
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        _outsideInput = _result.OutsideInput

        ' Every path shown returns True.
        Return True

    End Function

#End Region

#End Region

End Class
