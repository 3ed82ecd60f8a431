' Works out heating-mode performance in two stages for a multi-outdoor-unit system.
' CalculationFinal_R32UL6mini fills the final result set: airflow and air mass flow, an evaporator
' enthalpy correction, low and high pressures, compression ratio, compressor and fan input, and
' finally capacity ratio and COP. It reads the earlier result sets _resultBase1 and _resultBase2
' and the _pre* fields, so those must already hold values. Calculation_Uxp6vrf adjusts the outside
' temperature and capacity factor, creates per-unit result entries, runs preparation, then stops
' early at rated or intermediate conditions or else runs the final stage, returning True on every
' path.
Option Strict On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Fields"

#End Region

#Region "Calculation Methods"

    ''' <summary>
    ''' Finalシート内部計算
    ''' </summary>
    Private Sub CalculationFinal_R32UL6mini()

        debugConsole(vbCrLf & "----------Final計算開始----------" & vbCrLf)

        With Me._result

            debugConsole("外気温度WB" & vbTab & Me._parent.OutsideTemperature.HeatWB)
            .AirRatioCapacity = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)
            debugConsole("空気比容積" & vbTab & .AirRatioCapacity)

            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._parent.OutsideTemperature.HeatWB)
            debugConsole("外気温エンタルピ" & vbTab & .OutsideTemperatureEnthalpy & vbCrLf)

            ' Reset before accumulating, so the total holds only this pass's per-unit airflows.
            .OutsideVolumeWindQuantity = 0
            For Each outdoorUnitResult In .OutdoorUnitResults
                outdoorUnitResult.VolumeWindQuantity = Formula_CapacityWindQuantity( _
                        outdoorUnitResult.OutdoorUnit.HeatFanRPM, _
                        outdoorUnitResult.OutdoorUnit.HeatFanCount, _
                        outdoorUnitResult.OutdoorUnit.HorsePower, _
                        Me._parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next
            debugConsole("室外風量(総和)" & vbTab & .OutsideVolumeWindQuantity)

            If .AirRatioCapacity <> 0 Then
                ' If the specific volume is zero, OutsideMassQuantity keeps whatever value it
                ' already had.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            debugConsole("室外風量(kg/min)" & vbTab & .OutsideMassQuantity)

            ' Enthalpy gap between base2's outside air and the previous low-pressure saturation
            ' enthalpy, scaled by the previous capacity ratio Qi.
            .DeltaE_Revision = (Me._resultBase2.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi
            debugConsole("ΔE(エバ)" & vbTab & .DeltaE_Revision)

            Dim deltaESum As Decimal = 0
            Dim airCapacityRatio As Decimal = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)
            For Each outdoorUnitResult In .OutdoorUnitResults
                deltaESum += Formula_CapacityWindQuantity( _
                        outdoorUnitResult.OutdoorUnit.HeatFanRPM, _
                        outdoorUnitResult.OutdoorUnit.HeatFanCount, _
                        outdoorUnitResult.OutdoorUnit.HorsePower, _
                        Me._parent.CalculationMode)
            Next
            If airCapacityRatio <> 0 Then
                deltaESum = deltaESum / airCapacityRatio
                ' Scales the correction by base1's mass flow over the current one, e.g. ΔE 10,
                ' base1 100 kg/min, current 125 kg/min gives 8.
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / deltaESum
            Else
                ' In this branch SigmaDeltaE is not assigned and keeps its previous value.
                deltaESum = 0
            End If
            debugConsole("ΣΔE" & vbTab & .SigmaDeltaE)

            Dim tmp2 = Formula_LowPressureSaturationEnthalpy(Me._parent.OutsideTemperature.HeatWB)
            ' A zero base enthalpy leaves both the low-pressure enthalpy and its saved copy
            ' unchanged.
            If tmp2 <> 0 Then
                .LowPressureSaturationEnthalpy = tmp2 - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            .DeltaTc = Me._preHighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB
            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc)
            .DeltaTe = Me._parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe)

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            debugConsole("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧" & vbTab & .LowPressure)

            If .LowPressure + 0.1D <> 0 Then
                ' The same 0.1 offset is added to both pressures before dividing, e.g.
                ' (2.9+0.1)/(0.7+0.1) = 3.75.
                .CompressionRatio = (Me._preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            debugConsole("圧縮比" & vbTab & .CompressionRatio)
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            debugConsole("冷媒比容積" & vbTab & .RefrigerantRatioCapacity & vbCrLf & vbCrLf)

            ' Below 6 °C wet-bulb the low pressure is replaced by LPcalc_miniVRF, and the
            ' saturation temperature and enthalpy below are re-derived from it.
            If Me._parent.OutsideTemperature.HeatWB < 6 Then
                .LowPressure = Me.LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, _
                                             .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If
            debugConsole("低圧圧力(補正)" & vbTab & .LowPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            debugConsole("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)


            Dim capac As Decimal = 0

            'Hz計算 と言うか複数HPの時の補正 能力比を計算する？
            If .SaveLowPressureSaturationEnthalpy < Me._resultBase2.SaveLowPressureSaturationEnthalpy Then
                capac = Me.Capa_calc_miniVRF(tmp2, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity) * Me._preCapacityRatioQi
            Else
                capac = Me._preCapacityRatioQi
            End If

            ' Caps the rated-Hz capacity ratio at Qi.
            If capac > Me._preCapacityRatioQi Then
                .CapacityRatioRatedHz = Me._preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = capac
            End If
            debugConsole("能力比(定格Hz)" & vbTab & .CapacityRatioRatedHz)
            'Hz計算

            Me._toRatedCapacitySurplusEnergy = 0
            If Me._forCalcCapacityRatio <> 0 Then
                Me._toRatedCapacitySurplusEnergy = Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / Me._forCalcCapacityRatio
                Me._toRatedCapacitySurplusEnergy = Me.Flowchart_ToRatedCapacitySurplusEnergy(Me._toRatedCapacitySurplusEnergy)
            End If

            ' Example: rated ratio 0.8 times surplus 1.2 gives 0.96, below Qi 1.0, so MaxHz is
            ' 0.96.
            If .CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = Me._preCapacityRatioQi
            End If
            debugConsole("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz)

            ' Applied after the Qi cap, so a factor above 1 can push the result past Qi, e.g. 0.96
            ' × 1.05 = 1.008.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * Me._forCalcCapacityRatio
            debugConsole("能力比(MaxHz)" & vbTab & .CapacityRatioMaxHz)

            If Me._preCapacityRatioQi <> 0 Then
                ' Stretches the condensing temperature difference by MaxHz/Qi, e.g. ΔTc 25, MaxHz
                ' 0.8, Qi 1.0, indoor DB 20 gives 40.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / Me._preCapacityRatioQi) + _
                        Me._parent.InsideTemperature.HeatDB
            End If
            debugConsole("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            debugConsole("高圧" & vbTab & .HighPressure)

            ' Recomputed from the new high-pressure saturation temperature, so it equals the old
            ' ΔTc times MaxHz/Qi.
            .DeltaTc = .HighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB
            debugConsole("ΔTc(コンデ)" & vbTab & .DeltaTc)
            .DeltaTe = Me._parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & vbTab & .DeltaTe & vbCrLf)

            ' Only when max-Hz capacity exceeds rated-Hz is ΔTe rebuilt from the stored ratio,
            ' e.g. ΔTc 30 with ratio 2 gives ΔTe 15.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso Not .DeltaTcDivideDeltaTe = 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            debugConsole("ΔTe(エバ)(補正)" & vbTab & .DeltaTe)

            ' The low-pressure side is re-derived from the corrected ΔTe: temperature, then
            ' enthalpy, then pressure.
            .LowPressureSaturationTemperature = Me._parent.OutsideTemperature.HeatWB - .DeltaTe
            debugConsole("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧(補正)" & vbTab & .LowPressure & vbCrLf)

            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            debugConsole("圧縮比" & vbTab & .CompressionRatio)

            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            debugConsole("コンプCOP" & vbTab & .CompCOP)

            If .CompCOP + 1 <> 0 Then
                ' Compressor input is rated capacity times capacity ratio over (COP + 1), e.g. 14
                ' × 1.0 / (3 + 1) = 3.5.
                .CompInput = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If
            debugConsole("コンプ入力" & vbTab & .CompInput)

            ' Reset before summing per-unit fan inputs, which are stored on each unit result as
            ' well as in the total.
            .FanInput = 0
            For Each outdoorUnitResult In .OutdoorUnitResults
                outdoorUnitResult.FanInput = Formula_FanInput( _
                        outdoorUnitResult.OutdoorUnit.HeatFanRPM, _
                        outdoorUnitResult.OutdoorUnit.HeatFanCount, _
                        outdoorUnitResult.OutdoorUnit.HorsePower, _
                        Me._parent.CalculationMode)
                .FanInput += outdoorUnitResult.FanInput
            Next
            debugConsole("ファン入力" & vbTab & .FanInput)

            .OutsideInput = .CompInput + .FanInput
            debugConsole("室外入力" & vbTab & .OutsideInput)

            If _resultBase1.OutsideInput <> 0 Then
                ' Input ratio is relative to base1's outdoor input and is left unchanged when that
                ' input is zero.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            debugConsole("入力比" & vbTab & .InputRatio)

            Dim tmpZ As Decimal = Me._preCompInput 'フローと違う所

            ' Above the parent's PiRatio, CAPA_R_calc receives the current temperatures,
            ' pressures, tmpZ and capacity ratio; otherwise the capacity ratio is simply the
            ' max-Hz ratio.
            If .InputRatio > Me._parent.PiRatio Then
                'CAPA_R_calc
                Me.CAPA_R_calc(Me._parent.InsideTemperature.HeatDB, _
                    Me._parent.OutsideTemperature.HeatWB, _
                    .DeltaTc, _
                    .DeltaTe, _
                    _resultBase1.DeltaTc, _
                    .HighPressureSaturationTemperature, _
                    .LowPressureSaturationEnthalpy, _
                    tmpZ, _
                    Me._parent.WholeOutdoorUnits.HeatRatedCapacity, _
                    .CapacityRatio, _
                    .CompressionRatio, _
                    Me._parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            debugConsole("能力比(補正)" & vbTab & .CapacityRatio)

            ' The compression ratio is floored at DefaultCompression, and COP, compressor input,
            ' outdoor input and input ratio are then recomputed from it and the corrected capacity
            ' ratio.
            If .CompressionRatio < Me._parent.DefaultCompression Then
                .CompressionRatio = Me._parent.DefaultCompression
            End If
            debugConsole("圧縮比(補正)" & vbTab & .CompressionRatio)
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            debugConsole("コンプCOP" & vbTab & .CompCOP)
            If .CompCOP + 1 <> 0 Then
                .CompInput = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If

            debugConsole("コンプ入力" & vbTab & .CompInput)
            .OutsideInput = .CompInput + .FanInput
            debugConsole("室外入力" & vbTab & .OutsideInput)

            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            debugConsole("入力比" & vbTab & .InputRatio & vbCrLf)

            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' The denominator equals the current outdoor input whenever base1's input is
                ' nonzero, so COP is delivered capacity over total input.
                .COP = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If
            debugConsole("COP" & vbTab & .COP)

        End With

    End Sub

#End Region

#Region "Calculation Methods"

    ''' <summary>
    ''' Final計算に入る前に行う
    ''' </summary>
    Private Function Calculation_Uxp6vrf() As Boolean

        '<-- 改Mini-VRF -->
        Me._parent.OriginalOutTemp.HeatWB = Me._parent.OutsideTemperature.HeatWB
        ' The original wet-bulb value is saved first, because this line overwrites it with the
        ' flowchart-adjusted value that every later comparison uses.
        Me._parent.OutsideTemperature.HeatWB = Me.Flowchart_HeatWB_Uxpr5vrf(Me._parent.OutsideTemperature.HeatWB)

        '入外運転容量比は％で入力されるので少数点表記に直す
        Me._forCalcCapacityRatio = Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130 Then Me._forCalcCapacityRatio = 130
        If _forCalcCapacityRatio > 100 Then _forCalcCapacityRatio = CDec(0.25 * CDbl(_forCalcCapacityRatio) + 75)
        Me._forCalcCapacityRatio /= 100

        '冷房と違い室外機毎に計算するので宣言
        For Each out In Me._parent.OutdoorUnits
            ' Each result set gets its own PACResultOutdoorUnit per outdoor unit, so per-unit
            ' values written in one stage do not overwrite another stage's.
            Dim rz As PACResultOutdoorUnit
            rz = New PACResultOutdoorUnit
            rz.OutdoorUnit = out
            Me._resultBase1.OutdoorUnitResults.Add(rz)
            rz = New PACResultOutdoorUnit
            rz.OutdoorUnit = out
            Me._resultBase2.OutdoorUnitResults.Add(rz)
            rz = New PACResultOutdoorUnit
            rz.OutdoorUnit = out
            Me._result.OutdoorUnitResults.Add(rz)

        Next

        '<-- 負荷リスト定格対応(余剰Hz計算できない) -->
        Dim lisFlag As Boolean = False
        If Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits = 70 And _
            Me._parent.OutsideTemperature.HeatWB = -18 And Me._parent.InsideTemperature.HeatDB = 30 Then
            '<-- 負荷リスト定格対応(余剰Hz計算できない) -->
            lisFlag = True
        End If
        'Preparation
        Me.CalculationST_Uxp6vrf()

        ' Rated condition: 100 % capacity ratio at default temperatures. Input and capacity ratios
        ' are 1, COP comes from base1, and the base2 and final stages are skipped.
        If Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _
            Me._parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _
            Me._parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

            '定格
            Me._inputRatio = 1
            Me._capacityRatio = 1
            Me._COP = Me._resultBase1.COP
            Me._result.CapacityRatio_Correct1 = Me._capacityRatio
            Return True

        Else

            'Preparation Final
            Me.CalculationPreparation_Uxp6vrf_Base2()

            'tmp30 / tmp31
            Me.CalculationOutsideTemperature6_Uxp6vrf()

            '中間条件ならここで終了
            If Me._parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso _
                Me._parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

                Me._inputRatio = Me._resultBase2.InputRatio
                Me._capacityRatio = Me._resultBase2.CapacityRatio
                Me._COP = Me._resultBase2.COP
                Me._result.CapacityRatio_Correct1 = Me._resultBase2.CapacityRatio_Correct1
                Return True

            End If


            'Preparation Final
            Me.CalculationPreparation_Uxp6vrf_Final()

            '最終計算
            Me.CalculationFinal_Uxp6vrf()

            ' Reached only after the final stage, so the reported ratios and COP come from
            ' _result.
            Me._inputRatio = Me._result.InputRatio
            Me._capacityRatio = Me._result.CapacityRatio
            Me._COP = Me._result.COP
            Return True

        End If
    End Function

#End Region


End Class
