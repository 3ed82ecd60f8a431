' Calculates heating performance for this outdoor-unit type in three stages that share state
' through fields. CalculationST_Uxp6vrf builds the rated point at the default outside wet bulb and
' indoor dry bulb into _resultBase1. CalculationPreparation_Uxp6vrf_Base2 fills the _pre fields
' from _resultBase1 and the parent's measured pressures. CalculationOutsideTemperature6_Uxp6vrf
' then computes a reduced-capacity point into _resultBase2 and applies a low-temperature
' correction, so the three must run in that order. Temperatures, pressures and enthalpies are
' converted back and forth through the Formula_ helpers and one cubic, and most intermediate
' values are printed to the console with their labels.
Imports Talvato.Common
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Member"
#End Region

#Region "算出用　能力比用"
#End Region

#Region "定格能力比時運転計算（6℃補正）"
    ''' <summary>
    ''' Every result lands in _resultBase1. The later steps read its enthalpy, mass flow, ΔTc,
    ''' saturation enthalpy, refrigerant volume, fan input and outside input, so this method must
    ''' run first.
    ''' </summary>
    Private Sub CalculationST_Uxp6vrf()
        Console.WriteLine(vbCrLf & vbCrLf & "----------ST定格計算開始(heat)----------" & vbCrLf)
#Region "定格能力比時運転計算前半（基本計算）"
        With _resultBase1
            '1.10. 空気比容積
            '=EXP(0.00000002688*(0.055*[@[Xe※一定]]+273.15)^3*0.00008944*(0.055*[@[Xe※一定]]+273.15)+0.526)
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            Console.WriteLine("空気比容積" & vbTab & .AirRatioCapacity)

            '1.17. 外気温エンタルピ
            '=0.1175*COS-0.00003064*(COS^2)+1.329*[@[Xe※一定]]+25.02
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            Console.WriteLine("外気温エンタルピ" & vbTab & .OutsideTemperatureEnthalpy & vbCrLf)

            '1.20. 室外風量(総和)
            '=[@[Xe※一定]]*0.7856*[@〔回転数*本数/ｋW〕]*[@[HP]]
            .OutsideVolumeWindQuantity = 0
            ' Each unit's airflow is written back to its own result as well as summed. The total
            ' is reset to 0 just before the loop, so repeated calls do not accumulate.
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.VolumeWindQuantity = Formula_CapacityWindQuantity(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += unit.VolumeWindQuantity
            Next
            Console.WriteLine("室外風量(総和)" & vbTab & .OutsideVolumeWindQuantity)

            '1.21. 室外風量
            '=VX85/COS
            If .AirRatioCapacity <> 0 Then
                ' Mass flow is volume flow divided by air specific volume. When the specific
                ' volume is 0 the division is skipped and OutsideMassQuantity keeps whatever value
                ' it already held.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            Console.WriteLine("室外風量" & vbTab & .OutsideMassQuantity & vbCrLf)

            ' These scratch values hold the cubic that turns a low-pressure saturation temperature
            ' into a saturation enthalpy; the same cubic appears several more times in this file.
            Dim tempDeltaE As Decimal
            Dim tempTemperature As Decimal

            '1.48. ΔE算出用高圧飽和温度
            '=(0.0000001604*[@高圧*1.964096855]^3-0.00006236*[@高圧*1.964096855]^2+0.1122*[@高圧*1.964096855]+38.89)/2.11  ※この補正はしていない>1.964096855
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            Console.WriteLine("ΔE算出用高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)

            '1.49. 準備：低圧飽和温度(P8)
            '代入
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
            Console.WriteLine("準備：低圧飽和温度(P8)" & vbTab & .LowPressureSaturationTemperature)

            '1.50. 準備：低圧飽温飽和E(P9)
            '=CC26*CC16 + CC30*CC15 + CC34*CC14 + CC38*CC13 + CC42*CC12 + CC46*CC11 + CC50*CC10 + CC54*CC9
            '代入
            tempDeltaE = 0
            tempTemperature = .LowPressureSaturationTemperature
            ' The cubic is evaluated in Double through Math.Pow and then stored into a Decimal, so
            ' the results carry Double rounding.
            tempDeltaE = 0.000295465 * Math.Pow(CDbl(tempTemperature), 3) + 0.02372061 * Math.Pow(CDbl(tempTemperature), 2) + 1.733412246 * CDbl(tempTemperature) + 9.41350948
            .LowPressureSaturationEnthalpy = tempDeltaE
            Console.WriteLine("準備：低圧飽温飽和E(P9)" & vbTab & .LowPressureSaturationEnthalpy)

            '1.51. 準備：ΔE補正(P10)
            '=Y46-CF33
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            ' Subtracting ΔE back from the outside enthalpy gives the enthalpy just computed from
            ' the cubic again. The step after that converts it to a temperature with the inverse
            ' formula and re-applies the cubic, so the enthalpy printed last reflects that round
            ' trip rather than the raw pressure reading.
            Console.WriteLine("準備：ΔE補正(P10)" & vbTab & .DeltaE_Revision)

            '1.56. 準備：低圧飽和E(P11)
            '=Y46-CF34
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision
            Console.WriteLine("準備：低圧飽和E(P11)" & vbTab & .LowPressureSaturationEnthalpy)

            'ΔE算出用低圧飽和Eより求めた低圧飽和温度(BB17)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            Console.WriteLine("ΔE算出用低圧飽和温度(BB17)" & vbTab & .LowPressureSaturationTemperature)

            '低圧飽温飽和E(BB18)
            '=BB26*BB16 + BB30*BB15 + BB34*BB14 + BB38*BB13 + BB42*BB12 + BB46*BB11 + BB50*BB10 + BB54*BB9
            tempTemperature = .LowPressureSaturationTemperature
            tempDeltaE = 0.000295465 * Math.Pow(CDbl(tempTemperature), 3) + 0.02372061 * Math.Pow(CDbl(tempTemperature), 2) + 1.733412246 * CDbl(tempTemperature) + 9.41350948
            .LowPressureSaturationEnthalpy = tempDeltaE
            Console.WriteLine("低圧飽温飽和E(BB18)" & vbTab & .LowPressureSaturationEnthalpy & vbCrLf)

            '3）以降は、6℃空間の時計算を進める

            'ΔE(エバ)　【補正準備用】
            '=AQ46-CF36
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            ' ΣΔE is printed as the single ΔE value; no per-unit sum is formed in this method.
            Console.WriteLine("ΔE(エバ)" & vbTab & .DeltaE_Revision)

            'ΔE時速度比積([@ΔE(エバ)*Cj46]といったセルの総和値)　【補正準備用】
            '=SUM(1.52)
            Console.WriteLine("ΣΔE" & vbTab & .DeltaE_Revision)

            '最終低圧飽和E
            '=Y45-CF36
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision
            Console.WriteLine("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            '低圧飽和温度
            '=Ye6*Ye16+Ye30*Ye15+Ye34*Ye14+Ye38*Ye13+Ye42*Ye12+Ye46*Ye11+Ye50*Ye10+Ye54*Ye9
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            Console.WriteLine("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            'ΔTc(コンデ)
            '=Cg26-BW4
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            ' ΔTc is the condenser lift above the default indoor dry bulb. ΔTe, computed next, is
            ' how far the evaporating temperature sits below the default outside wet bulb.
            Console.WriteLine("ΔTc(コンデ)" & vbTab & .DeltaTc)

            'ΔTe(エバ)
            '=BW3-Ye36
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            Console.WriteLine("ΔTe(エバ)" & vbTab & .DeltaTe)

            'dTc/dTe　【該当計算式なし】
            '=AB36/AC36 ←算出できなかった為記載無し
            If .DeltaTe <> 0 Then
                ' The ratio is only updated when ΔTe is non-zero; otherwise it keeps its previous
                ' value.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            Console.WriteLine("dTc/dTe" & vbTab & .DeltaTcDivideDeltaTe)

            '低圧　【該当計算式なし】
            '=表!$B$65+CW5 ※B65は「-53/4.009」  1.016=0.1.0.0.016
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' The compression ratio that follows uses the parent's measured high pressure and this
            ' derived low pressure, with 0.1 added to each before dividing. For example, 2.9 and
            ' 0.7 give 3.0 / 0.8 = 3.75. Neither this division nor the later one in this method is
            ' guarded against a zero denominator.
            Console.WriteLine("低圧" & vbTab & .LowPressure)

            '圧縮比　【該当計算式なし】
            '=(Y35+1)/(AK46+1) 更に表示データ上十位四位五入》
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)
            Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)

            '冷媒比容積　【該当計算式なし】
            '=DB_1MPa高+(低圧+1)*DB_スロップ
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            Console.WriteLine("冷媒比容積" & vbTab & .RefrigerantRatioCapacity & vbCrLf & vbCrLf)

            ' From here the chain restarts from the derived low pressure. Saturation temperature
            ' and enthalpy are rebuilt from it, and the high side is rebuilt from ΔTc, so the high
            ' pressure afterwards comes from the formula rather than from the parent's input.
            Console.WriteLine("低圧圧力(補正)" & vbTab & .LowPressure)
            '低圧飽和温度
            '=表!$F$69*AK46+表!$F$70
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            Console.WriteLine("低圧飽和温度" & vbTab & .LowPressureSaturationTemperature)

            '低圧飽和E　【該当計算式なし】
            '=表!$H$69*CW7+表!$H$70
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            Console.WriteLine("低圧飽和E" & vbTab & .LowPressureSaturationEnthalpy)

            '能力比(定格)
            '=1
            Console.WriteLine("能力比(定格)" & vbTab & "1")

            '能力比(Max)
            '=1
            Console.WriteLine("能力比(Max)" & vbTab & "1")

            '能力比(Max)
            '=1
            Console.WriteLine("能力比(Max)" & vbTab & "1")

            '高圧飽和温度
            '=CR7+BW4
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            ' ΔTc plus the indoor dry bulb reproduces the earlier high saturation temperature,
            ' because ΔTc was taken from it. What changes is that HighPressure is now derived from
            ' that temperature.
            Console.WriteLine("高圧飽和温度" & vbTab & .HighPressureSaturationTemperature)

            '高圧　【該当計算式なし】
            '=表!$E$69*CS7+表!$E$70
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            Console.WriteLine("高圧" & vbTab & .HighPressure)

            'ΔTc　【該当計算式なし】
            '=CS7-BW4
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            Console.WriteLine("ΔTc" & vbTab & .DeltaTc)

            'ΔTe　【該当計算式なし】
            '=BW3-CW7
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            Console.WriteLine("ΔTe" & vbTab & .DeltaTe & vbCrLf)

            'ΔTe(補正)　【該当計算式なし】
            '=CK46
            Console.WriteLine("ΔTe(補正)" & vbTab & .DeltaTe)

            '低圧飽和温度(補正)　【該当計算式なし】
            '=BW3-CK46
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            Console.WriteLine("低圧飽和温度(補正)" & vbTab & .LowPressureSaturationTemperature)

            '低圧飽和E(補正)　【該当計算式なし】
            '=表!$H$69*CW7+表!$H$70
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            Console.WriteLine("低圧飽和E(補正)" & vbTab & .LowPressureSaturationEnthalpy)

            '低圧(補正)　【該当計算式なし】
            '=表!$B$69*CW7+表!$B$70  【E1】
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' This second compression ratio uses the formula-derived high pressure. Its result
            ' then selects the compressor COP for the parent's calculation mode.
            Console.WriteLine("低圧(補正)" & vbTab & .LowPressure & vbCrLf)

            '圧縮比　【該当計算式なし】
            '=(CO7+1)/(CW7+1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            Console.WriteLine("圧縮比" & vbTab & .CompressionRatio)

            'コンプCOP　【該当計算式なし】
            '=表!$A$77+表!$A$79*DA7+表!$A$80*DA7^2+IF($L$79="異常",CK7*表!$A$78,0) DA7=C7Max計算(6℃の値)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            ' Compressor input is rated heating capacity divided by (COP + 1). For example, a
            ' capacity of 28 and a COP of 3 give 7.
            Console.WriteLine("コンプCOP" & vbTab & .CompCOP)

            'コンプ入力(ΔE再計算用)　【該当計算式なし】
            '=AM85/(CW7+1)
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)
            Console.WriteLine("コンプ入力" & vbTab & .CompInput)

            'ファン入力　【該当計算式なし】
            '=ロータリー式(定格能力比時運転計算（6℃補正）)
            .FanInput = 0
            ' Fan input follows the same pattern as airflow: it is stored per unit and summed from
            ' 0.
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.FanInput = Formula_FanInput(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += unit.FanInput
            Next
            Console.WriteLine("ファン入力" & vbTab & .FanInput)

            '室外入力　【該当計算式なし】
            '=CW7+CY7
            .OutsideInput = .CompInput + .FanInput
            ' COP is rated capacity over total outside input. For example, 28 / (7 + 0.5) ≈ 3.73.
            Console.WriteLine("室外入力" & vbTab & .OutsideInput & vbCrLf)

            'COP　【該当計算式なし】
            'CR7/Cb7
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput
            Console.WriteLine("COP" & vbTab & .COP)

        End With
#End Region
    End Sub
#End Region

#Region "能力比算出のための準備計算Base2"
    ''' <summary>
    ''' Reads _resultBase1, so CalculationST_Uxp6vrf must already have run. _preCapacityRatioQi is
    ''' fixed at 1 here, which makes the later multiplications and divisions by Qi leave values
    ''' unchanged.
    ''' </summary>
    Private Sub CalculationPreparation_Uxp6vrf_Base2()
        '能力比Qi
        '=1
        _preCapacityRatioQi = 1
        Console.WriteLine("能力比Qi" & vbTab & _preCapacityRatioQi)

        '能力
        '=M85*冒頭使用能力比*臨時使用能力比
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' With Qi = 1, the prepared capacity is rated capacity times _forCalcCapacityRatio, so 28
        ' at a ratio of 0.8 gives 22.4. The prepared high saturation temperature that follows
        ' equals _resultBase1's value, because its ΔTc is multiplied by 1 before the indoor dry
        ' bulb is added back.
        Console.WriteLine("能力" & vbTab & _preCapacity)

        '高圧飽和温度(準備)
        '=(Cg85-Cg26)*CC77+Cg26
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB

        '高圧圧力(準備)
        '＝表!$E$69*CI77+表!$E$70
        If _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            ' When the actual indoor dry bulb equals the default one, the parent's measured high
            ' pressure is used directly. Otherwise it is derived from the prepared saturation
            ' temperature.
            _preHighPressure = _parent.WholeOutdoorUnits.HeatHighPressure
        Else
            _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        End If
        Console.WriteLine("高圧圧力(準備)" & vbTab & _preHighPressure)
        Console.WriteLine("高圧飽和温度(準備)" & vbTab & _preHighPressureSaturationTemperature)

        '低圧圧力(準備)
        '=Y85
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        ' The low side starts from the parent's measured low pressure and is converted to a
        ' saturation temperature, then to an enthalpy with the cubic.
        Console.WriteLine("低圧圧力(P列)" & vbTab & _preLowPressure)

        '低圧飽和温度(P列)
        '=表!$F$69*CI76+表!$F$70
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        Console.WriteLine("低圧飽和温度(P列)" & vbTab & _preLowPressureSaturationTemperature)

        '低圧飽温飽和E(P列)
        '=CV76*CC16 + CV76*CC15 + CV76*CC14 + CV76*CC13 + CV76*CC12 + CV76*CC11 + CV76*CC10 + CV76*CC9
        Dim tempDeltaE As Decimal = 0
        Dim tempTemperature As Decimal = _preLowPressureSaturationTemperature
        tempDeltaE = 0.000295465 * Math.Pow(CDbl(tempTemperature), 3) + 0.02372061 * Math.Pow(CDbl(tempTemperature), 2) + 1.733412246 * CDbl(tempTemperature) + 9.41350948
        _preLowPressureSaturationEnthalpy = tempDeltaE
        ' Next, ΔE is scaled by _forCalcCapacityRatio and subtracted from the rated outside
        ' enthalpy. For example, an outside enthalpy of 20, a saturation enthalpy of 5 and a ratio
        ' of 0.8 give ΔE = 12 and a new saturation enthalpy of 8.
        Console.WriteLine("低圧飽温飽和E(P列)" & vbTab & _preLowPressureSaturationEnthalpy)


        '                 低圧温度計算                 
        'ΔE(補正)(P列)
        '=(Y46-CV77)*能力比定格用 CW77は飽温飽和Eを算出の際に再計算をしている。P列の際はCC77に入れられているが、6℃時の計算を再計算するには新しく再計算すると後々都合が悪い。
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        Console.WriteLine("ΔE(補正)(P列)" & vbTab & _preDeltaE)

        '低圧飽和E(P列)
        '=Y45-CF77
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        Console.WriteLine("低圧飽和E(P列)" & vbTab & _preLowPressureSaturationEnthalpy)

        '低圧飽和温度(再計算:P列)
        '=CG97*CC16+CG97*CC15+CG97*CC14+CG97*CC13+CG97*CC12+CG97*CC11+CG97*CC10+CG97*CC9
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        Console.WriteLine("低圧飽和温度(再計算:P列)" & vbTab & _preLowPressureSaturationTemperature)

        '低圧飽和E　低圧再々計算(再々計算:DB20℃の低圧飽和E)
        'CG98*CA16+CG98*CA15+CG98*CA14+CG98*CA13+CG98*CA12+CG98*CA11+CG98*CA10+CG98*CA9
        tempTemperature = _preLowPressureSaturationTemperature
        ' The reduced-ΔE enthalpy is turned into a temperature and back through the cubic. The
        ' resulting _preLowPressureSaturationEnthalpy is what the outside-6℃ step subtracts from
        ' its outside enthalpy.
        tempDeltaE = 0.000295465 * Math.Pow(CDbl(tempTemperature), 3) + 0.02372061 * Math.Pow(CDbl(tempTemperature), 2) + 1.733412246 * CDbl(tempTemperature) + 9.41350948
        _preLowPressureSaturationEnthalpy = tempDeltaE
        Console.WriteLine("低圧飽和E(再々計算:DB20℃の低圧飽和E)" & vbTab & _preLowPressureSaturationEnthalpy)

        '室外入力(準備)
        '=Cb85*表!$D$9
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        ' The rated outside input is scaled by PiRatioH, and the rated fan input is then removed
        ' to leave a compressor share. For example, 7.5 × 0.9 = 6.75, less 0.5 gives 6.25. This
        ' value is handed to CAPA_R_calc later.
        Console.WriteLine("室外入力(準備)" & vbTab & _preOutsideInput)

        'コンプ入力(準備)
        '=CW97-CY77
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
        Console.WriteLine("コンプ入力(準備)" & vbTab & _preCompInput)


    End Sub
