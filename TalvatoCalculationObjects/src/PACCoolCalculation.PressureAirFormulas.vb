' Curve-fit formulas for a cooling calculation: conversions from pressure to saturation
' temperature and back, an outside-temperature correction factor, and airflow from fan speed. The
' three pressure/temperature formulas pick their coefficient set from `_parent.CalculationMode`,
' so that mode must be set before they are called. The airflow formula takes its mode as an
' argument instead. Most branches raise a Decimal to a power with `^`, which yields Double, so the
' arithmetic runs in Double and is narrowed to Decimal when stored in `ans`. The functions share
' no state of their own, and none of them clamps its input or its output.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    ''' <summary>
    ''' 算出_低圧の飽和温度
    ''' </summary>
    ''' <param name="lowPressure"></param>
    ''' <returns></returns>
    Private Function Formula_LowPressureSaturationTemperature( _
        ByVal lowPressure As Decimal _
        ) As Decimal


        Dim ans As Decimal

        ' Only the modes listed below get their own curves; any other mode value falls to the
        ' single quadratic in Case Else.
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, _
                 PACCalculation.PACCalculationModeKeys.R32UL6mini


                ' The split is at 1.1 and includes it, so 1.1 itself uses the cubic: 0.59·1.331 −
                ' 7.16·1.21 + 40.6·1.1 − 23.92 ≈ 12.86.
                If lowPressure >= 1.1 Then

                    ' `lowPressure ^ 3` is Double, so the whole sum becomes Double even though one
                    ' coefficient is a Decimal literal; it is then converted back on assignment.
                    ans = (0.59 * lowPressure ^ 3) - (7.16 * lowPressure ^ 2) + (40.6D * lowPressure) - 23.92

                Else

                    ' Every value below 1.1 lands here, zero and negative values included, because
                    ' this branch has no lower bound.
                    ans = (14.621866 * lowPressure ^ 5) - (73.357854 * lowPressure ^ 4) + (147.391767 * lowPressure ^ 3) - _
                          (160.57568 * lowPressure ^ 2) + (130.13948D * lowPressure) - 48.310521

                End If


            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, _
                 PACCalculation.PACCalculationModeKeys.Uxp6vrf

                ' The bands are half-open: [0, 0.3), [0.3, 1.0), [1.0, 1.9). A negative pressure
                ' fails all three tests and is evaluated by the Else cubic.
                If 0.0 <= lowPressure AndAlso lowPressure < 0.3 Then

                    ans = (428.93 * lowPressure ^ 3) - (363.35 * lowPressure ^ 2) + (174.26 * lowPressure) - 51.38

                ElseIf 0.3 <= lowPressure AndAlso lowPressure < 1.0 Then

                    ' Example: 0.5 gives 18.85·0.125 − 59.27·0.25 + 93.85·0.5 − 43.55 ≈ −9.09.
                    ans = (18.85 * lowPressure ^ 3) - (59.27 * lowPressure ^ 2) + (93.85 * lowPressure) - 43.55

                ElseIf 1.0 <= lowPressure AndAlso lowPressure < 1.9 Then

                    ans = (2.27 * lowPressure ^ 3) - (15.78 * lowPressure ^ 2) + (55.01 * lowPressure) - 31.66

                Else

                    ans = (0.33 * lowPressure ^ 3) - (4.8 * lowPressure ^ 2) + (33.85 * lowPressure) - 17.77

                End If

            ' Uses exactly the same split and coefficients as the R32 branch above.
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf

                If lowPressure >= 1.1 Then

                    ans = (0.59 * lowPressure ^ 3) - (7.16 * lowPressure ^ 2) + (40.6D * lowPressure) - 23.92

                Else

                    ans = (14.621866 * lowPressure ^ 5) - (73.357854 * lowPressure ^ 4) + (147.391767 * lowPressure ^ 3) - _
                          (160.57568 * lowPressure ^ 2) + (130.13948D * lowPressure) - 48.310521

                End If

            Case Else

                ' Example: 1.0 gives −9.26289521 + 49.8661092 − 30.0332916 ≈ 10.57.
                ans = (-9.26289521 * (lowPressure ^ 2)) + (49.8661092 * lowPressure) - 30.0332916

        End Select

        Return ans

    End Function


    ''' <summary>
    ''' 算出_高圧
    ''' </summary>
    ''' <param name="highPressureSaturationTemperature"></param>
    ''' <returns></returns>
    Private Function Formula_HighPressure( _
        ByVal highPressureSaturationTemperature As Decimal _
        ) As Decimal

        Dim ans As Decimal

        ' Converts a saturation temperature back to a pressure, using the same mode grouping as
        ' `Formula_LowPressureSaturationTemperature`.
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, _
                 PACCalculation.PACCalculationModeKeys.R32UL6mini


                ' The two quadratics nearly meet at 13.5: above the split the value is ≈1.1331,
                ' and the lower quadratic evaluated at 13.5 gives ≈1.1331 too. So crossing the
                ' split causes almost no jump.
                If highPressureSaturationTemperature >= 13.5 Then

                    ans = (0.000565 * highPressureSaturationTemperature ^ 2) + (0.016848D * highPressureSaturationTemperature) + 0.802704

                Else
                    ans = (0.000289 * highPressureSaturationTemperature ^ 2) + (0.026894D * highPressureSaturationTemperature) + 0.717316

                End If

            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, _
                 PACCalculation.PACCalculationModeKeys.Uxp6vrf

                ' Four bands split at −20.3, 9.8 and 31.5. Each split value belongs to the band
                ' above it. Example: −30 gives 0.0001607·900 − 0.021017·30 + 0.65879 ≈ 0.173.
                If highPressureSaturationTemperature < -20.3 Then

                    ans = (0.0001607 * highPressureSaturationTemperature ^ 2) + (0.021017 * highPressureSaturationTemperature) + 0.65879

                ElseIf -20.3 <= highPressureSaturationTemperature AndAlso highPressureSaturationTemperature < 9.8 Then

                    ans = (0.0002931 * highPressureSaturationTemperature ^ 2) + (0.026163 * highPressureSaturationTemperature) + 0.71263

                ElseIf 9.8 <= highPressureSaturationTemperature AndAlso highPressureSaturationTemperature < 31.5 Then

                    ans = (0.0004313 * highPressureSaturationTemperature ^ 2) + (0.023714 * highPressureSaturationTemperature) + 0.72628

                Else

                    ans = (0.0006364 * highPressureSaturationTemperature ^ 2) + (0.0093113 * highPressureSaturationTemperature) + 0.98365

                End If

            ' Identical to the R32 branch in both threshold and coefficients.
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf

                If highPressureSaturationTemperature >= 13.5 Then

                    ans = (0.000565 * highPressureSaturationTemperature ^ 2) + (0.016848D * highPressureSaturationTemperature) + 0.802704

                Else
                    ans = (0.000289 * highPressureSaturationTemperature ^ 2) + (0.026894D * highPressureSaturationTemperature) + 0.717316

                End If

            Case Else

                ' Example: 40 gives 0.000497087·1600 + 0.018507726·40 + 0.767150948 ≈ 2.30.
                ans = (0.000497087 * (highPressureSaturationTemperature ^ 2)) + (0.018507726 * highPressureSaturationTemperature) + 0.767150948

        End Select

        Return ans

    End Function


    ''' <summary>
    ''' 算出_低圧
    ''' </summary>
    ''' <param name="lowPressureSaturationTemperature"></param>
    ''' <returns></returns>
    Private Function Formula_LowPressure( _
       ByVal lowPressureSaturationTemperature As Decimal _
       ) As Decimal

        Dim ans As Decimal

        ' The R32, Ux6vrf/Uxp6vrf and Mz1bvrf branches repeat the coefficients of
        ' `Formula_HighPressure` exactly; only the Case Else quadratic differs.
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, _
                 PACCalculation.PACCalculationModeKeys.R32UL6mini


                If lowPressureSaturationTemperature >= 13.5 Then

                    ans = (0.000565 * lowPressureSaturationTemperature ^ 2) + (0.016848D * lowPressureSaturationTemperature) + 0.802704

                Else
                    ans = (0.000289 * lowPressureSaturationTemperature ^ 2) + (0.026894D * lowPressureSaturationTemperature) + 0.717316

                End If

            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, _
                 PACCalculation.PACCalculationModeKeys.Uxp6vrf

                If lowPressureSaturationTemperature < -20.3 Then

                    ans = (0.0001607 * lowPressureSaturationTemperature ^ 2) + (0.021017 * lowPressureSaturationTemperature) + 0.65879

                ElseIf -20.3 <= lowPressureSaturationTemperature AndAlso lowPressureSaturationTemperature < 9.8 Then

                    ans = (0.0002931 * lowPressureSaturationTemperature ^ 2) + (0.026163 * lowPressureSaturationTemperature) + 0.71263

                ElseIf 9.8 <= lowPressureSaturationTemperature AndAlso lowPressureSaturationTemperature < 31.5 Then

                    ans = (0.0004313 * lowPressureSaturationTemperature ^ 2) + (0.023714 * lowPressureSaturationTemperature) + 0.72628

                Else

                    ans = (0.0006364 * lowPressureSaturationTemperature ^ 2) + (0.0093113 * lowPressureSaturationTemperature) + 0.98365

                End If

            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf

                If lowPressureSaturationTemperature >= 13.5 Then

                    ans = (0.000565 * lowPressureSaturationTemperature ^ 2) + (0.016848D * lowPressureSaturationTemperature) + 0.802704

                Else
                    ans = (0.000289 * lowPressureSaturationTemperature ^ 2) + (0.026894D * lowPressureSaturationTemperature) + 0.717316

                End If

            Case Else

                ' Example: 5 gives 0.000365445·25 + 0.0247574·5 + 0.695684778 ≈ 0.829, and 0 gives
                ' the constant 0.6957.
                ans = (0.000365445 * (lowPressureSaturationTemperature ^ 2)) + (0.0247574 * lowPressureSaturationTemperature) + 0.695684778

        End Select

        Return ans

    End Function


    ''' <summary>
    ''' 算出_風量補正係数
    ''' </summary>
    ''' <param name="outsideTemperature"></param>
    ''' <returns></returns>
    Private Function Formula_AirRateCapacity( _
       ByVal outsideTemperature As Decimal _
       ) As Decimal


        ' Linear in outside temperature and the same for every mode. Both constants are Double
        ' literals, so the product is Double and is narrowed on assignment. Example: 35 gives
        ' ≈0.1129 + 0.7780 ≈ 0.891.
        Dim ans As Decimal = 0.0032258064516129032 * outsideTemperature + 0.7780429594272077

        Return ans

    End Function


    ''' <summary>
    ''' 算出_風量
    ''' </summary>
    ''' <returns></returns>
    Private Function Formula_VolumeWindQuantity( _
        ByVal fanRPM As Decimal, _
        ByVal fanCount As Integer, _
        ByVal horsePower As Decimal, _
        ByVal CalculationMode As PACCalculation.PACCalculationModeKeys _
        ) As Decimal


        Dim ans As Decimal

        ' Switches on the `CalculationMode` argument, not on `_parent`, so the caller chooses the
        ' mode. In every branch a fanRPM of 0 yields 0 before any formula runs.
        Select Case CalculationMode
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ' The result is not clamped. At 50 RPM each fan contributes 0.0865·50 − 4.8614
                    ' ≈ −0.54, so low speeds give negative airflow.
                    ans = ((0.0865 * fanRPM) - 4.8614) * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.NorF2way, _
                 PACCalculation.PACCalculationModeKeys.KanF2way

                ' Returning early skips the horsepower match. The other branches reach the same 0
                ' by assigning `ans`.
                If fanRPM = 0 Then Return 0
                ' horsePower is Decimal, so `6, 8, 10` only match those exact values, while `12 To
                ' 16` accepts anything in the inclusive range, such as 13.5. A value like 7 or 11
                ' gives 0.
                Select Case horsePower
                    Case 6, 8, 10
                        ans = ((0.268721836571163 * fanRPM) - 10.5400988773275) * fanCount

                    Case 12 To 16
                        ans = ((0.295099349634061 * fanRPM) - 7.91714964537576) * fanCount

                    Case Else
                        ans = 0
                End Select

            Case PACCalculation.PACCalculationModeKeys.Oce7b2way, _
                 PACCalculation.PACCalculationModeKeys.Oce7capa2way, _
                 PACCalculation.PACCalculationModeKeys.Eu7b2way, _
                 PACCalculation.PACCalculationModeKeys.Eu7capa2way, _
                 PACCalculation.PACCalculationModeKeys.Eu7b3way, _
                 PACCalculation.PACCalculationModeKeys.Eu7capa3way, _
                 PACCalculation.PACCalculationModeKeys.Asia7b2way, _
                 PACCalculation.PACCalculationModeKeys.Asia7c2wayHE, _
                 PACCalculation.PACCalculationModeKeys.Asia7c2waySS

                If fanRPM = 0 Then
                    ans = 0
                Else
                    ' Example: 600 RPM with 2 fans gives (0.2951·600 − 7.917)·2 ≈ 338.3.
                    ans = ((0.295099349634061D * fanRPM) - 7.91714964537576D) * fanCount
                End If

            Case PACCalculation.PACCalculationModeKeys.Mini2fanb
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ans = ((0.1026D * fanRPM) - 9.208D) * fanCount
                End If
            ' Three modes share one linear fit per fan, scaled by fanCount.
            Case PACCalculation.PACCalculationModeKeys.G1fanb, _
                  PACCalculation.PACCalculationModeKeys.R32mini, _
                  PACCalculation.PACCalculationModeKeys.R32UL6mini
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ans = ((0.113664663654844D * fanRPM) - 6.69836337401505D) * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ' Exact-value horsepower match. Any rating other than 8, 10, 12, 14 or 16
                    ' yields 0.
                    Select Case horsePower
                        Case 8, 10, 12
                            ans = ((0.2375 * fanRPM) - 7.4925) * fanCount
                        Case 14, 16
                            ans = ((0.2884 * fanRPM) - 21.523) * fanCount
                        Case Else
                            ans = 0
                    End Select
                End If
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                If fanRPM = 0 Then
                    ans = 0
                Else
                    Select Case horsePower
                        Case 8, 10, 12
                            ans = ((0.28959 * fanRPM) - 8.6552) * fanCount
                        Case 14, 16
                            ans = ((0.26615 * fanRPM) - 15.405) * fanCount
                        Case Else
                            ans = 0
                    End Select
                End If
            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                If fanRPM = 0 Then
                    ans = 0
                Else
                    Select Case horsePower
                        Case 8, 10
                            ' This is the only fit with no constant offset, so airflow is directly
                            ' proportional to RPM × fanCount.
                            ans = 0.2021 * fanRPM * fanCount
                        Case Else
                            ans = 0
                    End Select
                End If
            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ' Reuses the two Uxpr5vrf fits, but maps them to horsepower 6/8 and 10.
                    Select Case horsePower
                        Case 6, 8
                            ans = ((0.28959 * fanRPM) - 8.6552) * fanCount
                        Case 10
                            ans = ((0.26615 * fanRPM) - 15.405) * fanCount
                        Case Else
                            ans = 0
                    End Select
                End If


            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                If fanRPM = 0 Then
                    ans = 0
                Else
                    Select Case horsePower
                        ' `8 To 10` is an inclusive range and so also accepts in-between values
                        ' such as 9. By contrast, 12 must match exactly.
                        Case 8 To 10
                            ans = ((0.2884 * fanRPM) - 21.523) * fanCount
                        Case 12
                            ans = ((0.26615 * fanRPM) - 15.405) * fanCount
                        Case Else
                            ans = 0
                    End Select
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                ' These quadratics are computed in Double through ^.
                If fanRPM = 0 Then Return 0
                Select Case horsePower
                    Case 8, 10
                        ' Example: 1000 RPM at 10 hp gives 40.48 + 207.39 − 1.93 ≈ 245.9 per fan
                        ' before multiplying by fanCount.
                        ans = ((4.04829210257334E-05 * (fanRPM ^ 2)) + (0.207392070262747 * fanRPM) - 1.93469137710441) * fanCount
                    Case 12
                        ans = ((3.35330932083012E-05 * (fanRPM ^ 2)) + (0.214038564644745 * fanRPM) - 2.24065706389924) * fanCount
                    Case 14, 16
                        ans = ((6.7132102394122195E-06 * (fanRPM ^ 2)) + (0.272953258976384 * fanRPM) - 7.85819051359695) * fanCount
                    Case Else
                        ans = 0
                End Select

            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ans = ((0.2391D * fanRPM) - 5.6871D) * fanCount
                End If

            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                If fanRPM = 0 Then Return 0
                Select Case horsePower
                    Case 8, 10, 12
                        ' As in the Ux6vrf branch, the squared term makes airflow grow faster than
                        ' linearly with RPM. Horsepower outside the two listed groups yields 0.
                        ans = ((3.23999367499099E-05 * (fanRPM ^ 2)) + (0.250778030877402 * fanRPM) - 2.6992400662706) * fanCount
                    Case 14, 16
                        ans = ((8.39842651041211E-05 * (fanRPM ^ 2)) + (0.425686807061767 * fanRPM) - 5.27321123435107) * fanCount
                    Case Else
                        ans = 0
                End Select
            Case Else
                If fanRPM = 0 Then
                    ans = 0
                Else
                    ' `97D / 376D` is computed in Decimal (≈0.25798), so this default stays fully
                    ' Decimal. Example: 500 RPM gives ≈128.99 − 3.77 ≈ 125.2 per fan.
                    ans = ((97D / 376D * fanRPM) - 3.7693452380952380952380952381D) * fanCount
                End If
        End Select

        ' Modes not matched by name fall into Case Else above rather than returning 0, so the
        ' result here is never left unassigned.
        Return ans

    End Function

End Class
