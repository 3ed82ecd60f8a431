' Computes the heating refrigerant cycle for the R32mini case in three steps that share state on
' the partial class. A rated pass fills _resultBase1, a preparation step fills the _pre* fields,
' and a second pass fills _resultBase2. The second pass reads the preparation fields and several
' _resultBase1 values (mass flow, low saturation enthalpy, refrigerant specific volume, ΔTc,
' outside input), so the three must run in that order. Both the rated and the second pass turn
' outdoor wet-bulb and indoor dry-bulb temperatures plus rated pressures into saturation
' temperatures, ΔTc and ΔTe, compression ratio, compressor COP and input, fan input and overall
' COP. They write each intermediate value to debugConsole.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml.Serialization

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "メンバー変数"
    ''' <summary>
    ''' Separator placed between each label and its value in the debugConsole lines below.
    ''' </summary>
    Private Const TAB As String = vbTab

#End Region

#Region "高圧サイクル計算 - R32mini"
    ''' <summary>高圧サイクル計算 - 高圧サイクル計算 - R32mini</summary>
    Private Sub CalculationST_R32mini()
        '高圧サイクル計算 - R32mini
        'Excelの超元気ビル用マルチ計算書 rev1.2の　定格計算 必要　高圧サイクル計算 - R32mini以下を変換

        'O16:AJ78
        'excel定格計算　ST行1-28
        debugConsole("----------ST定格計算開始----------" & vbCrLf)
        ' Every property assigned inside this block lands on _resultBase1, the rated result that
        ' the preparation step and the Base2 pass later read back.
        With _resultBase1
            debugConsole("外気温度WB" & TAB & DefaultOutsideTemperature.HeatWB)
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)                  '空気比容積
            debugConsole("空気比容積" & TAB & .AirRatioCapacity)

            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)     '外気温エンタルピ
            debugConsole("外気温エンタルピ" & TAB & .OutsideTemperatureEnthalpy & vbCrLf)
            .OutsideVolumeWindQuantity = Decimal.Zero                   '室外風量
            ' Each outdoor result stores its own air volume, and the same value is added to the
            ' total; an empty OutdoorUnitResults leaves the total at zero.
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorResult.OutdoorUnit.HeatFanRPM, outdoorResult.OutdoorUnit.HeatFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)      '室外機風量
                .OutsideVolumeWindQuantity += outdoorResult.VolumeWindQuantity
            Next
            debugConsole("室外風量(総和)" & TAB & .OutsideVolumeWindQuantity)
            ' Mass flow is volume divided by air specific volume; when the specific volume is zero
            ' the division is skipped and OutsideMassQuantity keeps whatever it held before.
            ' Example: 300 divided by 0.8 gives 375.
            If .AirRatioCapacity = Decimal.Zero Then
            Else
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity                                 '室外風量
            End If
            debugConsole("室外風量" & TAB & .OutsideMassQuantity & vbCrLf)
            debugConsole("能力" & TAB & _parent.WholeOutdoorUnits.HeatRatedCapacity.ToString)
            debugConsole("室内DB" & TAB & _defaultInsideTemperature.HeatDB.ToString)
            debugConsole("高圧圧力" & TAB & _parent.WholeOutdoorUnits.HeatHighPressure.ToString)
            ' Saturation temperatures here come from the rated heating pressures of the whole
            ' outdoor set, not from the per-unit results.
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)    '高圧飽和温度
            debugConsole("高圧飽和温度" & TAB & .HighPressureSaturationTemperature)
            debugConsole("低圧圧力" & TAB & _parent.WholeOutdoorUnits.HeatLowPressure.ToString)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)      '低圧飽和温度

            debugConsole("低圧飽和温度" & TAB & .LowPressureSaturationTemperature)
            Dim Str_E As Decimal = Decimal.Zero
            Dim LowTemp As Decimal = .LowPressureSaturationTemperature
            ' Cubic polynomial in the low saturation temperature, evaluated in Double because of
            ' the ^ operator and then converted to Decimal; the preparation step repeats the same
            ' expression, so both passes start from a matching enthalpy.
            Str_E = CType(2.95465097800582E-04 * LowTemp ^ 3 + 0.02372061 * LowTemp ^ 2 + 1.733412246 * LowTemp + 9.41350948, Decimal)

            '.LowPressureSaturationEnthalpy 低圧飽和エンタルピのみ使用                                                                                        'ST-067
            .LowPressureSaturationEnthalpy = Str_E

            debugConsole("低圧飽温飽和E" & TAB & .LowPressureSaturationEnthalpy & vbCrLf)             'ST-070


            ' ΔE is the gap between outside-air enthalpy and the low saturation enthalpy; with a
            ' single pass here, the logged ΣΔE is the same value.
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy               'ΔE（エバ）                <<63-71>>
            debugConsole("ΔE(エバ)" & TAB & .DeltaE_Revision)                                              'ST-069
            debugConsole("ΣΔE" & TAB & .DeltaE_Revision)                                                   'ST-069

            ' Subtracting ΔE from the outside enthalpy gives back the polynomial enthalpy from
            ' above, so the corrected enthalpy equals the uncorrected one in this rated pass; the
            ' temperature is then recovered from that enthalpy.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision                   '低圧飽和エンタルピ（補正）               'ST-070               <<75-92>>
            debugConsole("低圧飽和E" & TAB & .LowPressureSaturationEnthalpy)                               'ST-070

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)    '低圧飽和温度
            debugConsole("低圧飽和温度" & TAB & .LowPressureSaturationTemperature)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB                                            '⊿Tc
            debugConsole("ΔTc(コンデ)" & TAB & .DeltaTc)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature                                            '⊿Te
            debugConsole("ΔTe(エバ)" & TAB & .DeltaTe)

            ' The ΔTc/ΔTe ratio is only stored when ΔTe is nonzero; otherwise the property keeps
            ' its earlier value. Example: ΔTc 25 and ΔTe 5 give 5.
            If .DeltaTe = Decimal.Zero Then
            Else
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe                                                                                 '⊿Tc/⊿Te
            End If
            debugConsole("dTc/dTe" & TAB & .DeltaTcDivideDeltaTe)

            ' Low pressure is taken back from the recovered saturation temperature; the
            ' compression ratio that follows divides the rated high pressure plus 0.1 by this low
            ' pressure plus 0.1, so 2.9 and 0.7 give 3.0 / 0.8 = 3.75.
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)                                                       '低圧     ST-MBJ-60
            debugConsole("低圧" & TAB & .LowPressure)
            'RequestST-067
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)                               '圧縮比
            debugConsole("圧縮比" & TAB & .CompressionRatio)

            ' Refrigerant specific volume at this low pressure stays on _resultBase1 and is handed
            ' to Capa_calc_miniVRF in the Base2 pass.
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)                                                    '冷媒比容積             ST-MBJ-61
            debugConsole("冷媒比容積" & TAB & .RefrigerantRatioCapacity & vbCrLf & vbCrLf)

            debugConsole("低圧圧力(補正)" & TAB & .LowPressure)
            ' The second half re-derives the cycle from the low pressure, with saturation
            ' temperature and enthalpy coming from the general pressure and temperature formulas
            ' rather than the polynomial.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            debugConsole("低圧飽和温度" & TAB & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E" & TAB & .LowPressureSaturationEnthalpy)
            debugConsole("能力比(定格)" & TAB & "1")
            debugConsole("能力比(Max)" & TAB & "1")
            debugConsole("能力比(Max)" & TAB & "1")
            ' Adding the indoor dry-bulb back to ΔTc reproduces the rated high saturation
            ' temperature; the high pressure for the second compression ratio is derived from it,
            ' and the preparation step reads this value.
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            debugConsole("高圧飽和温度" & TAB & .HighPressureSaturationTemperature)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            debugConsole("高圧" & TAB & .HighPressure)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB                                            '⊿Tc
            debugConsole("ΔTc" & TAB & .DeltaTc) 'リク確認
            ' Recomputing ΔTe and subtracting it from the wet-bulb again leaves the low saturation
            ' temperature unchanged, so the corrected enthalpy and low pressure follow from that
            ' same temperature.
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature                                            '⊿Te
            debugConsole("ΔTe" & TAB & .DeltaTe & vbCrLf) 'リク確認
            debugConsole("ΔTe(補正)" & TAB & .DeltaTe)
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            debugConsole("低圧飽和温度(補正)" & TAB & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)                     'リク確認
            debugConsole("低圧飽和E(補正)" & TAB & .LowPressureSaturationEnthalpy)                                                        'リク確認
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            debugConsole("低圧(補正)" & TAB & .LowPressure & vbCrLf)

            'RequestST-068
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)                                                '圧縮比
            debugConsole("圧縮比" & TAB & .CompressionRatio)
            ' COP is looked up from the compression ratio built from the corrected high and low
            ' pressures, together with the calculation mode.
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & TAB & .CompCOP)
            ' Compressor input is capacity divided by COP plus one, with a capacity ratio of 1 in
            ' the rated pass; example: capacity 28 and COP 3 give 7.
            .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * 1D) / (.CompCOP + 1D)                       '気づき
            debugConsole("コンプ入力" & TAB & .CompInput)

            .FanInput = Decimal.Zero                   'ファン入力
            ' Fan input is stored per outdoor result and summed, using the same fan speed, fan
            ' count and horsepower arguments as the air-volume loop.
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorResult.FanInput = Formula_FanInput(outdoorResult.OutdoorUnit.HeatFanRPM, outdoorResult.OutdoorUnit.HeatFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)      '室外機ファン入力
                .FanInput += outdoorResult.FanInput
            Next
            debugConsole("ファン入力" & TAB & .FanInput)

            ' Outside input is compressor plus fan input, and COP is rated capacity over it; this
            ' rated outside input later becomes the divisor for the Base2 input ratio.
            .OutsideInput = .CompInput + .FanInput                                                          '室外入力
            debugConsole("室外入力" & TAB & .OutsideInput & vbCrLf)
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput                              'COP
            debugConsole("COP" & TAB & .COP)
        End With
    End Sub