#End Region

#Region "外気6℃"
    ''' <summary>
    ''' Uses _resultBase1 and the _pre fields, so both earlier methods must run first. The low side
    ''' starts from the prepared enthalpy, and the high side's ΔTc is scaled by the capacity ratio.
    ''' The resulting input is checked against PiRatioH, and finally a correction chosen by the
    ''' original outside wet bulb is applied.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Uxp6vrf()
        With _resultBase2
            'Cf・Cg・Cu・Cv列に亙る項目より順次転記
            '【同一数値項目】
            '空気比容積
            '=$Y$35
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            '外気温エンタルピ
            '=$Y$46
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            '室外風量
            .OutsideVolumeWindQuantity = 0
            ' Airflow uses the same default wet bulb and the same per-unit formula as the rated
            ' point.
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.VolumeWindQuantity = Formula_CapacityWindQuantity(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += unit.VolumeWindQuantity
            Next

            '室外風量(総和)
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            'ΔE（補正）※ΔE(補正)用２
            '=CV46*CC77
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            'ΔE時速度比積([@ΔE(補正)*Cj46]といったセルの総和値)
            'SUMSUMPRODUCT((CV$46=CK$46)*$CU77=$CU46)  ※0は@で出来ない為別途特殊処理
            Dim tempSigmaDeltaE As Decimal = 0
            ' The airflow sum divided by the specific volume rebuilds this point's mass flow. ΣΔE
            ' is ΔE times the rated mass flow over this mass flow; for example, 100 and 80 scale
            ' ΔE by 1.25. When the specific volume is 0, SigmaDeltaE is not assigned and keeps its
            ' prior value.
            Dim sameRatedRate As Decimal = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            For Each afterResult As PACResultOutdoorUnit In .OutdoorUnitResults
                tempSigmaDeltaE += Formula_CapacityWindQuantity(afterResult.OutdoorUnit.HeatFanRPM, afterResult.OutdoorUnit.HeatFanCount, afterResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next
            If sameRatedRate <> 0 Then
                tempSigmaDeltaE = tempSigmaDeltaE / sameRatedRate
                .SigmaDeltaE = .DeltaE_Revision * _resultBase1.OutsideMassQuantity / tempSigmaDeltaE
            Else
                tempSigmaDeltaE = 0
            End If


            '最終低圧飽和E
            '=Y45-Cj46
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE

            ' The enthalpy is saved before the pressure round trip overwrites it. The max-capacity
            ' check below compares this saved value with _resultBase1's final saturation enthalpy.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            '低圧飽和温度
            '=Ye6*Ye16+Ye30*Ye15+Ye34*Ye14+Ye38*Ye13+Ye42*Ye12+Ye46*Ye11+Ye50*Ye10+Ye54*Ye9
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            'ΔTc
            '=CV77-BW4
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            'ΔTe
            '=BW3-Ye46
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            'dTc/dTe
            If .DeltaTe <> 0 Then
                ' This dTc/dTe is kept for the apparent same-dTe step further down.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            '低圧
            '=AK46
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比
            '=(CX77+1)/(CW46+1)
            If (.LowPressure + 0.1D) <> 0 Then
                ' The compression ratio here uses the prepared high pressure.
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            '冷媒比容積
            '=CW47
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            '低圧飽和温度
            '=CX88
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            '低圧飽和E
            '=CW47
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            '能力比(Max)用２
            '=IF(AY46<(Cj46+CK46)*0.5,$Cu$77*Ci46,1)
            Dim tempCRMax As Decimal = 0
            ' Only when the saved enthalpy is below the rated one is Capa_calc_miniVRF consulted.
            ' It is given the outside enthalpy, the saved enthalpy, ΣΔE and the rated refrigerant
            ' volume, and its result is scaled by Qi. Otherwise the candidate ratio stays at Qi.
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                tempCRMax = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy,
                                              .SaveLowPressureSaturationEnthalpy,
                                              .SigmaDeltaE,
                                              _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                tempCRMax = _preCapacityRatioQi
            End If
            '能力比(Max)用２
            '=IF(CY47>$Cu$77,CU77,CZ47)
            If tempCRMax > _preCapacityRatioQi Then
                ' The rated-frequency ratio is the smaller of the candidate and Qi, so it never
                ' exceeds Qi.
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = tempCRMax
            End If

            '能力比(Max)
            '=IF(CZ47*表!$E$9<CU77,CZ47*表!$E$9,CU77)
            If .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                ' The max ratio is the rated ratio times ToRatedCapacitySurplusEnergy, capped at
                ' Qi. For example, 0.9 × 1.2 = 1.08 becomes 1, while 0.8 × 1.1 = 0.88 is kept. It
                ' is then multiplied by _forCalcCapacityRatio, so 1 becomes 0.8 at a ratio of 0.8.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If

            '能力比(Max)(見せかけ同一dTe)
            '	0.8
            '=Cx77
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            '高圧飽和温度
            '=(CR46-Cg26)*CE46/CC77+Cg26
            'CC77が0ならばBB24より作成
            '高圧飽和温度
            '=(CS46-Cg26)*CX77+Cg26
            If _preCapacityRatioQi <> 0 Then
                ' ΔTc is scaled by MaxHz / Qi and the indoor dry bulb is added back. For example,
                ' ΔTc 25, MaxHz 0.8, Qi 1 and an indoor temperature of 20 give 40. If Qi is 0, the
                ' temperature keeps its earlier value.
                .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _defaultInsideTemperature.HeatDB
            End If

            '高圧
            '=AS46
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            'ΔTc
            '=CS46-BW4
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            'ΔTe
            '=BW3-Ys46
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            'ΔTe(見せかけ同一dTe)
            '=+(CR46-Cg26)*AC46
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                ' When the max ratio exceeds the rated ratio, ΔTe is rebuilt from the new ΔTc
                ' using the earlier dTc/dTe, so the ratio is preserved. For example, ΔTc 20 with a
                ' ratio of 2.5 gives ΔTe 8. Otherwise the ΔTe derived from the saturation
                ' temperature stands.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            'ΔTe(見せかけ同一dTe)
            '=BW3-CZ46
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe
            'ΔTe(見せかけ同一dTe)
            '=表!$H$69*DA46+表!$H$70
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            'ΔTe(見せかけ同一dTe)
            '=表!$B$69*DA46+表!$B$70
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮比　【該当計算式なし】
            '=(CS46+1)/(CX46+1)
            If (.LowPressure + 0.1D) <> 0 Then
                ' This compression ratio uses the high pressure derived from the scaled saturation
                ' temperature.
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            End If
            'コンプCOP
            '=表!$A$77+表!$A$79*DA46+表!$A$80*DA46^2+IF($L$79="異常",CK46*表!$A$78,0)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            'コンプ入力
            '=AM85*Cx77/(Cy46+1)
            If (.CompCOP + 1) <> 0 Then
                ' Compressor input is rated capacity times the max ratio, divided by (COP + 1).
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz / (.CompCOP + 1)
            End If
            'ファン入力
            '=ロータリー式(外気6℃の時計算:ΔE(補正)・ΔE時速度比積・ΔE時速度比積計算)
            .FanInput = 0
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.FanInput = Formula_FanInput(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += unit.FanInput
            Next

            '室外入力
            '=Cy46+DA46
            .OutsideInput = .CompInput + .FanInput
            '入力比
            '=DB46/CB46
            If _resultBase1.OutsideInput <> 0 Then
                ' The input ratio compares this outside input with the rated one. For example, 6.9
                ' / 7.5 = 0.92.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            '能力比 (1回目）
            '=IF(DC46 > 表!$D$9, CAPA_R_calc(ΔE再計算にかかわる項目), Cx46)
            If .InputRatio > _parent.PiRatioH Then
                ' When the input ratio exceeds PiRatioH, CAPA_R_calc receives the temperature
                ' differences, high saturation temperature, enthalpy, the prepared compressor
                ' input and rated capacity, together with CapacityRatio and CompressionRatio,
                ' which the following lines use.
                CAPA_R_calc(_defaultInsideTemperature.HeatDB,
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
                            _parent.CalculationMode)
            Else
                ' Within the input limit, the max ratio is taken directly as the capacity ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If


            'MAXを超えた場合はMAXになる
            Dim tempLowerLimitInputRatio As Decimal = _parent.CompressionRatio
            ' The compression ratio is raised to at least the parent's CompressionRatio before COP
            ' is recomputed. For example, 1.8 with a floor of 2 becomes 2.
            If .CompressionRatio < tempLowerLimitInputRatio Then
                .CompressionRatio = tempLowerLimitInputRatio
            End If

            'コンプCOP
            '=表!$A$77+表!$A$79*DA7+表!$A$80*DA7^2+IF($L$79="異常",CK7*表!$A$78,0)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            'コンプ入力
            '=AM85*Cx46/(Cy46+1)  【E2】
            If (.CompCOP + 1) <> 0 Then
                ' Compressor input, outside input and input ratio are recomputed with the final
                ' capacity ratio; the fan input from above is reused.
                .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio / (.CompCOP + 1)
            End If
            '室外入力
            '=Cy46+DA46  【E3】
            .OutsideInput = .CompInput + .FanInput
            '入力比
            '=DB46/CB46  【E4】
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' The correction is chosen by the parent's original outside wet bulb, not by the
            ' default temperature used above.
            Dim outsideWetBulb As Decimal = MyClass._parent.OriginalOutTemp.HeatWB
            ' No correction is applied when HeatCapacityRatioIndoorAndOutdoorUnits is not 100, or
            ' when the wet bulb is below -2.5 or above 4.
            If MyClass._parent.HeatCapacityRatioIndoorAndOutdoorUnits <> 100 Then
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf outsideWetBulb < -2.5D Then
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf outsideWetBulb > 4 Then
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf outsideWetBulb < 0 Then
                ' From -2.5 up to but not including 0, and from just above 2 up to 4, half the
                ' coefficient's reduction is applied as (1 + c) / 2. For example, c = 0.8 gives
                ' 0.9.
                Dim temp As Double = MyClass.GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(MyClass._parent.OutdoorUnits)
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio * (temp + ((1 - temp) / 2))
            ElseIf outsideWetBulb > 2 Then
                Dim temp As Double = MyClass.GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(MyClass._parent.OutdoorUnits)
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio * (temp + ((1 - temp) / 2))
            Else
                ' From 0 to 2 inclusive, the full coefficient is applied, so c = 0.8 gives a
                ' factor of 0.8.
                Dim temp As Double = MyClass.GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(MyClass._parent.OutdoorUnits)
                _resultBase2.CapacityRatio_Correct1 = .CapacityRatio * (temp)
            End If

            'COP
            If .InputRatio * _resultBase1.OutsideInput <> 0 Then
                ' When the rated outside input is non-zero, InputRatio times the rated outside
                ' input equals this point's outside input. COP is the corrected capacity ratio
                ' times rated capacity over that input; for example, 0.9 × 28 / 7 = 3.6.
                .COP = _resultBase2.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity / (.InputRatio * _resultBase1.OutsideInput)
            End If
        End With
    End Sub
#End Region
End Class
