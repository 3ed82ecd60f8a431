' Turns operating values into fitted curve results for the heat calculation: the fan input drawn
' by the fans at a given RPM, a compressor COP factor at a given compression ratio, and a
' refrigerant capacity ratio at a given low pressure. Each function picks a piecewise polynomial
' by calculation mode, and by horsePower for some fan models. The first two functions take the
' mode as a parameter. Formula_RefrigerantRatioCapacity reads it from _parent, so _parent must be
' set before it is called. Because VB's ^ operator yields Double, every polynomial is computed in
' Double and narrowed to Decimal when assigned to the function name.
Imports System.Math

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    Private Const _fanStandartInputRatio As Decimal = 1.3D

    ''' <summary>
    ''' Most branches evaluate a per-fan curve in RPM, divide it by 1000 and multiply by fanCount.
    ''' The Ux6vrf, Uxp6vrf and Case Else branches skip the /1000 because their coefficients are
    ''' already that much smaller. Several models change curve at an RPM threshold, using a straight
    ''' line below it and a cubic at or above it.
    ''' </summary>
    Private Function Formula_FanInput(fanRPM As Decimal, fanCount As Integer, horsePower As Decimal, CalculationMode As PACCalculation.PACCalculationModeKeys) As Decimal
        ' Sets the result before the Select, so a horsePower-driven branch that matches nothing
        ' still returns 0.
        Formula_FanInput = 0

        ' Any mode not listed here, including A2W6N3Way and Ren6N3way, falls through to the Case
        ' Else curve at the end.
        Select Case CalculationMode
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                ElseIf fanRPM < 400 Then
                    ' Quadratic below 400 RPM. At 300 RPM with 2 fans: 9 - 7.5 + 6.0643 = 7.5643,
                    ' times 2 = 15.1286, divided by 1000 = 0.0151286.
                    Formula_FanInput = ((0.0001 * fanRPM ^ 2 - 0.025 * fanRPM + 6.0643) * fanCount) / 1000
                Else
                    ' At 500 RPM with 1 fan: 100 - 124.75 + 59.367 = 34.617, giving 0.034617.
                    Formula_FanInput = ((0.0004 * fanRPM ^ 2 - 0.2495 * fanRPM + 59.367) * fanCount) / 1000
                End If
            Case PACCalculation.PACCalculationModeKeys.NorF2way, PACCalculation.PACCalculationModeKeys.KanF2way
                ' horsePower is Decimal, so 6, 8 and 10 must match exactly, while 12 To 16 also
                ' accepts fractional values such as 13.5. Every other value yields 0.
                Select Case horsePower
                    Case 6, 8, 10
                        Formula_FanInput = ((2.51197607045239E-06 * fanRPM ^ 3 - 0.00136332691849028 * fanRPM ^ 2 + 0.647379123558631 * fanRPM - 82.1580183020366) * fanCount) / 1000
                    Case 12 To 16
                        ' This is the same cubic that the Oce7/Eu7 modes use for every horsePower.
                        Formula_FanInput = ((-0.00000170238403769272 * fanRPM ^ 3 + 0.00462308250693125 * fanRPM ^ 2 - 2.17771359446513 * fanRPM + 338.219735193932) * fanCount) / 1000
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Oce7capa2way, PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.Eu7capa2way, PACCalculation.PACCalculationModeKeys.Eu7b3way, PACCalculation.PACCalculationModeKeys.Eu7capa3way
                ' The curve does not depend on horsePower here. It divides by 1000 before
                ' multiplying by fanCount, which gives the same value as the other branches up to
                ' floating-point rounding.
                Formula_FanInput = ((-0.00000170238403769272 * fanRPM ^ 3 + 0.00462308250693125 * fanRPM ^ 2 - 2.17771359446513D * fanRPM + 338.219735193932) / 1000) * fanCount
            Case PACCalculation.PACCalculationModeKeys.Mini2fanb
                ' Quartic with no constant term. The C term is subtracted in the formula below
                ' even though C is declared positive.
                Const A As Decimal = 0.00000000009433426259397259D
                Const B As Decimal = 0.000000580397715049287D
                Const C As Decimal = 0.0000209184331674273D
                Const D As Decimal = 0.0242854925921279D

                ' At 0 RPM the result is 0, which matches what the polynomial would give since it
                ' has no constant term.
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                Else
                    Formula_FanInput = ((A * fanRPM ^ 4 + B * fanRPM ^ 3 - C * fanRPM ^ 2 + D * fanRPM) / 1000) * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.G1fanb, PACCalculation.PACCalculationModeKeys.R32mini
                Const A As Decimal = 0.000000453763393170502D
                Const B As Decimal = 0.000177391141981128D
                Const C As Decimal = 0.0936012439326332D
                Const D As Decimal = 17.2090394844681D
                Const E As Decimal = 0.1923453793D


                ' Below 278.3 RPM the straight line E × RPM is used, and the cubic applies from
                ' 278.3 upward. At 200 RPM with 1 fan: 0.1923453793 × 200 / 1000 ≈ 0.038469.
                If fanRPM >= 278.3D Then
                    Formula_FanInput = ((A * fanRPM ^ 3 - B * fanRPM ^ 2 + C * fanRPM + D) / 1000) * fanCount
                Else '0.1923453792999999985290122*X/1000*FAN합계수
                    Formula_FanInput = E * fanRPM / 1000 * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                ' Exact matches 8, 10 and 12 share one pair of curves, 14 and 16 share another,
                ' and every other horsePower yields 0.
                Select Case horsePower
                    Case 8, 10, 12
                        If fanRPM < 250 Then
                            ' Linear below 250 RPM with slope 0.0956 per fan.
                            Formula_FanInput = (9.56 * 0.01 * fanRPM * fanCount) / 1000

                        Else
                            '0.0000007*X^3+0.00043*X^2-0.02*X-10)*FAN합계수/1000
                            Formula_FanInput = ((0.0000007 * fanRPM ^ 3 + 0.00043 * fanRPM ^ 2 - 0.02 * fanRPM - 10) * fanCount) / 1000
                        End If
                    Case 14, 16 '0.0000007*X^3+0.0003*X^2-0.0519*X+10.133=Y/1000
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.112 * fanRPM) * fanCount) / 1000

                        Else
                            Formula_FanInput = ((0.0000007 * fanRPM ^ 3 + 0.0003 * fanRPM ^ 2 - 0.0519 * fanRPM + 10.133) * fanCount) / 1000
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                ' The Uxpr5yvrf and Uxkr5vrf branches reuse these two curve pairs, but assign them
                ' to different horsePower values.
                Select Case horsePower
                    Case 8, 10, 12
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.13416 * fanRPM) * fanCount) / 1000
                        Else
                            Formula_FanInput = (((0.000001612 * fanRPM ^ 3 - 0.000226 * fanRPM ^ 2 + 0.048667 * fanRPM + 1.258671) * fanCount)) / 1000
                        End If
                    Case 14, 16
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.097952 * fanRPM) * fanCount) / 1000
                        Else
                            Formula_FanInput = (((0.0000015649999999999998 * fanRPM ^ 3 - 0.000108 * fanRPM ^ 2 + 0.058932 * fanRPM + 1.103778) * fanCount)) / 1000
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                ' Only horsePower 8 and 10 have a curve in this mode, and every other value yields
                ' 0.
                Select Case horsePower
                    Case 8, 10
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.15631 * fanRPM) * fanCount) / 1000
                        Else
                            Formula_FanInput = (((0.0000009 * fanRPM ^ 3 - 0.0003521 * fanRPM ^ 2 + 0.1708384 * fanRPM + 4.8053003) * fanCount)) / 1000
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                ' Here 6 and 8 use the curves that Uxpr5vrf uses for 8–12, and 10 uses the curves
                ' it uses for 14–16.
                Select Case horsePower
                    Case 6, 8
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.13416 * fanRPM) * fanCount) / 1000
                        Else
                            Formula_FanInput = (((0.000001612 * fanRPM ^ 3 - 0.000226 * fanRPM ^ 2 + 0.048667 * fanRPM + 1.258671) * fanCount)) / 1000
                        End If
                    Case 10
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.097952 * fanRPM) * fanCount) / 1000
                        Else
                            Formula_FanInput = (((0.0000015649999999999998 * fanRPM ^ 3 - 0.000108 * fanRPM ^ 2 + 0.058932 * fanRPM + 1.103778) * fanCount)) / 1000
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                Select Case horsePower
                    ' The range 8 To 10 also matches 9 and fractional values in between. It reuses
                    ' the Ux5vrf 14/16 curves, while horsePower 12 reuses the Uxpr5vrf 14/16
                    ' curves.
                    Case 8 To 10
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.112 * fanRPM) * fanCount) / 1000

                        Else
                            '0.0000007*X^3+0.0003*X^2-0.0519*X+10.133=Y/1000
                            Formula_FanInput = ((0.0000007 * fanRPM ^ 3 + 0.0003 * fanRPM ^ 2 - 0.0519 * fanRPM + 10.133) * fanCount) / 1000
                        End If
                    Case 12
                        If fanRPM < 250 Then
                            Formula_FanInput = ((0.097952 * fanRPM) * fanCount) / 1000

                        Else
                            Formula_FanInput = (((0.0000015649999999999998 * fanRPM ^ 3 - 0.000108 * fanRPM ^ 2 + 0.058932 * fanRPM + 1.103778) * fanCount)) / 1000
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf '(Fan 1대 기준)
                Select Case horsePower
                    Case 8, 10
                        '0.000000001757936702441 * X ^ 3 - 0.000000278352937349680 * X ^ 2 + 0.000104106841555432 * X + 0.000124264285714503'
                        Formula_FanInput = (0.0000000017579367024410698 * fanRPM ^ 3 - 0.00000027835293734968004 * fanRPM ^ 2 + 0.000104106841555432 * fanRPM + 0.000124264285714503) * fanCount
                    Case 12
                        ' A separate cubic for horsePower 12 only.
                        Formula_FanInput = (0.0000000016505867372302301 * fanRPM ^ 3 - 0.00000020965066784008398 * fanRPM ^ 2 + 0.00008702383382783429 * fanRPM + 0.00124761655874289) * fanCount
                    Case 14, 16
                        '0.000000001242135346985 * X^3 - 0.000000020783908420 * X^2 + 0.000028376797486431 * X + 0.006682724725263'
                        Formula_FanInput = (0.00000000124213534698479 * fanRPM ^ 3 - 0.0000000207839090420773 * fanRPM ^ 2 + 0.0000283767974864306 * fanRPM + 0.00668272472526303) * fanCount
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                ' Accumulates into a local variable that is assigned once at the end, rather than
                ' writing to the function name in each branch.
                Dim result As Decimal = 0

                If fanRPM = 0 Then
                    result = 0

                Else
                    ' Linear with slope 0.1962 below 250 RPM, and a cubic from 250 RPM upward.
                    If fanRPM < 250 Then
                        '0.1962*x/1000*FAN합계수
                        result = 0.1962D * fanRPM * fanCount / 1000
                    Else
                        '0.00000145*X^3-0.0000675320*X^2+0.04696470202026*X+11.29971060700332)*FAN합계수/1000
                        result = (0.00000145 * fanRPM ^ 3 - 0.000067532 * fanRPM ^ 2 + 0.046964702D * fanRPM + 11.299710607) * fanCount / 1000
                    End If
                End If

                ' Copies the local value into the function result, because the branches above only
                ' set result.
                Formula_FanInput = result
            Case PACCalculation.PACCalculationModeKeys.R32UL6mini
                ' A is 0, so the cubic term drops out and the curve above the threshold is
                ' effectively a quadratic.
                Const A As Decimal = 0
                Const B As Decimal = 0.00061D
                Const C As Decimal = 0.34834D
                Const D As Decimal = 65.888758D

                If fanRPM < 278.3D Then
                    ' Linear with slope 0.045472 below 278.3 RPM, the same threshold as G1fanb.
                    Formula_FanInput = 0.045472D * fanRPM / 1000 * fanCount
                Else
                    ' At 400 RPM with 1 fan: 65.888758 - 139.336 + 97.6 = 24.152758, giving about
                    ' 0.024153.
                    Formula_FanInput = ((D - C * fanRPM + B * fanRPM ^ 2 + A * fanRPM ^ 3) / 1000) * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                Select Case horsePower
                    Case 8, 10, 12
                        '0.000000001757936702441 * X ^ 3 - 0.000000278352937349680 * X ^ 2 + 0.000104106841555432 * X + 0.000124264285714503'
                        Formula_FanInput = (0.00000000175793670244107 * fanRPM ^ 3 - 0.000000278352937349680 * fanRPM ^ 2 + 0.000104106841555432 * fanRPM + 0.000124264285714503) * fanCount
                    Case 14, 16
                        '0.000000004419444842480 * X ^ 3 - 0.000003195396846513 * X ^ 2 + 0.000996679126540216 * X - 0.070510694302178'
                        Formula_FanInput = (0.0000000044194448424797504 * fanRPM ^ 3 - 0.0000031953968465127 * fanRPM ^ 2 + 0.000996679126540216 * fanRPM - 0.0705106943021776) * fanCount
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case Else
                ' A fanRPM of 0 returns 0 before either curve is tried.
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                ElseIf fanRPM < 200 Then
                    ' Quadratic in already-scaled units below 200 RPM, with no /1000.
                    Formula_FanInput = (0.0000003 * fanRPM ^ 2 + 0.00003 * fanRPM) * fanCount
                Else
                    ' Cubic from 200 RPM upward, also without the /1000.
                    Formula_FanInput = (0.00000000127140421327964 * fanRPM ^ 3 + 0.000000190157016828787 * fanRPM ^ 2 - 0.0000560138721752796 * fanRPM + 0.012499467445012) * fanCount
                End If
        End Select
    End Function

