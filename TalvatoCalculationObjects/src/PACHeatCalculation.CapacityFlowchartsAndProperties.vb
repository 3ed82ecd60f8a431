Imports Talvato.CalculationObjects.PACCalculation

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "戻り値用メンバー変数宣言(標準条件、設定条件での計算結果)"
#End Region

#Region "基本能力算出用メンバー変数宣言"
#End Region


    ''' <summary>
    ''' Capa_calc
    ''' </summary>
    ''' <param name="Elp">Elp</param>
    ''' <param name="Std_Elp">Std_Elp</param>
    ''' <param name="Std_Vr">Std_Vr</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Capa_calc(Elp As [Decimal], Std_Elp As [Decimal], Std_Vr As [Decimal]) As [Decimal]
        ' Advances Elp by 0.01 per pass. Each pass turns the new Elp into Tc, Tc into Pk and Pk
        ' into capa_R through fixed polynomials. The loop ends on the first pass where Dif, the
        ' share of the original gap still left, is no longer above capa_Ratio, and that pass's
        ' capa_Ratio is returned. Elp is passed by value, so the caller's variable is unchanged.
        Dim capa_R As [Decimal]
        Dim Tc As [Decimal]
        Dim Pk As [Decimal]
        ' dE is fixed from the starting Elp and never updated, so Dif always measures against the
        ' original gap. Std_Elp must differ from Elp: a zero dE makes the double division
        ' infinite, and the Decimal constructor then throws OverflowException.
        Dim dE As [Decimal] = Std_Elp - Elp
        ' The starting values 100 and 1 make the While test true, so at least one pass always
        ' runs.
        Dim Dif As [Decimal] = New [Decimal](100)
        Dim capa_Ratio As [Decimal] = [Decimal].One
        Dim count As Integer = 0
        While Dif > capa_Ratio
            ' Dif uses Elp plus 0.01 before Elp itself is advanced, so it already reflects the
            ' step taken on this pass. Example: Elp 0 and Std_Elp 10 give Dif 0.999 on the first
            ' pass and 0.998 on the second, falling by 0.001 per pass.
            Dif = New [Decimal]((CDbl(Std_Elp) - (CDbl(Elp) + CDbl(0.01))) / CDbl(dE))
            Elp = New [Decimal](CDbl(Elp) + CDbl(0.01))
            Tc = New [Decimal](4.212E-06 * (CDbl(Elp) ^ 3) - 0.004427395 * (CDbl(Elp) ^ 2) + 0.678701684 * CDbl(Elp) - 6.07886029)
            Pk = New [Decimal](1.39984196792812E-06 * (CDbl(Tc) ^ 3) + 0.000301811 * (CDbl(Tc) ^ 2) + 0.025363933 * CDbl(Tc) + 0.69469404)
            capa_R = New [Decimal](17.50001185 * (CDbl(Pk) ^ 6) - 44.8901791 * (CDbl(Pk) ^ 5) + 46.8853003 * (CDbl(Pk) ^ 4) - 25.9104529 * (CDbl(Pk) ^ 3) + 8.34195462 * (CDbl(Pk) ^ 2) - 1.673695256 * CDbl(Pk) + 0.234621551)
            ' Equal to Std_Vr / capa_R; a zero capa_R or Std_Vr throws DivideByZeroException.
            capa_Ratio = [Decimal].Divide([Decimal].One, (capa_R / Std_Vr))
            count += 1
            ''ループに入ったら
            If count > 50000 Then
                ' After 50,000 passes, with Elp raised by 500 in total, Dif is forced to zero. The
                ' While test then fails whenever capa_Ratio is positive, and the ratio from this
                ' last pass is returned.
                Dif = 0
            End If
        End While
        Return capa_Ratio
    End Function

    ''' <summary>
    ''' Capa_calc_miniVRF
    ''' </summary>
    ''' <param name="Eair">Eair</param>
    ''' <param name="Elp">Elp</param>
    ''' <param name="ratioE">ratioE</param>
    ''' <param name="Std_Vr">Std_Vr</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Capa_calc_miniVRF(Eair As [Decimal], Elp As [Decimal], ratioE As [Decimal], Std_Vr As [Decimal]) As [Decimal]
        ' Uses the same stepping scheme as Capa_calc, with two differences. The gap fraction is
        ' (Eair − Elp − 0.01) / ratioE, using the caller's ratioE rather than a span computed from
        ' the start. The Tc-to-Pk and Pk-to-capa_R fits depend on _parent.CalculationMode.
        ' Example: Eair 10, Elp 0 and ratioE 5 give a first Dif of 9.99 / 5 = 1.998, falling 0.002
        ' per pass. A ratioE of zero makes the Decimal constructor throw OverflowException.
        Dim capa_R As [Decimal]
        Dim Tc As [Decimal]
        Dim Pk As [Decimal]
        Dim Dif As [Decimal] = New [Decimal](100)
        Dim capa_Ratio As [Decimal] = [Decimal].One
        Dim count As Integer = 0
        While Dif > capa_Ratio
            Dif = New [Decimal]((CDbl(Eair) - (CDbl(Elp) + CDbl(0.01))) / CDbl(ratioE))
            Elp = New [Decimal](CDbl(Elp) + CDbl(0.01))
            Tc = New [Decimal](4.212E-06 * (CDbl(Elp) ^ 3) - 0.004427395 * (CDbl(Elp) ^ 2) + 0.678701684 * CDbl(Elp) - 6.07886029)
            ' The R32 modes hand both steps to Formula_LowPressure and
            ' Formula_RefrigerantRatioCapacity; the other cases compute them inline.
            Select Case _parent.CalculationMode
                Case PACCalculationModeKeys.R32mini, PACCalculationModeKeys.R32UL6mini
                    Pk = Formula_LowPressure(Tc)
                    capa_R = Formula_RefrigerantRatioCapacity(Pk)
                Case PACCalculationModeKeys.Ux6vrf, PACCalculationModeKeys.Uxp6vrf
                    ' Pk comes from three quadratics in Tc, split at -20.3 and 9.8. These
                    ' coefficients match the ones CAPA_R_calc uses for Pet in the same modes, so
                    ' both methods give the same pressure for the same temperature.
                    If CDbl(Tc) < -20.3 Then
                        Pk = New [Decimal](0.0001607 * (CDbl(Tc) ^ 2) + 0.021017 * CDbl(Tc) + 0.65879)
                    ElseIf CDbl(Tc) >= -20.3 And CDbl(Tc) < 9.8 Then
                        Pk = New [Decimal](0.0002931 * (CDbl(Tc) ^ 2) + 0.026163 * CDbl(Tc) + 0.71263)
                    Else
                        Pk = New [Decimal](0.0004313 * (CDbl(Tc) ^ 2) + 0.023714 * CDbl(Tc) + 0.72628)
                    End If
                    ' This sixth-degree fit belongs only to the Ux6vrf and Uxp6vrf modes; its
                    ' coefficients differ from those in the Case Else branch.
                    capa_R = New [Decimal](0.8704028 * (CDbl(Pk) ^ 6) - 4.2694847 * (CDbl(Pk) ^ 5) + 8.4134266 * (CDbl(Pk) ^ 4) - 8.5614406 * (CDbl(Pk) ^ 3) +
                                             4.8444686 * (CDbl(Pk) ^ 2) - 1.558261048 * CDbl(Pk) + 0.295279542)
                Case Else
                    ' Repeats exactly the Tc-to-Pk and Pk-to-capa_R fits of Capa_calc, so for
                    ' these modes the two methods differ only in how Dif is formed.
                    Pk = New [Decimal](1.39984196792812E-06 * (CDbl(Tc) ^ 3) + 0.000301811 * (CDbl(Tc) ^ 2) + 0.025363933 * CDbl(Tc) + 0.69469404)
                    capa_R = New [Decimal](17.50001185 * (CDbl(Pk) ^ 6) - 44.8901791 * (CDbl(Pk) ^ 5) + 46.8853003 * (CDbl(Pk) ^ 4) - 25.9104529 * (CDbl(Pk) ^ 3) + 8.34195462 * (CDbl(Pk) ^ 2) - 1.673695256 * CDbl(Pk) + 0.234621551)
            End Select
            capa_Ratio = [Decimal].Divide([Decimal].One, (capa_R / Std_Vr))
            count += 1
            ''ループに入ったら
            If count > 50000 Then
                ' Applies the same 50,000-pass cap as Capa_calc.
                Dif = 0
            End If
        End While
        Return capa_Ratio
    End Function

    ''' <summary>
    ''' CAPA_R
    ''' </summary>
    ''' <param name="IT">IT</param>
    ''' <param name="OT">OT</param>
    ''' <param name="dTc">dTc</param>
    ''' <param name="dTe">dTe</param>
    ''' <param name="Std_dTc">Std_dTc</param>
    ''' <param name="HPT">HPT</param>
    ''' <param name="LPT">LPT</param>
    ''' <param name="InputTGT">InputTGT</param>
    ''' <param name="Std_Capa">Std_Capa</param>
    ''' <param name="capacityRatio">capacityRatio</param>
    ''' <param name="compressionRatio">compressionRatio</param>
    ''' <param name="CalculationMode">CalculationMode</param>
    ''' <remarks></remarks>
    Public Sub CAPA_R_calc(IT As [Decimal], OT As [Decimal], dTc As [Decimal], dTe As [Decimal], Std_dTc As [Decimal], HPT As [Decimal], LPT As [Decimal], InputTGT As [Decimal], Std_Capa As [Decimal], ByRef capacityRatio As [Decimal], ByRef compressionRatio As [Decimal], CalculationMode As PACCalculation.PACCalculationModeKeys)
        ' Lowers a trial high value, starting at HPT, by 0.001 per pass. Each pass derives Hci,
        ' TC, a trial low value and _KW_dif, then converts the trial values to pressures Pk and
        ' Pet by mode. Those pressures give a compression ratio, which a mode-specific curve maps
        ' to _Capa_Ratio. The loop stops on the first pass where dif no longer exceeds InputTGT,
        ' and the last pass's values leave through the ByRef arguments.
        Dim dif As [Decimal] = New [Decimal](100)
        Dim count As Integer = 0
        Dim Pk As [Decimal]
        Dim Pet As [Decimal]
        Dim Hci As [Decimal]
        Dim TC As [Decimal]
        Dim _KW_dif As [Decimal]
        Dim _Pre_Hpt As [Decimal]
        Dim _Pre_Lpt As [Decimal]
        Dim _Capa_Ratio As [Decimal]
        Dim _Comp_Ratio As [Decimal]
        ' Working copies, so HPT and LPT themselves are never changed.
        _Pre_Hpt = HPT
        _Pre_Lpt = LPT
        ' dif starts at 100, so an InputTGT of 100 or more skips the loop entirely. Both outputs
        ' then come back as zero, the default value of the Decimal locals.
        While dif > InputTGT
            _Pre_Hpt -= 0.001
            ' Example: IT 20, dTc 10, dTe 5, OT 7, Std_dTc 15 and HPT 50. The first pass gives Hci
            ' 29.999, TC 29.999 / 2 = 14.9995, _Pre_Lpt -7.9995 and _KW_dif about 2.0. As _Pre_Hpt
            ' falls, Hci, TC and _KW_dif fall linearly while _Pre_Lpt rises. A zero dTe, dTc or
            ' Std_dTc throws DivideByZeroException.
            Hci = _Pre_Hpt - IT
            TC = Hci / (dTc / dTe)
            _Pre_Lpt = OT - TC
            _KW_dif = (Hci / Std_dTc)
            Select Case CalculationMode
                Case PACCalculationModeKeys.R32mini, PACCalculationModeKeys.R32UL6mini
                    Pk = Formula_HighPressure(_Pre_Hpt)
                    Pet = Formula_LowPressure(_Pre_Lpt)
                Case PACCalculationModeKeys.Ux6vrf, PACCalculationModeKeys.Uxp6vrf
                    ' The high-pressure quadratic switches at 31.5. Its lower piece uses the same
                    ' coefficients as the top Pet piece below, which is split at -20.3 and 9.8.
                    If CDbl(_Pre_Hpt) < 31.5 Then
                        Pk = New [Decimal](0.0004313 * (CDbl(_Pre_Hpt) ^ 2) + 0.023714 * CDbl(_Pre_Hpt) + 0.72628)
                    Else
                        Pk = New [Decimal](0.0006364 * (CDbl(_Pre_Hpt) ^ 2) + 0.0093113 * CDbl(_Pre_Hpt) + 0.98365)
                    End If
                    If CDbl(_Pre_Lpt) < -20.3 Then
                        Pet = New [Decimal](0.0001607 * (CDbl(_Pre_Lpt) ^ 2) + 0.021017 * CDbl(_Pre_Lpt) + 0.65879)
                    ElseIf CDbl(_Pre_Lpt) >= -20.3 And CDbl(_Pre_Lpt) < 9.8 Then
                        Pet = New [Decimal](0.0002931 * (CDbl(_Pre_Lpt) ^ 2) + 0.026163 * CDbl(_Pre_Lpt) + 0.71263)
                    Else
                        Pet = New [Decimal](0.0004313 * (CDbl(_Pre_Lpt) ^ 2) + 0.023714 * CDbl(_Pre_Lpt) + 0.72628)
                    End If
                Case Else
                    ' Pk is a quadratic in the trial high value. Pet is the same cubic that
                    ' Capa_calc uses to get Pk from Tc.
                    Pk = New [Decimal](0.000497087 * (CDbl(_Pre_Hpt) ^ 2) + 0.018507726 * CDbl(_Pre_Hpt) + 0.767150948)
                    Pet = New [Decimal](1.39984196792812E-06 * (CDbl(_Pre_Lpt) ^ 3) + 0.000301811 * (CDbl(_Pre_Lpt) ^ 2) + 0.025363933 * CDbl(_Pre_Lpt) + 0.69469404)
            End Select
            ' Adds 0.1 to both pressures before dividing. If Pet is -0.1, the double result is
            ' infinite and the Decimal constructor throws OverflowException. Example: Pk 2.9 and
            ' Pet 0.5 give 3.0 / 0.6 = 5.
            _Comp_Ratio = New [Decimal]((CDbl(Pk) + 0.1) / (CDbl(Pet) + 0.1))
            ' 容量比を求める場合
            Select Case CalculationMode
                ' The quartic applies up to a ratio of 7.8; above that _Capa_Ratio is fixed at
                ' 1.12. For example, a ratio of 8 gives dif = _KW_dif * Std_Capa / 2.12.
                Case PACCalculationModeKeys.MiniVRF
                    If CDbl(_Comp_Ratio) <= 7.8 Then
                        _Capa_Ratio = New [Decimal](0.0079 * (CDbl(_Comp_Ratio) ^ 4) - 0.1909 * (CDbl(_Comp_Ratio) ^ 3) + 1.7775 * (CDbl(_Comp_Ratio) ^ 2) -
                            7.8917 * CDbl(_Comp_Ratio) + 15.884)
                    Else
                        _Capa_Ratio = 1.12D
                    End If
                Case PACCalculationModeKeys.Ren6N3way, PACCalculationModeKeys.NorF2way, PACCalculationModeKeys.Oce7b2way, PACCalculationModeKeys.Oce7capa2way,
                    PACCalculationModeKeys.A2W6N3Way, PACCalculationModeKeys.Mini2fanb, PACCalculationModeKeys.Eu7b2way, PACCalculationModeKeys.Eu7capa2way, PACCalculationModeKeys.KanF2way,
                    PACCalculationModeKeys.Eu7b3way, PACCalculationModeKeys.Eu7capa3way, PACCalculationModeKeys.Ux5vrf, PACCalculationModeKeys.Uxpr5vrf, PACCalculationModeKeys.Ulr5vrf,
                     PACCalculationModeKeys.Uxpr5yvrf, PACCalculationModeKeys.Uxkr5vrf, PACCalculationModeKeys.Mz1bvrf
                    ' These modes share the sixth-degree polynomial of the Case Else branch.
                    ' However, they switch at 4.3 instead of 4 and use their own quadratic above
                    ' the break.
                    If CDbl(_Comp_Ratio) <= 4.3 Then
                        _Capa_Ratio = New [Decimal](0.144837811 * (CDbl(_Comp_Ratio) ^ 6) - 2.86484088 * (CDbl(_Comp_Ratio) ^ 5) + 23.6629394 * (CDbl(_Comp_Ratio) ^ 4) -
                            104.804782 * (CDbl(_Comp_Ratio) ^ 3) + 263.977262 * (CDbl(_Comp_Ratio) ^ 2) - 362.535656 * CDbl(_Comp_Ratio) + 218.966178)
                    Else
                        _Capa_Ratio = New [Decimal](0.036916746203 * (CDbl(_Comp_Ratio) ^ 2) - 0.802627194565 * CDbl(_Comp_Ratio) + 4.939607565093)
                    End If
                Case PACCalculationModeKeys.G1fanb
                    ' G1fanb switches from its sixth-degree fit to a cubic at a ratio of 3.4.
                    If CDbl(_Comp_Ratio) <= 3.4 Then
                        _Capa_Ratio = New [Decimal](0.0728331931479326 * (CDbl(_Comp_Ratio) ^ 6) - 2.09865424981879 * (CDbl(_Comp_Ratio) ^ 5) + 21.7019506330221 * (CDbl(_Comp_Ratio) ^ 4) -
                                    110.314976362362 * (CDbl(_Comp_Ratio) ^ 3) + 299.61602780658 * (CDbl(_Comp_Ratio) ^ 2) - CDbl(420.902217748568D * _Comp_Ratio) + 247.233196102758)
                    Else
                        _Capa_Ratio = New [Decimal](-0.0064 * (CDbl(_Comp_Ratio) ^ 3) + 0.1722 * (CDbl(_Comp_Ratio) ^ 2) - 1.667 * CDbl(_Comp_Ratio) + 6.9202)
                    End If
                Case PACCalculationModeKeys.R32mini, PACCalculationModeKeys.R32UL6mini
                    ' The R32 modes also break at 3.4, but with their own sixth-degree and cubic
                    ' coefficients.
                    If CDbl(_Comp_Ratio) <= 3.4 Then
                        _Capa_Ratio = New [Decimal](0.00665 * (CDbl(_Comp_Ratio) ^ 6) - 0.211615 * (CDbl(_Comp_Ratio) ^ 5) + 2.66286 * (CDbl(_Comp_Ratio) ^ 4) - 17.078659 * (CDbl(_Comp_Ratio) ^ 3) +
                                    59.528777 * (CDbl(_Comp_Ratio) ^ 2) - CDbl(108.716003D * _Comp_Ratio) + 86.063415)
                    Else
                        _Capa_Ratio = New [Decimal](-0.00618 * (CDbl(_Comp_Ratio) ^ 3) + 0.177609 * (CDbl(_Comp_Ratio) ^ 2) - 1.77592 * CDbl(_Comp_Ratio) + 7.527207)
                    End If
                Case PACCalculationModeKeys.Ux6vrf, PACCalculationModeKeys.Uxp6vrf
                    ' The Ux6vrf modes use two cubics, switching at 3.85.
                    If CDbl(_Comp_Ratio) <= 3.85 Then
                        _Capa_Ratio = New [Decimal](-0.053066903 * (CDbl(_Comp_Ratio) ^ 3) + 1.365589836 * (CDbl(_Comp_Ratio) ^ 2) -
                            8.716445453 * CDbl(_Comp_Ratio) + 19.091153591)
                    Else
                        _Capa_Ratio = New [Decimal](0.002096771 * (CDbl(_Comp_Ratio) ^ 3) - 0.033941691 * (CDbl(_Comp_Ratio) ^ 2) - 0.118664483 * CDbl(_Comp_Ratio) + 3.583895218)
                    End If
                Case Else
                    ' Example: a ratio of 4.5 takes the quadratic, giving about 0.804 − 4.245 +
                    ' 5.463 ≈ 2.022, so dif = _KW_dif * Std_Capa / 3.022.
                    If _Comp_Ratio <= 4 Then
                        _Capa_Ratio = New [Decimal](0.144837811 * (CDbl(_Comp_Ratio) ^ 6) - 2.86484088 * (CDbl(_Comp_Ratio) ^ 5) + 23.6629394 * (CDbl(_Comp_Ratio) ^ 4) -
                            104.804782 * (CDbl(_Comp_Ratio) ^ 3) + 263.977262 * (CDbl(_Comp_Ratio) ^ 2) - 362.535656 * CDbl(_Comp_Ratio) + 218.966178)
                    Else
                        _Capa_Ratio = New [Decimal](0.039708513 * (CDbl(_Comp_Ratio) ^ 2) - 0.943384012 * CDbl(_Comp_Ratio) + 5.46298886)
                    End If
            End Select
            ' dif shrinks as _KW_dif falls, which is what eventually ends the loop. A _Capa_Ratio
            ' of exactly -1 throws DivideByZeroException.
            dif = _KW_dif * Std_Capa / (_Capa_Ratio + [Decimal].One)
            count += 1
            ' After 25,000 passes, with the trial high value lowered by 25 in total, the loop is
            ' ended by setting dif equal to InputTGT. _Comp_Ratio is zeroed, so the caller
            ' receives a compression ratio of 0, while capacityRatio keeps the last _KW_dif.
            If count > 25000 Then
                _Comp_Ratio = 0
                dif = InputTGT
            End If
        End While
        ' capacityRatio receives _KW_dif (Hci / Std_dTc), not _Capa_Ratio; _Capa_Ratio only feeds
        ' the stopping test.
        capacityRatio = _KW_dif
        compressionRatio = _Comp_Ratio
    End Sub

    ''' <summary>
    ''' WB補正
    ''' </summary>
    ''' <param name="WB">WB</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Flowchart_HeatWB(WB As Decimal) As [Decimal]
        ' A WB at or below zero becomes 0.0107·WB² + 0.8067·WB, and a positive WB passes through.
        ' Both sides meet at 0. Example: -5 gives 0.2675 − 4.0335 = -3.766.
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= 0 Then
            tdwbE7 = New [Decimal](0.0107 * (CDbl(WB) ^ 2) + 0.8067 * CDbl(WB))
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Two straight lines meet at -8, where both give -9.5. The second line gives 0 at 0, and
    ''' positive WB passes through unchanged. Example: -10 gives -5 − 5.5 = -10.5.
    ''' </summary>
    Private Function Flowchart_HeatWB_Eu7b3way(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= -8 Then
            tdwbE7 = New [Decimal](0.5 * CDbl(WB) - 5.5)
        ElseIf WB <= 0 Then
            tdwbE7 = New [Decimal](1.1875 * CDbl(WB))
        Else
            tdwbE7 = WB
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Both non-positive branches compute 0.72·WB, so any WB at or below zero is simply scaled.
    ''' Example: -10 gives -7.2; positive WB is returned unchanged.
    ''' </summary>
    Private Function Flowchart_HeatWB_Ux5vrf(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= -8 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        ElseIf WB <= 0 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        Else
            tdwbE7 = WB
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Gives the same mapping as Flowchart_HeatWB_Ux5vrf: a non-positive WB is multiplied by 0.72.
    ''' </summary>
    Private Function Flowchart_HeatWB_Uxpr5vrf(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= -8 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        ElseIf WB <= 0 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        Else
            tdwbE7 = WB
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Gives the same mapping as Flowchart_HeatWB_Ux5vrf: a non-positive WB is multiplied by 0.72.
    ''' </summary>
    Private Function Flowchart_HeatWB_Ulr5vrf(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= -8 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        ElseIf WB <= 0 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        Else
            tdwbE7 = WB
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Gives the same mapping as Flowchart_HeatWB_Ux5vrf: a non-positive WB is multiplied by 0.72.
    ''' </summary>
    Private Function Flowchart_HeatWB_Uxpr5yvrf(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= -8 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        ElseIf WB <= 0 Then
            tdwbE7 = New [Decimal](0.72 * CDbl(WB))
        Else
            tdwbE7 = WB
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Non-positive WB goes through a cubic with a +0.5 offset. WB 0 therefore returns 0.5, while
    ''' any positive WB passes through unchanged. Example: -10 gives -0.1 − 0.15 − 8.427 + 0.5 =
    ''' -8.177.
    ''' </summary>
    Private Function Flowchart_HeatWB_R32UL6mini(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= 0 Then
            tdwbE7 = New [Decimal](0.0001 * (CDbl(WB) ^ 3) - 0.0015 * (CDbl(WB) ^ 2) + CDbl(0.8427D * WB) + 0.5)
        End If
        Return tdwbE7
    End Function
    ''' <summary>
    ''' Only WB at or below -8 is remapped, by a cubic; every value above -8, negatives included,
    ''' passes through. Example: -8 gives about -7.52.
    ''' </summary>
    Private Function Flowchart_HeatWB_Mz1bvrf(WB As Decimal) As Decimal
        Dim tdwbE7 As Decimal
        tdwbE7 = WB
        If WB <= -8 Then
            tdwbE7 = New [Decimal](0.0009 * (CDbl(WB) ^ 3) + 0.0202 * (CDbl(WB) ^ 2) + CDbl(1.0291D * WB) - 0.1178)
        Else
            tdwbE7 = WB
        End If
        Return tdwbE7
    End Function

    ''' <summary>
    ''' 対定格能力余剰エネルギー補正
    ''' </summary>
    ''' <param name="toRatedCapacitySurplusEnergy">toRatedCapacitySurplusEnergy</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Flowchart_ToRatedCapacitySurplusEnergy(toRatedCapacitySurplusEnergy As Decimal) As [Decimal]

        ' Raises anything below 1 to exactly 1 and keeps other values, so 0.8 returns 1 and 1.3
        ' returns 1.3.
        Dim surplusEnergy As Decimal = toRatedCapacitySurplusEnergy
        If toRatedCapacitySurplusEnergy < 1 Then
            surplusEnergy = 1
        End If

        Return surplusEnergy

    End Function

    ''' <summary>
    ''' ResultBase1
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ResultBase1() As PACCalculationHeatResultBase1
        Get
            ' This and the following read-only properties return class fields as they currently
            ' stand; none of them computes anything.
            Return _resultBase1
        End Get
    End Property

    ''' <summary>
    ''' ResultBase2
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ResultBase2() As PACCalculationHeatResultBase2
        Get
            Return _resultBase2
        End Get
    End Property

    ''' <summary>
    ''' ResultFinal
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ResultFinal() As PACCalculationHeatResultBase2
        Get
            ' Returns _result, which has the same type as ResultBase2 but is held in a separate
            ' field.
            Return _result
        End Get
    End Property

    ''' <summary>
    ''' PreCapacityRatioQi
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreCapacityRatioQi() As [Decimal]
        Get
            Return _preCapacityRatioQi
        End Get
    End Property

    ''' <summary>
    ''' PreCapacity
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreCapacity() As [Decimal]
        Get
            Return _preCapacity
        End Get
    End Property

    ''' <summary>
    ''' PreHighPressureSaturationTemperature
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreHighPressureSaturationTemperature() As [Decimal]
        Get
            Return _preHighPressureSaturationTemperature
        End Get
    End Property

    ''' <summary>
    ''' PreLowPressureSaturationTemperature
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreLowPressureSaturationTemperature() As [Decimal]
        Get
            Return _preLowPressureSaturationTemperature
        End Get
    End Property

    ''' <summary>
    ''' PreLowPressureSaturationEnthalpy
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreLowPressureSaturationEnthalpy() As [Decimal]
        Get
            Return _preLowPressureSaturationEnthalpy
        End Get
    End Property

    ''' <summary>
    ''' PreDeltaE
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreDeltaE() As [Decimal]
        Get
            Return _preDeltaE
        End Get
    End Property

    ''' <summary>
    ''' PreHighPressure
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreHighPressure() As [Decimal]
        Get
            Return _preHighPressure
        End Get
    End Property

    ''' <summary>
    ''' PreLowPressure
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreLowPressure() As [Decimal]
        Get
            Return _preLowPressure
        End Get
    End Property

    ''' <summary>
    ''' PreOutsideInput
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreOutsideInput() As [Decimal]
        Get
            Return _preOutsideInput
        End Get
    End Property

    ''' <summary>
    ''' PreCompInput
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PreCompInput() As [Decimal]
        Get
            Return _preCompInput
        End Get
    End Property

    ''' <summary>
    ''' ToRatedCapacitySurplusEnergy
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ToRatedCapacitySurplusEnergy() As [Decimal]
        Get
            Return _toRatedCapacitySurplusEnergy
        End Get
    End Property

    ''' <summary>
    ''' BeforeRevisionCapacityRatio
    ''' </summary>
    ''' <value>値</value>
    Public Property BeforeRevisionCapacityRatio() As Decimal
        Get
            Return _beforeRevisionCapacityRatio
        End Get
        Set
            ' This is the only property in this file with a setter; the value is stored as given,
            ' with no range check.
            _beforeRevisionCapacityRatio = Value
        End Set
    End Property

    ''' <summary>
    ''' Formula_HighPressureSaturationTemperature
    ''' </summary>
    ''' <param name="highPressure">highPressure</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Formula_HighPressureSaturationTemperature(highPressure As Decimal) As Decimal
        ' Converts a pressure to a temperature using a polynomial chosen by
        ' _parent.CalculationMode. The R32 modes and Mz1bvrf share one two-piece fit, split at
        ' 1.1. In that fit, 7.16 * CDbl(highPressure) ^ 2 squares before multiplying, because ^
        ' binds tighter than *. Example: 2.0 gives 4.72 − 28.64 + 81.2 − 23.92 = 33.36.
        Dim highPressureSaturationTemperature As Decimal

        Select Case _parent.CalculationMode
            Case PACCalculationModeKeys.R32mini, PACCalculationModeKeys.R32UL6mini
                ' (高圧飽和温度 = F10)
                If CDbl(highPressure) >= 1.1 Then
                    highPressureSaturationTemperature = New Decimal(0.59 * (CDbl(highPressure) ^ 3) - 7.16 * CDbl(highPressure) ^ 2 + CDbl(40.6D * highPressure) - 23.92)
                Else
                    highPressureSaturationTemperature = New Decimal(14.621866 * (CDbl(highPressure) ^ 5) - 73.357854 * (CDbl(highPressure) ^ 4) + 147.391767 * (CDbl(highPressure) ^ 3) - 160.57568 * (CDbl(highPressure) ^ 2) +
                                                                     CDbl(130.13948D * highPressure) - 48.310521)
                End If
            Case PACCalculationModeKeys.Ux6vrf, PACCalculationModeKeys.Uxp6vrf
                ' Uses four cubics over [0, 0.3), [0.3, 1.0) and [1.0, 1.9), with everything else
                ' going to the last branch. That last branch includes negative pressures as well
                ' as values of 1.9 and above. Example: 1.0 gives 9.84, while the piece just below
                ' 1.0 tends to 9.88.
                If 0 <= CDbl(highPressure) AndAlso CDbl(highPressure) < 0.3 Then 'IFはAND
                    highPressureSaturationTemperature = New Decimal(428.93 * (CDbl(highPressure) ^ 3) - 363.35 * (CDbl(highPressure) ^ 2) + 174.26 * CDbl(highPressure) - 51.38)
                ElseIf 0.3 <= CDbl(highPressure) AndAlso CDbl(highPressure) < 1.0 Then
                    highPressureSaturationTemperature = New Decimal(18.85 * (CDbl(highPressure) ^ 3) - 59.27 * (CDbl(highPressure) ^ 2) + 93.85 * CDbl(highPressure) - 43.55)
                ElseIf 1.0 <= CDbl(highPressure) AndAlso CDbl(highPressure) < 1.9 Then
                    highPressureSaturationTemperature = New Decimal(2.27 * (CDbl(highPressure) ^ 3) - 15.78 * (CDbl(highPressure) ^ 2) + 55.01 * CDbl(highPressure) - 31.66)
                Else
                    highPressureSaturationTemperature = New Decimal(0.33 * (CDbl(highPressure) ^ 3) - 4.8 * (CDbl(highPressure) ^ 2) + 33.85 * CDbl(highPressure) - 17.77)
                End If

            Case PACCalculationModeKeys.Mz1bvrf
                ' (高圧飽和温度 = F10)
                If CDbl(highPressure) >= 1.1 Then
                    highPressureSaturationTemperature = New Decimal(0.59 * (CDbl(highPressure) ^ 3) - 7.16 * CDbl(highPressure) ^ 2 + CDbl(40.6D * highPressure) - 23.92)
                Else
                    highPressureSaturationTemperature = New Decimal(14.621866 * (CDbl(highPressure) ^ 5) - 73.357854 * (CDbl(highPressure) ^ 4) + 147.391767 * (CDbl(highPressure) ^ 3) - 160.57568 * (CDbl(highPressure) ^ 2) +
                                                                     CDbl(130.13948D * highPressure) - 48.310521)
                End If

            ' Other modes use one cubic over the whole range; for example, 1.0 gives about 10.77.
            Case Else
                ' (高圧飽和温度 = F10)
                highPressureSaturationTemperature = New Decimal(0.877680801 * (CDbl(highPressure) ^ 3) - 9.03924734 * CDbl(highPressure) ^ 2 + 44.8027676 * CDbl(highPressure) - 25.8748493)
        End Select

        Return highPressureSaturationTemperature
    End Function

    ''' <summary>
    ''' Formula_LowPressureSaturationTemperature
    ''' </summary>
    ''' <param name="lowPressure">lowPressure</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Formula_LowPressureSaturationTemperature(lowPressure As Decimal) As Decimal
        ' For the R32, Ux6vrf and Mz1bvrf modes, these coefficients and breakpoints are identical
        ' to those of Formula_HighPressureSaturationTemperature. The two functions differ only in
        ' the Case Else branch.
        Dim lowPressureSaturationTemperature As Decimal

        Select Case _parent.CalculationMode
            Case PACCalculationModeKeys.R32mini, PACCalculationModeKeys.R32UL6mini
                ' (低圧飽和温度 = G10)
                If CDbl(lowPressure) >= 1.1 Then
                    lowPressureSaturationTemperature = New Decimal(0.59 * (CDbl(lowPressure) ^ 3) - 7.16 * CDbl(lowPressure) ^ 2 + CDbl(40.6D * lowPressure) - 23.92)
                Else
                    lowPressureSaturationTemperature = New Decimal(14.621866 * (CDbl(lowPressure) ^ 5) - 73.357854 * (CDbl(lowPressure) ^ 4) + 147.391767 * (CDbl(lowPressure) ^ 3) - 160.57568 * (CDbl(lowPressure) ^ 2) +
                                                                   CDbl(130.13948D * lowPressure) - 48.310521)
                End If

            Case PACCalculationModeKeys.Ux6vrf, PACCalculationModeKeys.Uxp6vrf
                If 0 <= CDbl(lowPressure) AndAlso CDbl(lowPressure) < 0.3 Then 'IFはAND
                    lowPressureSaturationTemperature = New Decimal(428.93 * (CDbl(lowPressure) ^ 3) - 363.35 * (CDbl(lowPressure) ^ 2) + 174.26 * CDbl(lowPressure) - 51.38)
                ElseIf 0.3 <= CDbl(lowPressure) AndAlso CDbl(lowPressure) < 1 Then
                    lowPressureSaturationTemperature = New Decimal(18.85 * (CDbl(lowPressure) ^ 3) - 59.27 * (CDbl(lowPressure) ^ 2) + 93.85 * CDbl(lowPressure) - 43.55)
                ElseIf 1 <= CDbl(lowPressure) AndAlso CDbl(lowPressure) < 1.9 Then
                    lowPressureSaturationTemperature = New Decimal(2.27 * (CDbl(lowPressure) ^ 3) - 15.78 * (CDbl(lowPressure) ^ 2) + 55.01 * CDbl(lowPressure) - 31.66)
                Else
                    lowPressureSaturationTemperature = New Decimal(0.33 * (CDbl(lowPressure) ^ 3) - 4.8 * (CDbl(lowPressure) ^ 2) + 33.85 * CDbl(lowPressure) - 17.77)
                End If

            Case PACCalculationModeKeys.Mz1bvrf
                ' (低圧飽和温度 = G10)
                If CDbl(lowPressure) >= 1.1 Then
                    lowPressureSaturationTemperature = New Decimal(0.59 * (CDbl(lowPressure) ^ 3) - 7.16 * CDbl(lowPressure) ^ 2 + CDbl(40.6D * lowPressure) - 23.92)
                Else
                    lowPressureSaturationTemperature = New Decimal(14.621866 * (CDbl(lowPressure) ^ 5) - 73.357854 * (CDbl(lowPressure) ^ 4) + 147.391767 * (CDbl(lowPressure) ^ 3) - 160.57568 * (CDbl(lowPressure) ^ 2) +
                                                                   CDbl(130.13948D * lowPressure) - 48.310521)
                End If

            ' Other modes use a single quintic; for example, 0.5 gives about 3.51 − 22.02 + 55.58
            ' − 76.60 + 81.51 − 50.53 ≈ -8.54.
            Case Else
                ' (低圧飽和温度 = G10)
                lowPressureSaturationTemperature = New Decimal(112.29911026248 * (CDbl(lowPressure) ^ 5) - 352.246363533312 * (CDbl(lowPressure) ^ 4) + 444.635060281575 * (CDbl(lowPressure) ^ 3) - 306.385823307908 * (CDbl(lowPressure) ^ 2) +
                                                                                                 163.017064846096 * CDbl(lowPressure) - 50.5290132528706)
        End Select

        Return lowPressureSaturationTemperature
    End Function

End Class
