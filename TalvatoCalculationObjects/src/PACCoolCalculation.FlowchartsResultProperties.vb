' Searches for a high-side saturation temperature, chosen by the parent's CalculationMode.
' Starting from the caller's HPT, each search lowers it 0.001 per step until a pressure ratio, a
' pressure ceiling or a capacity target is met. Each step turns the temperatures into pressures
' through Formula_HighPressure and Formula_LowPressure, or through inline quadratics for Mz1bvrf.
' The F2WAY helpers clamp temperatures against _parent.MaxPressure, using
' Formula_HighPressureSaturationTemperature to turn that pressure back into a temperature. The
' read-only properties return their backing fields as they are. Every polynomial uses VB's ^,
' which works in Double, and the result is converted back to Decimal when assigned.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "Fields"

#End Region

    ''' <summary>
    ''' Returns the first stepped-down temperature whose pressure ratio (HP1+0.1)/(LP1+0.1) is at or
    ''' below dP. The low side is not free: each step derives it from the current high-side value,
    ''' so lowering HP also raises LP.
    ''' </summary>
    Private Function Flowchart_HighPressureSaturationTemperature(ByVal OT As Decimal, ByVal IT As Decimal, ByVal dTc As Decimal, ByVal dTe As Decimal, ByVal HPT As Decimal, ByVal LPT As Decimal, ByVal dP As Decimal) As Decimal
        Dim tempTe As Decimal '高圧側飽和温度から求められるTeの仮の値
        Dim tempHP1 As Decimal '高圧側飽和温度から求められるHP1の仮の値
        Dim tempLP1 As Decimal '高圧側飽和温度から求められるLP1の仮の値
        ' Starts above zero because Do Until tests before the body; a value at or below zero here
        ' would skip the search.
        Dim tempP2P1 As Decimal = 100

        Dim tempHP As Decimal
        Dim tempLP As Decimal
        Dim _tempP2P1 As Decimal
        Dim _count As Integer = 0

        ' tempLP's seed is always overwritten in the loop. For a mode matching no Case, nothing
        ' runs and HPT comes back unchanged.
        tempHP = HPT
        tempLP = LPT

        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.Normal
                Do Until tempP2P1 <= 0   'P2Q/P1Q=1.35になるまで繰り返す
                    ' The step comes before the first evaluation, so in this branch the result is
                    ' always at least 0.001 below HPT.
                    tempHP = tempHP - 0.001D

                    ' Te scales the condensing-side difference by dTe/dTc. For example, HP=49.999,
                    ' OT=35, dTc=15, dTe=10 gives Te=14.999/1.5≈9.9993, and with IT=27,
                    ' LP≈17.0007. A zero dTe or dTc makes the Decimal division throw
                    ' DivideByZeroException.
                    tempTe = (tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe

                    _tempP2P1 = Formula_HighPressure(tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)

                    ' Subtracting dP turns "ratio reaches dP" into "value crosses zero", which is
                    ' what the loop test checks.
                    tempP2P1 = (_tempP2P1 + 0.1D) / (tempLP1 + 0.1D) - dP

                    _count = _count + 1
                    ' Forcing zero ends the loop after 25001 decrements, so the result is never
                    ' lower than HPT−25.001.
                    If _count > 25000 Then tempP2P1 = 0
                Loop

            Case PACCalculation.PACCalculationModeKeys.Renewal
                ' Renewal ignores the temperature link and dP and checks only high pressure
                ' against 3.1. Because the check runs once before the loop, an HPT already at or
                ' below that limit is returned unchanged.
                _tempP2P1 = Formula_HighPressure(tempHP)
                Do Until _tempP2P1 <= 3.1
                    tempHP = tempHP - 0.001D

                    _tempP2P1 = Formula_HighPressure(tempHP)
                    _count = _count + 1
                    ' Setting the tested value to exactly 3.1 satisfies <= and stops the search
                    ' after 25001 steps.
                    If _count > 25000 Then _tempP2P1 = 3.1
                Loop

            ' These modes repeat the Normal ratio search step for step. Mz1bvrf is the only one
            ' that swaps in its own pressure curves.
            Case PACCalculation.PACCalculationModeKeys.MiniVRF, PACCalculation.PACCalculationModeKeys.Nor6N3way,
                 PACCalculation.PACCalculationModeKeys.Ren6N3way, PACCalculation.PACCalculationModeKeys.NorF2way,
                 PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Oce7capa2way,
                 PACCalculation.PACCalculationModeKeys.A2W6N3Way, PACCalculation.PACCalculationModeKeys.Mini2fanb,
                 PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.Eu7capa2way,
                 PACCalculation.PACCalculationModeKeys.KanF2way, PACCalculation.PACCalculationModeKeys.G1fanb,
                 PACCalculation.PACCalculationModeKeys.Eu7b3way, PACCalculation.PACCalculationModeKeys.Eu7capa3way,
                 PACCalculation.PACCalculationModeKeys.R32mini,
                 PACCalculation.PACCalculationModeKeys.Ux5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5vrf,
                 PACCalculation.PACCalculationModeKeys.Ulr5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5yvrf, PACCalculation.PACCalculationModeKeys.Asia7b2way,
                 PACCalculation.PACCalculationModeKeys.Asia7c2wayHE, PACCalculation.PACCalculationModeKeys.Asia7c2waySS,
                 PACCalculation.PACCalculationModeKeys.Uxkr5vrf, PACCalculation.PACCalculationModeKeys.Ux6vrf,
                 PACCalculation.PACCalculationModeKeys.Mz1bvrf,
                 PACCalculation.PACCalculationModeKeys.R32UL6mini, PACCalculation.PACCalculationModeKeys.Uxp6vrf

                Do Until tempP2P1 <= 0   'P2Q/P1Q=1.35になるまで繰り返す
                    tempHP = tempHP - 0.001D

                    tempTe = (tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe

                    If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Mz1bvrf Then
                        ' Quadratics in temperature replace the shared formulas for this mode
                        ' only. The same coefficients reappear in
                        ' Calculation_CompressionRatioUnder130Percent, so a change to one should
                        ' be matched in the other.
                        tempHP1 = 0.000497087 * tempHP ^ 2 + 0.018507726 * tempHP + 0.767150948
                        tempLP1 = 0.000365445 * tempLP ^ 2 + 0.0247574 * tempLP + 0.695684778
                    Else
                        tempHP1 = Formula_HighPressure(tempHP)
                        tempLP1 = Formula_LowPressure(tempLP)
                    End If

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D) - dP

                    _count = _count + 1
                    If _count > 25000 Then tempP2P1 = 0
                Loop
        End Select

        ' Returns the temperature, not the ratio; callers get the HP value at which the loop
        ' stopped.
        Return tempHP
    End Function

    ''' <summary>
    ''' Lowers HPT in 0.001 steps until Formula_HighPressure of it is at or below a mode-specific
    ''' ceiling, then returns that temperature.
    ''' </summary>
    Private Function Flowchart_HighPressureSaturationTemperature2(ByVal OT As Decimal, ByVal IT As Decimal, ByVal dTc As Decimal, ByVal dTe As Decimal, ByVal HPT As Decimal, ByVal LPT As Decimal) As Decimal
        Dim tempTe As Decimal '高圧側飽和温度から求められるTeの仮の値
        Dim tempHP1 As Decimal '高圧側飽和温度から求められるHP1の仮の値
        Dim tempLP1 As Decimal '高圧側飽和温度から求められるLP1の仮の値
        Dim tempP2P1 As Decimal = 100

        Dim _tempHP As Decimal
        Dim _tempP2P1 As Decimal
        Dim _count As Integer = 0

        _tempHP = HPT
        ' Evaluated before the loop, so an HPT already under the ceiling is returned without any
        ' step.
        _tempP2P1 = Formula_HighPressure(_tempHP)
        ' Modes not listed below keep 0 as the ceiling. The search then runs until the formula
        ' drops to zero or the 25001-step cap hits, giving at least HPT−25.001.
        Dim _HPmax As Decimal = 0

        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.Normal
                _HPmax = 3.5
            Case PACCalculation.PACCalculationModeKeys.Renewal
                _HPmax = 3.1
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                _HPmax = 3.3
            Case PACCalculation.PACCalculationModeKeys.Nor6N3way, PACCalculation.PACCalculationModeKeys.Ren6N3way,
                 PACCalculation.PACCalculationModeKeys.A2W6N3Way
                ' The 3way modes read their ceiling from the parent rather than a fixed constant,
                ' so it changes with _parent.MaxPressure.
                _HPmax = _parent.MaxPressure
        End Select

        Do Until _tempP2P1 <= _HPmax
            _tempHP = _tempHP - 0.001D

            _tempP2P1 = Formula_HighPressure(_tempHP)
            _count = _count + 1
            ' Assigning the ceiling itself satisfies <= and ends the loop.
            If _count > 25000 Then _tempP2P1 = _HPmax
        Loop

        Return _tempHP
    End Function

    ''' <summary>
    ''' [運転点での圧縮比が130%を上回った場合]の否定計算に使用
    ''' </summary>
    ''' <param name="OT">外気温度（加重平均）</param>
    ''' <param name="IT">室内温度（加重平均）</param>
    ''' <param name="dTc">過渡特性への補正値::Tc-To(℃)</param>
    ''' <param name="dTe">過渡特性への補正値::Ti-Te(℃)</param>
    ''' <param name="Std_dTe">STD時の過渡特性への補正値(℃)</param>
    ''' <param name="HPT">高圧側飽和温度</param>
    ''' <param name="LPT">低圧側飽和温度</param>
    ''' <param name="InputTGT">入力目標値</param>
    ''' <param name="Std_Capa">STD時のBF能力</param>
    ''' <remarks>2012.4.24 R22対応</remarks>
    Private Function Calculation_CompressionRatioUnder130Percent(ByVal OT As Decimal, ByVal IT As Decimal, ByVal dTc As Decimal, ByVal dTe As Decimal,
                                                                 ByVal Std_dTe As Decimal, ByVal HPT As Decimal, ByVal LPT As Decimal, ByVal InputTGT As Decimal, ByVal Std_Capa As Decimal)

        ' Steps HP down and, at each step, converts the pressure ratio into CompCOP and then into
        ' capa until capa reaches InputTGT or less. It returns the ratio tempP2P1 from the last
        ' step, not the temperature. Worked example: tempTe=10, Std_dTe=8, Std_Capa=100,
        ' CompCOP=2.5 gives capa=10/8×100/2.5=50.
        Dim tempTe As Decimal
        Dim tempHP1 As Decimal
        Dim tempLP1 As Decimal
        Dim tempP2P1 As Decimal
        Dim CompCOP As Decimal
        ' Because capa starts at 100, an InputTGT of 100 or more skips every capa-driven loop, and
        ' the function returns tempP2P1's default of 0.
        Dim capa As Decimal = 100
        Dim _tempHP As Decimal
        Dim tempLP As Decimal
        Dim _count As Integer = 0

        _tempHP = HPT
        tempLP = LPT

        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.Normal
                Do Until capa <= InputTGT

                    '圧縮比<2.1の場合
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe
                    tempHP1 = Formula_HighPressure(_tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)
                    ' Only Normal takes CompCOP from Formula_CompCOP; every other branch computes
                    ' it with inline piecewise polynomials.
                    CompCOP = Formula_CompCOP(tempP2P1, PACCalculation.PACCalculationModeKeys.Normal)

                    ' A CompCOP or Std_dTe of zero makes this Decimal division throw.
                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    If _count > 25000 Then
                        tempP2P1 = 0
                    End If

                Loop

            Case PACCalculation.PACCalculationModeKeys.Renewal
                ' The first ratio is computed from HPT itself, so if HPT is already at or below
                ' 3.1 on the high side, this initial ratio is what gets returned.
                tempTe = (_tempHP - OT) / (dTc / dTe)
                tempLP = IT - tempTe

                tempHP1 = Formula_HighPressure(_tempHP)
                tempLP1 = Formula_LowPressure(tempLP)
                tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)

                tempHP1 = Formula_HighPressure(_tempHP)

                ' This branch stops on high pressure reaching 3.1, not on capa, so InputTGT does
                ' not decide when it ends.
                Do Until tempHP1 <= 3.1D
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe

                    tempHP1 = Formula_HighPressure(_tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)
                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)

                    ' CompCOP switches at a ratio of 4: a sixth-degree fit up to and including 4,
                    ' a quadratic above.
                    If tempP2P1 <= 4 Then
                        CompCOP = 0.144837811 * tempP2P1 ^ 6 - 2.86484088 * tempP2P1 ^ 5 + 23.6629394 * tempP2P1 ^ 4 - 104.804782 * tempP2P1 ^ 3 + 263.977262 * tempP2P1 ^ 2 - 362.535656 * tempP2P1 + 218.966178
                    Else
                        CompCOP = 0.039708513 * tempP2P1 ^ 2 - 0.943384012 * tempP2P1 + 5.46298886
                    End If

                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    ' Forcing 3.1 ends this loop after 25001 steps.
                    If _count > 25000 Then tempHP1 = 3.1

                Loop

            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                Do Until capa <= InputTGT

                    '圧縮比<2.1の場合
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe
                    tempHP1 = Formula_HighPressure(_tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)
                    ' MiniVRF uses two quartic fits that meet at a ratio of 3.5; exactly 3.5 takes
                    ' the first.
                    If tempP2P1 <= 3.5 Then
                        CompCOP = -0.5704 * tempP2P1 ^ 4 + 5.5545 * tempP2P1 ^ 3 - 19.182 * tempP2P1 ^ 2 + 24.733 * tempP2P1 - 2.0523
                    Else
                        CompCOP = 0.0079 * tempP2P1 ^ 4 - 0.1909 * tempP2P1 ^ 3 + 1.7775 * tempP2P1 ^ 2 - 7.8917 * tempP2P1 + 14.884
                    End If
                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    If _count > 25000 Then
                        tempP2P1 = 0
                    End If

                Loop

            Case PACCalculation.PACCalculationModeKeys.Nor6N3way,
                 PACCalculation.PACCalculationModeKeys.Ren6N3way, PACCalculation.PACCalculationModeKeys.NorF2way,
                 PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Oce7capa2way,
                 PACCalculation.PACCalculationModeKeys.A2W6N3Way, PACCalculation.PACCalculationModeKeys.Mini2fanb,
                 PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.Eu7capa2way,
                 PACCalculation.PACCalculationModeKeys.KanF2way, PACCalculation.PACCalculationModeKeys.Eu7b3way,
                 PACCalculation.PACCalculationModeKeys.Eu7capa3way,
                 PACCalculation.PACCalculationModeKeys.Ux5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5vrf,
                 PACCalculation.PACCalculationModeKeys.Ulr5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5yvrf,
                 PACCalculation.PACCalculationModeKeys.Asia7b2way,
                 PACCalculation.PACCalculationModeKeys.Asia7c2wayHE, PACCalculation.PACCalculationModeKeys.Asia7c2waySS,
                 PACCalculation.PACCalculationModeKeys.Uxkr5vrf, PACCalculation.PACCalculationModeKeys.Mz1bvrf
                ' The sixth-degree fit is the same one Renewal uses, but here it holds up to a
                ' ratio of 4.3, with a different quadratic above that.
                Do Until capa <= InputTGT

                    '圧縮比<2.1の場合
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe
                    ' Mz1bvrf takes the same inline quadratics as in
                    ' Flowchart_HighPressureSaturationTemperature; the rest of the step is shared
                    ' with the group.
                    If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Mz1bvrf Then
                        tempHP1 = 0.000497087 * _tempHP ^ 2 + 0.018507726 * _tempHP + 0.767150948
                        tempLP1 = 0.000365445 * tempLP ^ 2 + 0.0247574 * tempLP + 0.695684778
                    Else
                        tempHP1 = Formula_HighPressure(_tempHP)
                        tempLP1 = Formula_LowPressure(tempLP)
                    End If

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)
                    If tempP2P1 <= 4.3 Then
                        CompCOP = 0.144837811 * tempP2P1 ^ 6 - 2.86484088 * tempP2P1 ^ 5 + 23.6629394 * tempP2P1 ^ 4 - 104.804782 * tempP2P1 ^ 3 + 263.977262 * tempP2P1 ^ 2 - 362.535656 * tempP2P1 + 218.966178
                    Else
                        CompCOP = 0.036916746203 * tempP2P1 ^ 2 - 0.802627194565 * tempP2P1 + 4.939607565093
                    End If
                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    If _count > 25000 Then
                        tempP2P1 = 0
                    End If

                Loop

            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf
                Do Until capa <= InputTGT

                    '圧縮比<2.1の場合
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe
                    tempHP1 = Formula_HighPressure(_tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)
                    ' Ux6vrf and Uxp6vrf use two cubic fits split at a ratio of 3.85.
                    If tempP2P1 <= 3.85 Then
                        CompCOP = -0.0530669024325052 * tempP2P1 ^ 3 + 1.36558983338465 * tempP2P1 ^ 2 - 8.71644544379397 * tempP2P1 + 19.0911535913191
                    Else
                        CompCOP = 0.00209677076275565 * tempP2P1 ^ 3 - 0.0339416909346541 * tempP2P1 ^ 2 - 0.118664483114978 * tempP2P1 + 3.583895217727
                    End If
                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    If _count > 25000 Then
                        tempP2P1 = 0
                    End If

                Loop

            Case PACCalculation.PACCalculationModeKeys.G1fanb
                Do Until capa <= InputTGT

                    '圧縮比<2.1の場合
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe
                    tempHP1 = Formula_HighPressure(_tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)
                    ' G1fanb uses its own sixth-degree fit up to 3.4 and a cubic above.
                    If tempP2P1 <= 3.4 Then
                        CompCOP = 0.0728331931479326 * tempP2P1 ^ 6 - 2.09865424981879 * tempP2P1 ^ 5 + 21.7019506330221 * tempP2P1 ^ 4 - 110.314976362362 * tempP2P1 ^ 3 + 299.61602780658 * tempP2P1 ^ 2 - 420.902217748568D * tempP2P1 + 247.233196102758
                    Else
                        CompCOP = -0.0064 * tempP2P1 ^ 3 + 0.1722 * tempP2P1 ^ 2 - 1.667 * tempP2P1 + 6.9202
                    End If
                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    If _count > 25000 Then
                        tempP2P1 = 0
                    End If

                Loop
                'R32 2016.04.14
            Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
                Do Until capa <= InputTGT

                    '圧縮比<2.1の場合
                    _tempHP = _tempHP - 0.001

                    tempTe = (_tempHP - OT) / (dTc / dTe)
                    tempLP = IT - tempTe
                    tempHP1 = Formula_HighPressure(_tempHP)
                    tempLP1 = Formula_LowPressure(tempLP)

                    tempP2P1 = (tempHP1 + 0.1D) / (tempLP1 + 0.1D)
                    ' The R32 modes use separate sixth-degree and cubic fits, also split at 3.4.
                    If tempP2P1 <= 3.4 Then
                        CompCOP = 0.00665 * tempP2P1 ^ 6 - 0.211615 * tempP2P1 ^ 5 + 2.66286 * tempP2P1 ^ 4 - 17.078659 * tempP2P1 ^ 3 + 59.528777 * tempP2P1 ^ 2 - 108.716003D * tempP2P1 + 86.063415
                    Else
                        CompCOP = -0.00618 * tempP2P1 ^ 3 + 0.177609 * tempP2P1 ^ 2 - 1.77592 * tempP2P1 + 7.527207
                    End If
                    capa = tempTe / Std_dTe * Std_Capa / CompCOP

                    _count = _count + 1
                    If _count > 25000 Then
                        tempP2P1 = 0
                    End If

                Loop
        End Select

        ' For a mode that matches no Case, tempP2P1 is still 0 here.
        Return tempP2P1
    End Function

    ''' <summary>
    ''' F2WAY時の高圧側飽和温度の算出に使用する
    ''' </summary>
    ''' <param name="HP">高圧</param>
    ''' <param name="HPT">高圧側飽和温度</param>
    ''' <returns>高圧側飽和温度</returns>
    Private Function Flowchart_HighPressureSaturationTemperature_F2WAY(ByVal HP As Decimal, ByVal HPT As Decimal) As Decimal

        ' Only a pressure strictly above _parent.MaxPressure is clamped: its temperature is
        ' replaced by the one computed for MaxPressure. An equal pressure passes HPT through.
        Dim result As Decimal = 0
        Dim P2max As Decimal = _parent.MaxPressure

        If HP > P2max Then
            result = Formula_HighPressureSaturationTemperature(P2max)
        Else
            result = HPT
        End If

        Return result
    End Function

    ''' <summary>
    ''' F2WAY時の低圧側飽和温度の算出に使用する
    ''' </summary>
    ''' <param name="HP">高圧</param>
    ''' <param name="HPT">高圧側飽和温度</param>
    ''' <param name="LPT">低圧側飽和温度</param>
    ''' <param name="HPTA">HPT1AまたはHPT2A</param>
    ''' <returns>低圧側飽和温度</returns>
    Private Function Flowchart_LowPressureSaturationTemperature_F2WAY(ByVal HP As Decimal, ByVal HPT As Decimal, ByVal LPT As Decimal, ByVal HPTA As Decimal) As Decimal

        ' Above the pressure limit, LPT is scaled by HPT/HPTA. For example, HPT=45, HPTA=50,
        ' LPT=10 gives 9. A zero HPTA throws only in that branch.
        Dim result As Decimal = 0
        Dim P2max As Decimal = _parent.MaxPressure

        If HP > P2max Then
            result = HPT / HPTA * LPT
        Else
            result = LPT
        End If

        Return result
    End Function

    Public ReadOnly Property ResultBase1 As PACCalculationCoolResultBase1
        Get
            Return _resultBase1
        End Get
    End Property

    Public ReadOnly Property ResultBase2 As PACCalculationCoolResultBase2
        Get
            Return _resultBase2
        End Get
    End Property

    ''' <summary>
    ''' Has the same type as ResultBase2 but reads the separate field _result.
    ''' </summary>
    Public ReadOnly Property ResultFinal As PACCalculationCoolResultBase2
        Get
            Return _result
        End Get
    End Property

    ''' <summary>
    ''' These Pre* properties only return stored fields; they compute nothing on read.
    ''' </summary>
    Public ReadOnly Property PreCapacityRatioQi As Decimal
        Get
            Return _preCapacityRatioQi
        End Get
    End Property

    Public ReadOnly Property PreCapacity As Decimal
        Get
            Return _preCapacity
        End Get
    End Property

    Public ReadOnly Property PreHighPressureSaturationTemperature As Decimal
        Get
            Return _preHighPressureSaturationTemperature
        End Get
    End Property

    Public ReadOnly Property PreLowPressureSaturationTemperature As Decimal
        Get
            Return _preLowPressureSaturationTemperature
        End Get
    End Property

    Public ReadOnly Property PreHighPressure As Decimal
        Get
            Return _preHighPressure
        End Get
    End Property

    Public ReadOnly Property PreLowPressure As Decimal
        Get
            Return _preLowPressure
        End Get
    End Property

    Public ReadOnly Property PreOutsideInput As Decimal
        Get
            Return _preOutsideInput
        End Get
    End Property

    Public ReadOnly Property PreCompInput As Decimal
        Get
            Return _preCompInput
        End Get
    End Property

    Public ReadOnly Property PreHighPressure_Ratio2point1 As Decimal
        Get
            Return _preHighPressure_Ratio2point1
        End Get
    End Property

    ''' <summary>
    ''' The one property here with a setter, and both accessors are private.
    ''' </summary>
    Private Property BeforeRevisionCapacityRatio As Decimal
        Get
            Return _beforeRevisionCapacityRatio
        End Get
        Set(ByVal value As Decimal)
            _beforeRevisionCapacityRatio = value
        End Set
    End Property

    ''' <summary>
    ''' Converts a pressure to a saturation temperature with a polynomial chosen by mode. In Case
    ''' Else, highPressure=2 gives 7.0214−36.1570+89.6055−25.8748≈34.595.
    ''' </summary>
    Private Function Formula_HighPressureSaturationTemperature(highPressure As Decimal) As Decimal
        Dim result As Decimal
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
                ' Exactly 1.1 takes the cubic; below it the fifth-degree fit applies. Mz1bvrf uses
                ' identical pieces.
                If highPressure >= 1.1 Then
                    result = 0.59 * highPressure ^ 3 - 7.16 * highPressure ^ 2 + 40.6D * highPressure - 23.92
                Else
                    result = 14.621866 * highPressure ^ 5 - 73.357854 * highPressure ^ 4 + 147.391767 * highPressure ^ 3 - 160.57568 * highPressure ^ 2 + 130.13948D * highPressure - 48.310521
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf
                ' Ux6vrf uses four cubics on [0,0.3), [0.3,1.0), [1.0,1.9) and 1.9 upward. A
                ' negative pressure fails every range test and falls to the last cubic.
                If highPressure >= 0.0 AndAlso highPressure < 0.3 Then
                    result = 428.93 * highPressure ^ 3 - 363.35 * highPressure ^ 2 _
                            + 174.26 * highPressure - 51.38
                ElseIf highPressure >= 0.3 AndAlso highPressure < 1.0 Then
                    result = 18.85 * highPressure ^ 3 - 59.27 * highPressure ^ 2 _
                            + 93.85 * highPressure - 43.55
                ElseIf highPressure >= 1.0 AndAlso highPressure < 1.9 Then
                    result = 2.27 * highPressure ^ 3 - 15.78 * highPressure ^ 2 _
                            + 55.01 * highPressure - 31.66
                Else
                    result = 0.33 * highPressure ^ 3 - 4.8 * highPressure ^ 2 _
                            + 33.85 * highPressure - 17.77
                End If
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                If highPressure >= 1.1 Then
                    result = 0.59 * highPressure ^ 3 - 7.16 * highPressure ^ 2 + 40.6D * highPressure - 23.92
                Else
                    result = 14.621866 * highPressure ^ 5 - 73.357854 * highPressure ^ 4 + 147.391767 * highPressure ^ 3 - 160.57568 * highPressure ^ 2 + 130.13948D * highPressure - 48.310521
                End If
            Case Else
                result = 0.877680801 * highPressure ^ 3 - 9.03924734 * highPressure ^ 2 + 44.8027676 * highPressure - 25.8748493
        End Select
        Return result
    End Function
End Class