#Region "COP_부하배율_온수"
    ''' <summary>
    ''' Each mode splits compressionRatio at a breakpoint, with one polynomial up to and including
    ''' the breakpoint and another above it. The breakpoints are 7.8, 4.3, 3.85, 3.4 and 4. The
    ''' value does not depend on fan count or horsePower.
    ''' </summary>
    Private Function Formula_CompCOP(compressionRatio As Decimal, CalculationMode As PACCalculation.PACCalculationModeKeys) As Decimal
        Formula_CompCOP = 0
        Select Case CalculationMode
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                ' Quartic up to 7.8. At ratio 3 the result is 0.6399 - 5.1543 + 15.9975 - 23.6751
                ' + 15.884 ≈ 3.692. Above 7.8 the value is held at the constant 1.12.
                If compressionRatio <= 7.8 Then
                    Formula_CompCOP = (0.0079 * compressionRatio ^ 4 - 0.1909 * compressionRatio ^ 3 + 1.7775 * compressionRatio ^ 2 - 7.8917 * compressionRatio + 15.884)
                Else
                    Formula_CompCOP = 1.12
                End If
            Case PACCalculation.PACCalculationModeKeys.NorF2way, PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Oce7capa2way, PACCalculation.PACCalculationModeKeys.A2W6N3Way, PACCalculation.PACCalculationModeKeys.Mini2fanb, PACCalculation.PACCalculationModeKeys.KanF2way, PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.Eu7capa2way, PACCalculation.PACCalculationModeKeys.Eu7b3way, PACCalculation.PACCalculationModeKeys.Eu7capa3way, PACCalculation.PACCalculationModeKeys.Ren6N3way, PACCalculation.PACCalculationModeKeys.Ux5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5vrf, PACCalculation.PACCalculationModeKeys.Ulr5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5yvrf, PACCalculation.PACCalculationModeKeys.Uxkr5vrf '6N
                ' This one sextic and quadratic pair serves all of the listed modes.
                If compressionRatio <= 4.3 Then
                    Formula_CompCOP = (0.144837811 * compressionRatio ^ 6 - 2.86484088 * compressionRatio ^ 5 + 23.6629394 * compressionRatio ^ 4 - 104.804782 * compressionRatio ^ 3 + 263.977262 * compressionRatio ^ 2 - 362.535656 * compressionRatio + 218.966178)
                Else
                    ' At ratio 5 the result is 0.92292 - 4.01314 + 4.93961 ≈ 1.8494.
                    Formula_CompCOP = (0.036916746203 * compressionRatio ^ 2 - 0.802627194565 * compressionRatio + 4.939607565093)
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf 'B3W
                'Y[-] = -0.0530669024325052 * X[-] ^ 3 + 1.36558983338465 * X[-] ^ 2 - 8.71644544379397 * X[-] + 19.0911535913191'

                If compressionRatio <= 3.85 Then
                    ' Cubic up to 3.85, with a second cubic above it.
                    Formula_CompCOP = (-0.0530669024325052 * compressionRatio ^ 3 + 1.36558983338465 * compressionRatio ^ 2 - 8.71644544379397 * compressionRatio + 19.0911535913191)
                Else
                    '0.00209677076275565*X^3-0.0339416909346541*X^2-0.118664483114978*X+3.583895217727
                    Formula_CompCOP = (0.00209677076275565 * compressionRatio ^ 3 - 0.0339416909346541 * compressionRatio ^ 2 - 0.118664483114978 * compressionRatio + 3.583895217727)
                End If
            Case PACCalculation.PACCalculationModeKeys.G1fanb '1H
                If compressionRatio <= 3.4 Then
                    ' Sextic up to 3.4, then the cubic below.
                    Formula_CompCOP = (0.0728331931479326 * compressionRatio ^ 6 - 2.09865424981879 * compressionRatio ^ 5 + 21.7019506330221 * compressionRatio ^ 4 - 110.314976362362 * compressionRatio ^ 3 + 299.61602780658 * compressionRatio ^ 2 - 420.902217748568D * compressionRatio + 247.233196102758)
                Else

                    Formula_CompCOP = (-0.0064 * compressionRatio ^ 3 + 0.1722 * compressionRatio ^ 2 - 1.667 * compressionRatio + 6.9202)
                End If
            Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini '1H
                'A = 0.00665
                'B = -0.211615
                'C = 2.66286
                'D = -17.078659
                'E = 59.528777
                'F = -108.716003
                'G = 86.063415
                '0.00665 * X ^ 6 - 0.211615 * X ^ 5 + 2.66286 * X ^ 4 - 17.078659 * X ^ 3 + 59.528777 * X ^ 2 - 108.716003 * X + 86.063415 
                'A = -0.00618
                'B = 0.177609
                'C = -1.77592
                'D = 7.527207
                '-0.00618 * X ^ 3 + 0.177609 * X ^ 2 - 1.77592 * X + 7.527207
                If compressionRatio <= 3.4 Then
                    ' These are the same coefficients as the commented A–G values above. The cubic
                    ' used above 3.4 matches the second commented set.
                    Formula_CompCOP = (0.00665 * compressionRatio ^ 6 - 0.211615 * compressionRatio ^ 5 + 2.66286 * compressionRatio ^ 4 - 17.078659 * compressionRatio ^ 3 + 59.528777 * compressionRatio ^ 2 - 108.716003D * compressionRatio + 86.063415)
                Else
                    Formula_CompCOP = (-0.00618 * compressionRatio ^ 3 + 0.177609 * compressionRatio ^ 2 - 1.77592 * compressionRatio + 7.527207)
                End If
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf '6N
                If compressionRatio <= 4.3 Then
                    ' The sextic up to 4.3 has its own coefficients, but the quadratic above 4.3
                    ' matches the 6N group's, with one coefficient written with fewer digits.
                    Formula_CompCOP = (0.19924 * compressionRatio ^ 6 - 3.76516 * compressionRatio ^ 5 + 29.65203 * compressionRatio ^ 4 - 125.22444 * compressionRatio ^ 3 + 301.42582 * compressionRatio ^ 2 - 397.28172D * compressionRatio + 231.52126)
                Else
                    Formula_CompCOP = (0.0369167462 * compressionRatio ^ 2 - 0.802627194565D * compressionRatio + 4.939607565093)
                End If
            Case Else
                ' Uses the same sextic as the 6N group, but switches at 4 instead of 4.3 and above
                ' that uses a different quadratic.
                If compressionRatio <= 4 Then
                    Formula_CompCOP = 0.144837811 * compressionRatio ^ 6 - 2.86484088 * compressionRatio ^ 5 + 23.6629394 * compressionRatio ^ 4 - 104.804782 * compressionRatio ^ 3 + 263.977262 * compressionRatio ^ 2 - 362.535656 * compressionRatio + 218.966178
                Else
                    Formula_CompCOP = 0.039708513 * compressionRatio ^ 2 - 0.943384012 * compressionRatio + 5.46298886
                End If
        End Select
    End Function
#End Region

    ''' <summary>
    ''' The mode is read from _parent.CalculationMode instead of a parameter, so the result follows
    ''' whatever mode the parent currently holds.
    ''' </summary>
    Private Function Formula_RefrigerantRatioCapacity(lowPressure As Decimal) As Decimal
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
                ' At lowPressure 1 this polynomial gives about 0.032479.
                Formula_RefrigerantRatioCapacity = 1.073764 * lowPressure ^ 6 - 5.59584 * lowPressure ^ 5 + 11.480538 * lowPressure ^ 4 - 11.816398 * lowPressure ^ 3 + 6.487081 * lowPressure ^ 2 - 1.914084D * lowPressure + 0.317418
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf
                Formula_RefrigerantRatioCapacity = 0.870402819061884 * lowPressure ^ 6 - 4.26948471529664 * lowPressure ^ 5 + 8.4134265927115 * lowPressure ^ 4 - 8.56144061029788 * lowPressure ^ 3 + 4.84446860898762 * lowPressure ^ 2 - 1.55826104973543D * lowPressure + 0.295279542268004
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                ' Mz1bvrf uses exactly the same polynomial as the R32 modes.
                Formula_RefrigerantRatioCapacity = 1.073764 * lowPressure ^ 6 - 5.59584 * lowPressure ^ 5 + 11.480538 * lowPressure ^ 4 - 11.816398 * lowPressure ^ 3 + 6.487081 * lowPressure ^ 2 - 1.914084D * lowPressure + 0.317418
            Case Else
                'Y [-] = 17.5000118492171 * X [MPa] ^ 6 - 44.8901790853894 * X [MPa] ^ 5 + 46.8853002908003 * X [MPa] ^ 4 - 25.9104528565722 * X [MPa] ^ 3 + 8.3419546160567 * X [MPa] ^ 2 - 1.67369525555415 * X [MPa] + 0.234621550515459

                Formula_RefrigerantRatioCapacity = 17.5000118492171 * lowPressure ^ 6 - 44.8901790853894 * lowPressure ^ 5 + 46.8853002908003 * lowPressure ^ 4 - 25.9104528565722 * lowPressure ^ 3 + 8.3419546160567 * lowPressure ^ 2 - 1.67369525555415 * lowPressure + 0.234621550515459

        End Select

    End Function

End Class