#End Region

#Region "高圧サイクル計算 -  Base2準備計算 - R32mini"
    ''' <summary>高圧サイクル計算 -  Base2準備計算 - R32mini</summary>
    Private Sub CalculationPreparation_R32mini_Base2()
        'ST必要　高圧サイクル計算 - リクエルト　準備計算 - R32mini	部分　以下動作保証用に変換
        'Excel超元気ビル用マルチ計算書rev1.1　　足し込みは必要ないと思われる（b_class_to_use 用）
        'Excelの超元気ビル用マルチ計算書 rev1.2の　基本2 計算 必要　高圧サイクル計算 - リクエルト　準備計算 - R32mini以下を変換	

        debugConsole(vbCrLf & "----------Base2準備計算----------" & vbCrLf)
        ' Qi is fixed at 1 here; the Base2 pass multiplies by it, divides by it and caps at it, so
        ' those steps reduce to the unscaled values.
        _preCapacityRatioQi = 1D
        debugConsole("能力比Qi" & TAB & _preCapacityRatioQi & vbCrLf)

        ' Starting capacity scales the rated heating capacity by _forCalcCapacityRatio.
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        debugConsole("能力(BB12)" & TAB & _preCapacity)
        debugConsole("室内DB(BB13)" & TAB & _defaultInsideTemperature.HeatDB.ToString)
        ' High saturation temperature is the rated ΔTc scaled by Qi plus the indoor dry-bulb, so
        ' with Qi at 1 it equals _resultBase1's value, which needs the rated pass to have run.
        ' Example: rated 45 and indoor 20 give (25 × 1) + 20 = 45.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB                     '高圧飽和温度(BB15)
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)                              '高圧圧力(BB14)
        debugConsole("高圧圧力(BB14)" & TAB & _preHighPressure)
        debugConsole("高圧飽和温度(BB15)" & TAB & _preHighPressureSaturationTemperature)

        ' Low pressure comes straight from the rated heating low pressure, not from the corrected
        ' low pressure of the rated pass.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure                                                 '低圧圧力(BB16)
        debugConsole("低圧圧力(BB16)" & TAB & _preLowPressure)

        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)            '低圧飽和温度(BB17)
        debugConsole("低圧飽和温度(BB17)" & TAB & _preLowPressureSaturationTemperature)

        Dim Str_E As Decimal = Decimal.Zero
        Dim LowTemp As Decimal = _preLowPressureSaturationTemperature
        ' Same cubic as in the rated pass, giving the starting low saturation enthalpy that the
        ' Base2 ΔE is measured against.
        Str_E = CType(2.95465097800582E-04 * LowTemp ^ 3 + 0.02372061 * LowTemp ^ 2 + 1.733412246 * LowTemp + 9.41350948, Decimal)
        _preLowPressureSaturationEnthalpy = Str_E    '低圧飽和エンタルピ
        'FIXT-074
        debugConsole("低圧飽温飽和E(BB18)" & TAB & _preLowPressureSaturationEnthalpy)

    End Sub
#End Region

#Region "高圧サイクル計算"
    ''' <summary>高圧サイクル計算</summary>
    Private Sub CalculationOutsideTemperature6_R32mini()
        'EXCEL必要　高圧サイクル計算 -Base2部分変換

        debugConsole(vbCrLf & "----------Base2計算開始----------" & vbCrLf)
        ' Fills _resultBase2 from the same inputs as the rated pass but starts from the
        ' preparation fields and reads _resultBase1, so CalculationST_R32mini and
        ' CalculationPreparation_R32mini_Base2 must have run first.
        With _resultBase2
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)                  '空気比容積
            debugConsole("空気比容積" & TAB & .AirRatioCapacity)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)     '外気温エンタルピ
            debugConsole("外気温エンタルピ" & TAB & .OutsideTemperatureEnthalpy & vbCrLf)
            .OutsideVolumeWindQuantity = Decimal.Zero                   '室外風量
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorResult.VolumeWindQuantity = Formula_CapacityWindQuantity(outdoorResult.OutdoorUnit.HeatFanRPM, outdoorResult.OutdoorUnit.HeatFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)      '室外機風量
                .OutsideVolumeWindQuantity += outdoorResult.VolumeWindQuantity
            Next
            debugConsole("室外風量(総和)" & TAB & .OutsideVolumeWindQuantity)
            If .AirRatioCapacity = Decimal.Zero Then
            Else
                ' Same guard as the rated pass: a zero specific volume leaves the mass flow
                ' unchanged.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity                                 '室外風量
            End If
            debugConsole("室外風量(kg/min)" & TAB & .OutsideMassQuantity)
            ' ΔE here is measured against the preparation enthalpy rather than a value from this
            ' pass, then scaled by Qi.
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi                                                  '⊿E（エバ）
            '★　変更後
            '⊿E（エバ）=(外気温エンタルピー－低圧飽溫飽和E(BB18))*能力比初期値

            debugConsole("ΔE(エバ)" & TAB & .DeltaE_Revision)
            'ここからΣ⊿Eの計算を行う
            Dim sigmaDeltaEBunbo As Decimal = Decimal.Zero         '分母
            ' Despite the names, the numerator variable holds the air specific volume and the
            ' denominator collects the summed unit air volumes; after the division, the
            ' denominator equals this pass's mass flow.
            Dim sigmaDeltaEBunshi As Decimal = Decimal.Zero      '分子
            'ΣΔE = 分子 / 分母 + ΔE士バ(補正)
            '分子(1計算)
            'LSET(242)はその行の合計量
            '=ΔE（エバ）*LSET(238) * 空気比容積
            '分母(2計算)
            '=Σ各段のUSZ1(192,266,340,...) * 空気比容積 ×Σ各段のUSZ2(193,267,341,..) * 外気温度WB
            'Σ各段USZ1は段ごとに異なります
            'Σ各段USZ2は段ごとに異なります
            sigmaDeltaEBunshi = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)                  '空気比容積
            For Each outdoorUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
                sigmaDeltaEBunbo += Formula_CapacityWindQuantity(outdoorUnit.OutdoorUnit.HeatFanRPM, outdoorUnit.OutdoorUnit.HeatFanCount, outdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)  '室外機風量
            Next
            ' ΣΔE scales ΔE by the rated mass flow over the Base2 mass flow; example: ΔE 20, rated
            ' flow 200 and Base2 flow 250 give 16. When the specific volume is zero, SigmaDeltaE
            ' is left as it was.
            If sigmaDeltaEBunshi <> Decimal.Zero Then
                sigmaDeltaEBunbo /= sigmaDeltaEBunshi
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / sigmaDeltaEBunbo               'ΣΔE(エバ)
            Else
                sigmaDeltaEBunbo = Decimal.Zero
            End If
            debugConsole("ΣΔE" & TAB & .SigmaDeltaE)

            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE                   '低圧飽和エンタルピ（補正）   <<75-92>>
            ' The copy is needed because LowPressureSaturationEnthalpy is overwritten further
            ' down, while the capacity-ratio test and Capa_calc_miniVRF use the value from this
            ' point.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy             '★実はこの値で参照してるセルがあり、書き換えが発生する。
            debugConsole("低圧飽和E" & TAB & .LowPressureSaturationEnthalpy)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)    '低圧飽和温度
            debugConsole("低圧飽和温度" & TAB & .LowPressureSaturationTemperature)
            ' ΔTc uses the preparation high saturation temperature; the ΔTc/ΔTe ratio stored below
            ' is the one the later ΔTe correction divides by.
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB                                  '⊿Tc
            debugConsole("ΔTc(コンデ)" & TAB & .DeltaTc)

            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature                                            '⊿Te
            debugConsole("ΔTe(エバ)" & TAB & .DeltaTe)

            If .DeltaTe = Decimal.Zero Then
            Else
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe                                                                                 '⊿Tc/⊿Te
            End If
            debugConsole("dTc/dTe" & TAB & .DeltaTcDivideDeltaTe)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)                                                       '低圧     ST-MBJ-60
            debugConsole("低圧" & TAB & .LowPressure)

            ' When low pressure plus 0.1 is zero, the compression ratio is skipped and keeps its
            ' earlier value; the later guarded divisions behave the same way.
            If (.LowPressure + 0.1D) = Decimal.Zero Then
            Else
                'RequestST-103
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)                               '圧縮比
            End If
            debugConsole("圧縮比" & TAB & .CompressionRatio)

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)                                                  '冷媒比容積
            debugConsole("冷媒比容積" & TAB & .RefrigerantRatioCapacity & vbCrLf & vbCrLf)

            debugConsole("低圧圧力(補正)" & TAB & .LowPressure)
            ' As in the rated pass, saturation temperature and enthalpy are re-derived from the
            ' low pressure, and the enthalpy saved above is no longer current.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            debugConsole("低圧飽和温度" & TAB & .LowPressureSaturationTemperature)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            debugConsole("低圧飽和E" & TAB & .LowPressureSaturationEnthalpy)

            Dim capacityRatioRatedHz As Decimal = Decimal.Zero                                      '能力比(定格Hz)用
            ' The saved enthalpy is compared with _resultBase1's low saturation enthalpy as left
            ' at the end of the rated pass. When it is lower, the ratio comes from
            ' Capa_calc_miniVRF scaled by Qi; otherwise Qi itself is used.
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then         '能力比（定格）行の定格、Max51Hz駆動の参照先
                'ΔE = 出口のエンタルピとの差を計算〈53-55 (ST_R32mini)行の計算結果である。
                '能力10％up = Qo ÷ 3024 × 1663 。上記計算を使う。超元気ビル用マルチ計算書（空調・換気）rev1.2
                'もし、この計算結果が100%を超える場合、常に100%で表示する。
                capacityRatioRatedHz = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi   '1.3.3.1
            Else
                capacityRatioRatedHz = _preCapacityRatioQi                                            'P1.3.3.1参照と思われる(能力比（定格）行の定格、Max51Hz駆動の何れにも、圧力校正’は含まれる)
            End If
            ' The rated-Hz ratio is capped at Qi, so with the preparation shown it never exceeds
            ' 1.
            If capacityRatioRatedHz > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = capacityRatioRatedHz
            End If
            debugConsole("能力比(定格Hz)" & TAB & .CapacityRatioRatedHz)


            '=IF($Q$10*$AJ$54<Q$9,$Q$10*$AJ$54,Q$9)*Q$8　☆1
            '★　シート：定格計算（空調）
            '計算式：AV94
            '=IF(($AR$16*AJ54)<AV$91,($AR$16*AJ54),AV$91)*AV$90
            '計算式：☆1
            '=IF(($10*計算式：AV94)<9,($10*計算式：AV94),9)*8
            If (.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy) < _preCapacityRatioQi Then
                ' Chosen when the rated ratio times the surplus factor stays below Qi; otherwise
                ' Qi itself is taken. Example: 0.9 × 1.1 = 0.99 is kept, while 0.9 × 1.2 = 1.08
                ' gives 1.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If
            debugConsole("能力比(MaxHz)" & TAB & .CapacityRatioMaxHz)
            ' _forCalcCapacityRatio is applied after the cap and is not re-capped, so the Max
            ' ratio can end up below or above Qi depending on that factor.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio
            debugConsole("能力比(MaxHz)" & TAB & .CapacityRatioMaxHz)


            '★　変更後
            '⊿Tc（0°CWBと7°CWB）＝（高圧飽和温度（0°CWBと7°CWB）－室内DB）
            '⊿Tc（0°CWBと7°CWB）=（高圧飽和温度（0°CWBと7°CWB）－室内DB）
            '高圧飽和温度（0°CWBと7°CWB）＝（⊿Tc（0°CWBと7°CWB）×（能力比(Max)）÷（能力比初期値）+室内DB）
            If _preCapacityRatioQi <> Decimal.Zero Then
                ' ΔTc is scaled by the Max ratio over Qi before the indoor dry-bulb is added back;
                ' example: ΔTc 25, Max 0.8 and indoor 20 give 40. With Qi zero the temperature
                ' keeps its earlier value.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _defaultInsideTemperature.HeatDB
            End If
            debugConsole("高圧飽和温度" & TAB & .HighPressureSaturationTemperature)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            debugConsole("高圧" & TAB & .HighPressure)

            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB        '更新後の高圧飽和温度Tcから⊿Tcを再計算
            '★　変更後
            '⊿Tc（0°CWBと7°CWB）＝（高圧飽和温度（0°CWBと7°CWB）－室内DB）

            debugConsole("ΔTc(コンデ)" & TAB & .DeltaTc)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            debugConsole("ΔTe(エバ)" & TAB & .DeltaTe & vbCrLf)
            ' Only when Max exceeds rated is ΔTe rebuilt to keep the ΔTc/ΔTe ratio from earlier in
            ' this pass; example: ΔTc 20 and ratio 2 give ΔTe 10. Otherwise ΔTe stays tied to the
            ' current low saturation temperature.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> Decimal.Zero Then
                '能力比(MaxHz)>能力比(定格Hz)の時、⊿Te(エバ)=⊿Tc(コンデ)÷（定格⊿Tc÷定格⊿Te)
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            debugConsole("ΔTe(エバ)(補正)" & TAB & .DeltaTe)

            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            '低圧飽和温度＝0°CWB外気温温度－⊿Te

            debugConsole("低圧飽和温度(補正)" & TAB & .LowPressureSaturationTemperature)
            '低圧飽和温度(FIXT-108)から飽和エンタルピを引く
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            '低圧飽和飽=エンタルピ

            debugConsole("低圧飽和E(補正)" & TAB & .LowPressureSaturationEnthalpy)
            ' The corrected low pressure feeds the final compression ratio, which pairs it with
            ' the high pressure derived from the scaled high saturation temperature.
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '低圧＝低圧飽和温度から圧力を得る
            debugConsole("低圧(補正)" & TAB & .LowPressure & vbCrLf)

            If (.LowPressure + 0.1D) = Decimal.Zero Then
            Else
                'Requestst-108
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)                                             '圧縮比
                '圧縮比= (高圧+0.1)/(低圧+0.1)
            End If


            debugConsole("圧縮比" & TAB & .CompressionRatio)
            '0°CWBと7°CWBのコンプCOPの計算式をL42へ変更　2017/04/21
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & TAB & .CompCOP)
            ' This first compressor input uses the Max ratio; it is replaced after the
            ' capacity-ratio correction below.
            If (.CompCOP + 1D) = Decimal.Zero Then
            Else
                'FIXT-109
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1D)
            End If
            '0°CWBと7°CWBはMAX能力比を元にコンプ入力を算出　2017/04/21
            debugConsole("コンプ入力" & TAB & .CompInput)

            .FanInput = Decimal.Zero                   'ファン入力
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorResult.FanInput = Formula_FanInput(outdoorResult.OutdoorUnit.HeatFanRPM, outdoorResult.OutdoorUnit.HeatFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)      '室外機ファン入力
                .FanInput += outdoorResult.FanInput
            Next
            debugConsole("ファン入力" & TAB & .FanInput)
            .OutsideInput = .CompInput + .FanInput                                                          '室外入力
            debugConsole("室外入力" & TAB & .OutsideInput)
            ' The input ratio compares this pass's outside input with the rated one and decides
            ' whether CAPA_R_calc is called.
            If _resultBase1.OutsideInput = Decimal.Zero Then
            Else
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput                                         '入力比
            End If
            debugConsole("入力比" & TAB & .InputRatio)
            ' Above PiRatio, CAPA_R_calc receives both temperatures, the ΔTc and ΔTe of both
            ' passes, rated capacity, .CapacityRatio and .CompressionRatio; at or below PiRatio
            ' the capacity ratio is simply the Max ratio.
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            debugConsole("能力比(補正)" & TAB & .CapacityRatio)
            ' The compression ratio is floored at DefaultCompression before COP is recomputed, so
            ' the second COP never sees a ratio below that floor.
            If .CompressionRatio < _parent.DefaultCompression Then
                .CompressionRatio = _parent.DefaultCompression
            End If
            debugConsole("圧縮比(補正)" & TAB & .CompressionRatio)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            debugConsole("コンプCOP" & TAB & .CompCOP)
            ' The second compressor input scales rated capacity by the corrected capacity ratio;
            ' outside input and input ratio are then refreshed from it.
            If (.CompCOP + 1D) = Decimal.Zero Then
            Else
                'FIXT-174
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1D)
            End If
            debugConsole("コンプ入力" & TAB & .CompInput)
            .OutsideInput = .CompInput + .FanInput                                                          '室外入力
            debugConsole("室外入力" & TAB & .OutsideInput)
            If _resultBase1.OutsideInput = Decimal.Zero Then
            Else
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput                                         '入力比
            End If
            debugConsole("入力比" & TAB & .InputRatio & vbCrLf)
            ' Input ratio times rated outside input gives back this pass's outside input, so COP
            ' is delivered capacity over outside input; example: ratio 0.9, capacity 28 and
            ' outside input 8 give 3.15.
            If .InputRatio * _resultBase1.OutsideInput = Decimal.Zero Then
            Else
                'FIXT-175
                .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _resultBase1.OutsideInput)                                                    'COP
            End If
            debugConsole("COP" & TAB & .COP)
        End With
    End Sub

#End Region

End Class
