' Computes heating-mode capacity ratio, input ratio and COP for a set of outdoor units in stages
' that build on one another. Calculation_Mini2fanb is the entry point. It adds one result entry
' per outdoor unit to each stage's list and runs the standard-condition pass into _resultBase1. It
' returns early when load and temperatures match the defaults; otherwise it runs further stages,
' and the last one run fills _inputRatio, _capacityRatio and _COP. CalculationFinal_A2W writes
' off-standard results into _result and reads _resultBase1, _resultBase2, _resultBase3 and the
' _pre* fields, so the passes that fill those must run before it.
Option Strict On
Option Explicit On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "メンバー変数"

#End Region

#Region "2way Heat"


#End Region

#Region "A2W -- 2way-4way(new) Heat"

    ''' <summary>
    ''' Derives the final heating state into _result. It reduces the low-side enthalpy by an
    ''' airflow-weighted ΔE, then finds a rated and a derated maximum capacity ratio. From these it
    ''' rebuilds pressures and compressor input. When the resulting input ratio exceeds
    ''' _parent.PiRatio, it hands the capacity correction to CAPA_R_calc before computing COP.
    ''' </summary>
    Private Sub CalculationFinal_A2W()

        Dim tempCalculationObject As PACCalculationHeatResultBase2
        ' The With block writes through this variable, so every property set below lands on the
        ' _result object.
        tempCalculationObject = _result

        With tempCalculationObject
            '0　総室外機容量熱量 = 0
            '1　室外機空気密度比容量演算
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            '2　室外機風量
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
            '室外機容量風量
            .OutsideVolumeWindQuantity = Decimal.Zero
            ' Airflow is stored on each unit's result entry and summed; with no outdoor units the
            ' sum stays zero.
            For Each tempOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                '3  室外機風量
                tempOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(tempOutdoorUnit.OutdoorUnit.HeatFanRPM, tempOutdoorUnit.OutdoorUnit.HeatFanCount, tempOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += tempOutdoorUnit.VolumeWindQuantity
            Next
            '4　ΔE 修正動作 式(5)通り
            If .AirRatioCapacity <> Decimal.Zero Then
                '6　室外機空気質量流量（C1 室外）
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' ΔE takes the outside enthalpy from _resultBase2, not the value just computed, and
            ' the low-side enthalpy left by the preparation stage, scaled by _preCapacityRatioQi.
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi
            '7　ΣΔE 修正動作 式(6)通り
            Dim tempSumAirQuantity As Decimal
            ' Air density and total airflow are computed again here, so the quotient formed below
            ' equals this result's OutsideMassQuantity.
            Dim tempAirRatioCapacity2 As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)

            '室外機空気密度比容量

            '室外機容量風量
            For Each tempOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                tempSumAirQuantity += Formula_CapacityWindQuantity(tempOutdoorUnit.OutdoorUnit.HeatFanRPM, tempOutdoorUnit.OutdoorUnit.HeatFanCount, tempOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If tempAirRatioCapacity2 <> Decimal.Zero Then
                tempSumAirQuantity = tempSumAirQuantity / tempAirRatioCapacity2
                ' ΣΔE scales ΔE by the ratio of baseline mass flow to current mass flow. For
                ' example, ΔE 10 with a baseline flow of 120 and a current flow of 100 gives ΣΔE
                ' 12. When the air ratio is zero, SigmaDeltaE is not assigned and keeps its
                ' earlier value.
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / tempSumAirQuantity

            Else
                tempSumAirQuantity = Decimal.Zero
            End If
            '8　室外機低圧飽和エンタルピー（h01） Eq.(7)
            Dim LowPressureSaturationEnthalpy2 As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            If LowPressureSaturationEnthalpy2 <> Decimal.Zero Then
                ' h01 is the saturation enthalpy at the outside wet-bulb minus ΣΔE. The saved copy
                ' keeps this value for the LP01YZ comparison after LowPressureSaturationEnthalpy
                ' is overwritten below. If the formula returns zero, both keep their earlier
                ' values.
                .LowPressureSaturationEnthalpy = LowPressureSaturationEnthalpy2 - .SigmaDeltaE
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            '9　室外機低圧飽和温度（Teo） Eq(8)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            '10　ΔTc（高圧飽和温度－設定室内吐出し温度）
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            '11　ΔTe（室外絶対湿度相当飽和温度－室外機低圧飽和温度）
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' The ΔTc/ΔTe ratio kept here is reused later to rescale ΔTe once the maximum capacity
            ' ratio is known. It keeps its previous value when ΔTe is zero.
            If .DeltaTe <> Decimal.Zero Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '12　室外機低圧力
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' Both pressures get 0.1 added before dividing; the guard only skips the case where
            ' the low pressure is exactly -0.1.
            If (.LowPressure + 0.1D) <> Decimal.Zero Then
                '13　室外機圧縮比 
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If

            '14.代表室外機ガス密度比容量  
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            'ΣΔE 修正動作
            If _parent.OutsideTemperature.HeatWB < 6 Then
                '14.1　miniVRF 外気流入エンタルピ
                '14.2　miniVRF 低圧飽和エンタルピー（h01）
                '14.3　miniVRF ΣΔE
                '14.4　miniVRF 代表室外機低圧力
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, _
                                                    .SigmaDeltaE, _resultBase3.RefrigerantRatioCapacity)
            End If
            '14.5.1　miniVRF 代表室外機低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            '14.5.2　miniVRF 代表室外機低圧飽和エンタルピー（h0）
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' These locals hold a two-pass low-side enthalpy estimate based on the rated low
            ' pressure. In NorF2way mode the block is skipped and SigmaDeltaE21 stays zero, so the
            ' comparison below then tests the saved h01 against zero.
            Dim LP01YZ As Decimal
            Dim tempLowPressureSaturationTemperature21 As Decimal
            Dim tempLowPressureSaturationEnthalpy21 As Decimal
            Dim tempOutsideTemperatureEnthalpy21 As Decimal
            Dim SigmaDeltaE21 As Decimal
            Dim tempLowPressureSaturationEnthalpy22 As Decimal
            Dim tempLowPressureSaturationTemperature22 As Decimal
            Dim LowPressure22 As Decimal

            ' The first pass scales ΔE by _forCalcCapacityRatio; the second repeats it with factor
            ' 1 from the first pass's temperature. With factor 1, SigmaDeltaE21 ends equal to
            ' tempLowPressureSaturationEnthalpy22.
            If _parent.CalculationMode <> PACCalculation.PACCalculationModeKeys.NorF2way Then
                '14.21.4　吐出し圧力（定格）に相当する低圧飽和温度TE1Y
                tempLowPressureSaturationTemperature21 = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
                '14.21.3　吐出し圧力（定格）に相当する低圧飽和エンタルピーH01Y
                tempLowPressureSaturationEnthalpy21 = Formula_LowPressureSaturationEnthalpy(tempLowPressureSaturationTemperature21)
                '14.21.1　ΔE
                tempOutsideTemperatureEnthalpy21 = (_resultBase1.OutsideTemperatureEnthalpy - tempLowPressureSaturationEnthalpy21) * _forCalcCapacityRatio
                '14.21.2　LP01Y
                SigmaDeltaE21 = _resultBase1.OutsideTemperatureEnthalpy - tempOutsideTemperatureEnthalpy21
                '14.21.5　吐出し圧力（定格）に相当する低圧飽和温度LPY
                tempLowPressureSaturationTemperature22 = Formula_LowPressureSaturationTemperatureFromEnthalpy(SigmaDeltaE21)
                '14.21.3　吐出し圧力（定格）に相当する低圧飽和エンタルピーH01Y
                tempLowPressureSaturationEnthalpy22 = Formula_LowPressureSaturationEnthalpy(tempLowPressureSaturationTemperature22)
                '14.21.1　ΔE
                tempOutsideTemperatureEnthalpy21 = (_resultBase1.OutsideTemperatureEnthalpy - tempLowPressureSaturationEnthalpy22) * (1)
                '14.21.2　LP01Y
                SigmaDeltaE21 = _resultBase1.OutsideTemperatureEnthalpy - tempOutsideTemperatureEnthalpy21
                '14.21.5　吐出し圧力（定格）に相当する低圧飽和温度LPY
                tempLowPressureSaturationTemperature22 = Formula_LowPressureSaturationTemperatureFromEnthalpy(SigmaDeltaE21)
                LowPressure22 = Formula_LowPressure(tempLowPressureSaturationTemperature22)
                Formula_RefrigerantRatioCapacity(LowPressure22)

            End If


            ' LP01YZ is the Capa_calc_miniVRF result scaled by Qi when the saved h01 is below
            ' SigmaDeltaE21, and Qi itself otherwise.
            LP01YZ = Decimal.Zero
            '14.6　miniVRF 代表室外機低圧飽和エンタルピー（h0）
            '1.低圧飽和エンタルピー(h01 の値、[kJ/kg])にて算出する
            If .SaveLowPressureSaturationEnthalpy < SigmaDeltaE21 Then
                '前の台数制御の計算を実行する
                LP01YZ = Capa_calc_miniVRF(LowPressureSaturationEnthalpy2, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase3.RefrigerantRatioCapacity)
                LP01YZ = (LP01YZ * _preCapacityRatioQi)
            Else
                LP01YZ = _preCapacityRatioQi
            End If

            ' Caps the rated capacity ratio at Qi: with Qi 1, an LP01YZ of 1.2 becomes 1, while
            ' 0.85 stays 0.85.
            If LP01YZ > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = LP01YZ
            End If
            ' 14.8 代表室外機容量余剰エネルギー
            _toRatedCapacitySurplusEnergy = Decimal.Zero
            ' Surplus energy is divided by the load ratio. A zero ratio leaves it zero, which
            ' makes CARQ1Y5y5 and the maximum capacity ratio zero.
            If _forCalcCapacityRatio <> Decimal.Zero Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
            End If

            ' 14.7　室外機容量比（最大）
            Dim CARQ1Y5y5 As Decimal = Decimal.Zero

            ' Derating bands by wet-bulb. At -10 and below, both a wet-bulb factor and a load
            ' factor apply; from above -10 to 0, only the wet-bulb factor applies; above 0, there
            ' is none. At -15 with load 0.8, the factors are 0.925 and 0.97444, a product of about
            ' 0.9014; at -5, the factor is 0.975.
            If (_parent.OutsideTemperature.HeatWB <= -10) Then
                CARQ1Y5y5 = (.CapacityRatioRatedHz * (_toRatedCapacitySurplusEnergy)) _
                    * (0.005D * (_parent.OutsideTemperature.HeatWB) + 1D) * (0.2168D * _forCalcCapacityRatio + 0.801D)
            ElseIf (_parent.OutsideTemperature.HeatWB <= 0) Then
                CARQ1Y5y5 = (.CapacityRatioRatedHz * (_toRatedCapacitySurplusEnergy)) _
                    * (0.005D * (_parent.OutsideTemperature.HeatWB) + 1D)
            Else
                CARQ1Y5y5 = (.CapacityRatioRatedHz * (_toRatedCapacitySurplusEnergy))
            End If

            ' Takes the smaller of the value and Qi, then scales it by the load ratio on the next
            ' steps. For example, CARQ 1.1 with Qi 1 and load 0.8 gives 0.8.
            If CARQ1Y5y5 < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = CARQ1Y5y5
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            '14.9　ΔTc1L（補正）
            If _preCapacityRatioQi <> Decimal.Zero Then
                ' Scales ΔTc by max/Qi and adds back the indoor dry-bulb. If Qi is zero,
                ' HighPressureSaturationTemperature keeps its earlier value.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB
            End If
            '14.10　Tc1L（補正）高圧飽和温度
            Dim tempDoubleHighPressureSaturationTemperature As Decimal
            ' Floor condensing temperature from indoor dry-bulb and the max ratio: dry-bulb 20
            ' with max 0.8 gives 20+15+2.0−0.5 = 36.5. HighPressure uses the larger of this floor
            ' and the scaled temperature, while HighPressureSaturationTemperature and the ΔTc
            ' below keep the scaled value.
            tempDoubleHighPressureSaturationTemperature = _parent.InsideTemperature.HeatDB + 15D + (2.5D * .CapacityRatioMaxHz - 0.5D)
            .HighPressure = Formula_HighPressure(Math.Max(tempDoubleHighPressureSaturationTemperature, .HighPressureSaturationTemperature))

            '15　ΔTc（最大）
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
            '16　ΔTe
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' When the max ratio exceeds the rated ratio, ΔTe follows ΔTc at the saved ratio; for
            ' example, ΔTc 30 with a ratio of 3 gives ΔTe 10. Otherwise the next step reproduces
            ' the current low saturation temperature.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                If .DeltaTcDivideDeltaTe <> Decimal.Zero Then
                    .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
                End If
            End If

            '17　室外機低圧飽和温度（Teo）
            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe
            '18　室外機低圧飽和エンタルピー（h01）
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            '19　室外機低圧力
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            If (.LowPressure + 0.1D) <> Decimal.Zero Then
                '20　室外機圧縮比
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            '21　室外機圧縮機効率
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '22　室外機圧縮機入力
            If (.CompCOP + Decimal.One) <> Decimal.Zero Then
                ' Compressor input at the max ratio is rated capacity × ratio / (CompCOP+1). It is
                ' used to form the input ratio that is tested against PiRatio.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + Decimal.One)
            End If
            '23　室外機内部ファン入力
            .FanInput = 0D
            ' Fan input does not depend on capacity ratio, so this total also serves the second
            ' input calculation below.
            Dim tempFanInput As Decimal
            For Each TempResultOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                tempFanInput = Formula_FanInput(TempResultOutdoorUnit.OutdoorUnit.HeatFanRPM, TempResultOutdoorUnit.OutdoorUnit.HeatFanCount, TempResultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                TempResultOutdoorUnit.FanInput = tempFanInput
                .FanInput += tempFanInput
            Next
            '24　室外機ファンの入力を合計したもの
            .OutsideInput = .CompInput + .FanInput
            '25　室外機必要入力比率
            If _resultBase1.OutsideInput <> Decimal.Zero Then
                ' Rev2
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '26　補正動作
            Dim BaseCompInput4 As Decimal = _preCompInput
            ' Above the allowed input ratio, CAPA_R_calc receives the temperatures, ΔTc/ΔTe, the
            ' _resultBase3 backup ΔTc, _preCompInput and the rated capacity, along with
            ' .CapacityRatio and .CompressionRatio. Otherwise, the capacity ratio is the max
            ' ratio.
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase3.BackUpDeltaTc_A2W, _
                            .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _
                            BaseCompInput4, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                '27　室外機容量比
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            ' Minimum compression ratio before efficiency is re-evaluated: 1.8, for example,
            ' becomes 2.1.
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D
            '21　室外機圧縮機効率
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '22　室外機圧縮機入力
            If (.CompCOP + Decimal.One) <> Decimal.Zero Then
                ' Recomputes compressor input with the chosen CapacityRatio instead of the max
                ' ratio.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + Decimal.One)
            End If

            '24　室外機ファンの入力を合計したもの
            .OutsideInput = .CompInput + .FanInput

            ' 25　室外機必要入力比率
            If _resultBase1.OutsideInput <> Decimal.Zero Then
                ' Rev2
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput

            End If
            ' 28　COP
            'COP = 代表室外機能力比率Hz時×室外機容量比/室外機必要入力比率Hz時×室外機必要入力(kw) を返す
            If _resultBase1.OutsideInput * .InputRatio <> Decimal.Zero Then
                ' Because InputRatio is OutsideInput divided by the baseline input, the
                ' denominator equals OutsideInput. For example, rated 10, ratio 0.8 and input 2.5
                ' give COP 3.2. A zero baseline input leaves InputRatio and COP at their earlier
                ' values.
                .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio _
                / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

#End Region

#Region "Base2"

    '室内温度と室外温度が標準条件の場合
    Private Function Calculation_Mini2fanb() As Boolean
        ' 代表室内機発停率
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits

        ' The load percentage is capped at 130, and anything above 100 is compressed to a quarter
        ' slope: 120 becomes 105 and 130 becomes 107.5. Dividing by 100 then turns 130 into 1.075
        ' and 80 into 0.8.
        If _forCalcCapacityRatio > 130D Then
            _forCalcCapacityRatio = 130D
        End If

        If _forCalcCapacityRatio > 100D Then
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If

        _forCalcCapacityRatio = _forCalcCapacityRatio / 100D

        ' Each outdoor unit gets a separate result entry in all three stage lists, all pointing to
        ' the same PACOutdoorUnit. The lists must be filled before the passes below iterate them.
        For Each tempOutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim tempResultOutdoorUnit1 As New PACResultOutdoorUnit
            tempResultOutdoorUnit1.OutdoorUnit = tempOutdoorUnit
            _resultBase1.OutdoorUnitResults.Add(tempResultOutdoorUnit1)
            Dim tempResultOutdoorUnit2 As New PACResultOutdoorUnit
            tempResultOutdoorUnit2.OutdoorUnit = tempOutdoorUnit
            _resultBase2.OutdoorUnitResults.Add(tempResultOutdoorUnit2)
            Dim tempResultOutdoorUnit3 As New PACResultOutdoorUnit
            tempResultOutdoorUnit3.OutdoorUnit = tempOutdoorUnit
            _result.OutdoorUnitResults.Add(tempResultOutdoorUnit3)
        Next

        ' Builds the _resultBase1 baseline that every later stage reads.
        CalculationST_Mini2fanb()

        ' At 100% load and both default temperatures, the baseline itself is the answer: both
        ' ratios are 1 and COP is the baseline COP.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D And
            _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And
            _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _inputRatio = Decimal.One
            _capacityRatio = Decimal.One
            _COP = _resultBase1.COP
            Calculation_Mini2fanb = True
            Exit Function
        End If


        ' Fills the _pre* fields from _resultBase1 and _forCalcCapacityRatio before the
        ' outside-temperature stage runs.
        CalculationPreparation_Mini2fanb_Base2()

        CalculationOutsideTemperature6_Mini2fanb()

        ' With default temperatures but a load other than 100%, the _resultBase2 values are final.
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso
            _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Calculation_Mini2fanb = True
            Exit Function

        End If

        ' Otherwise, the final preparation and final calculation fill _result.
        CalculationPreparation_Mini2fanb_Final()

        CalculationFinal_Mini2fanb()

        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP

        ' Every path through this function returns True.
        Calculation_Mini2fanb = True
    End Function

    '標準状態における計算
    Private Sub CalculationST_Mini2fanb()
        ' Runs at the default outside wet-bulb and indoor dry-bulb, filling the baseline
        ' pressures, inputs and COP that later stages divide by.
        With _resultBase1
            ' 室外機空気密度比容量 温度依存項 式(1)
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            ' 代表室外機外気流入エンタルピー 式(2) 式(3)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            ' 室外機容量風量
            .OutsideVolumeWindQuantity = Decimal.Zero
            Dim temp As Decimal
            For Each tempOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                tempOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(tempOutdoorUnit.OutdoorUnit.HeatFanRPM, tempOutdoorUnit.OutdoorUnit.HeatFanCount, tempOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += tempOutdoorUnit.VolumeWindQuantity
            Next
            ' 室外機空気質量流量 C1室外 式(4)　運転条件によらず一定事項の式
            If .AirRatioCapacity <> Decimal.Zero Then
                ' OutsideMassQuantity is not assigned when the air ratio is zero.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' 高圧飽和温度
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            ' 標準時低圧飽和温度 式(IF4)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            ' 代表室外機外気条件飽和比エンタルピー
            Dim LowPressureSaturationEnthalpy_temp As Decimal
            temp = .LowPressureSaturationTemperature
            ' Low-side enthalpy is evaluated here as an inline cubic in the saturation
            ' temperature.
            LowPressureSaturationEnthalpy_temp = CDec(0.000295465097800582 * temp ^ 3 + 0.02372061 * temp ^ 2 + 1.733412246 * temp + 9.41350948)


            ' With no load factor, the ΔE and ΣΔE pair returns this same enthalpy. Its effect is
            ' to convert the value back to a temperature through the FromEnthalpy formula.
            .LowPressureSaturationEnthalpy = LowPressureSaturationEnthalpy_temp
            ' ΔEo 式(5)
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            ' ΣΔE 式(6)
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' 代表室外機低圧飽和温度 式(IF5)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' A second temperature→enthalpy→temperature round trip, so Teo settles onto the pair
            ' of formulas.
            temp = .LowPressureSaturationTemperature
            LowPressureSaturationEnthalpy_temp = CDec(0.000295465097800582 * temp ^ 3 + 0.02372061 * temp ^ 2 + 1.733412246 * temp + 9.41350948)
            .LowPressureSaturationEnthalpy = LowPressureSaturationEnthalpy_temp


            ' ΔEo 式(5)
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            ' ΣΔE 式(6)
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' 代表室外機低圧飽和温度 式(IF5)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' A1は温度依存項を利用する　LOOPA:.OutsideVolumeWindQuantity / Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            '★ Count

            ' ΔTc（高圧飽和温度－設定室内吐出し温度）
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            ' ΔTe（室外絶対湿度相当飽和温度－室外機低圧飽和温度）
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            If .DeltaTe <> Decimal.Zero Then
                ' The ratio is not assigned when ΔTe is zero.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' 室外機低圧力 
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 室外機圧縮比 
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 代表室外機ガス密度比容量 式(10)
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            ' 代表室外機低圧飽和温度 
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            ' 代表室外機低圧飽和エンタルピー（h01） 
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 8箇所目の"カウント"
            ' 室外機高圧飽和温度 
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            ' 室外機高圧力 
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' ΔTc（高圧飽和温度－設定室内吐出し温度）
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            ' ΔTe（室外絶対湿度相当飽和温度－室外機低圧飽和温度）
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            '室外機低圧飽和温度 
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            ' 室外機低圧飽和エンタルピー（h01）
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            ' 室外機低圧力 
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 室外機圧縮比 
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' 室外機圧縮機効率 
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            ' 室外機圧縮機入力 
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)
            ' 室外機ファンの入力
            .FanInput = Decimal.Zero
            ' The summed fan input plus compressor input at capacity ratio 1 gives the baseline
            ' OutsideInput. COP is rated capacity divided by that input.
            Dim tempFanInput As Decimal
            For Each TempResultOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                tempFanInput = Formula_FanInput(TempResultOutdoorUnit.OutdoorUnit.HeatFanRPM, TempResultOutdoorUnit.OutdoorUnit.HeatFanCount, TempResultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                TempResultOutdoorUnit.FanInput = tempFanInput
                .FanInput += tempFanInput
            Next
            '室外機ファンの入力を合計したもの
            .OutsideInput = .CompInput + .FanInput
            ' COP 
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
        End With
    End Sub

    ''' <summary>
    ''' Fills the _pre* values from _resultBase1, so it must run after CalculationST_Mini2fanb.
    ''' </summary>
    Private Sub CalculationPreparation_Mini2fanb_Base2()

        ' With Qi 1, _preHighPressureSaturationTemperature reduces to the baseline temperature,
        ' and _preCapacity becomes rated capacity × load ratio.
        _preCapacityRatioQi = Decimal.One

        '能力値B-1(能力[kw])
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        '高圧飽和温度B-1(高圧飽和温度TC[℃])
        _preHighPressureSaturationTemperature = ((_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) _
            * _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB

        '高圧力B-1(高圧力[MPa])
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '低圧力B-1(低圧力[MPa])
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        '低圧飽和温度B-1(低圧飽和温度Teo[実数])
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        '計算途中(ΔE[kJ])
        ' 代表室外機低圧飽和エンタルピー（h01）
        Dim LowPressureSaturationEnthalpyYpreLowPressureSaturationTemperature As Decimal
        ' Evaluates the cubic at the saturation temperature of the rated low pressure.
        LowPressureSaturationEnthalpyYpreLowPressureSaturationTemperature = CDec(0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948)


        _preLowPressureSaturationEnthalpy = LowPressureSaturationEnthalpyYpreLowPressureSaturationTemperature

        ' Scaling ΔE by the load ratio moves h01 toward the outside enthalpy as load falls. For
        ' example, outside 50, h01 30 and load 0.8 give ΔE 16 and a new h01 of 34; at load 1 it is
        ' unchanged.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) _
            * _forCalcCapacityRatio

        '(ΣΔE[kJ])
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE

        '低圧飽和温度B-1(低圧飽和温度Teo[実数])
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        ' Re-evaluates the cubic at the new temperature; CalculationFinal_A2W reads the result
        ' when forming ΔE.
        LowPressureSaturationEnthalpyYpreLowPressureSaturationTemperature = CDec(0.000295465097800582 * _preLowPressureSaturationTemperature ^ 3 + 0.02372061 * _preLowPressureSaturationTemperature ^ 2 + 1.733412246 * _preLowPressureSaturationTemperature + 9.41350948)


        ' The allowed outside input that follows is the baseline input × PiRatio, and the
        ' compressor share subtracts the baseline fan input. That share is the _preCompInput given
        ' to CAPA_R_calc.
        _preLowPressureSaturationEnthalpy = LowPressureSaturationEnthalpyYpreLowPressureSaturationTemperature

        '基準点－1での外気入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '基準点－1での圧縮機入力(kW)
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

#End Region

End Class
