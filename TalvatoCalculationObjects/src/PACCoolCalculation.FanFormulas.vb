Option Strict On
Option Explicit On


Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase


#Region " Property "

    ''' <summary>
    ''' Formula_FanRPM
    ''' </summary>
    Private Function Formula_FanRPM(volumeWindQuantity As Decimal, fanCount As Integer, horsePower As Decimal, CalculationMode As PACCalculation.PACCalculationModeKeys) As Decimal

        ' A mode or horsepower that matches no case leaves the function's return variable at its
        ' default of 0. Most modes return 0 early when the volume is 0, and that check also skips
        ' the division, so a zero fanCount cannot throw there. Where volume is divided by fanCount
        ' in Decimal, fanCount 0 raises DivideByZeroException. Where it is divided in Double, the
        ' Infinity result makes CDec raise OverflowException.
        Select Case CalculationMode
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Example: volume 100 over 2 fans gives 11.53 × 50 + 56.792 = 633.292.
                    Formula_FanRPM = CDec(11.53 * Convert.ToDouble(volumeWindQuantity) / fanCount + 56.792)
                End If
            Case PACCalculation.PACCalculationModeKeys.NorF2way _
                 , PACCalculation.PACCalculationModeKeys.KanF2way
                ' Horsepower is Decimal, so Case 6, 8, 10 matches only those exact values, while
                ' 12 To 16 also admits values such as 13.5. Any other horsepower, such as 7 or 11,
                ' matches nothing and returns 0. This mode has no zero-volume guard, so volume 0
                ' still yields a positive speed.
                Select Case horsePower
                    Case 6, 8, 10
                        ' Inverts a linear fit of per-fan volume against speed: speed = (volume
                        ' per fan + intercept) / slope. With volume 0 this gives about 10.54 /
                        ' 0.2687 ≈ 39.2.
                        Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 10.5400988773275) / 0.268721836571163)
                    Case 12 To 16
                        ' Same inverted-linear shape, using the constants that the group below
                        ' also uses.
                        Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 7.91714964537576) / 0.295099349634061)
                End Select
            Case PACCalculation.PACCalculationModeKeys.Oce7b2way _
                , PACCalculation.PACCalculationModeKeys.Oce7capa2way _
                , PACCalculation.PACCalculationModeKeys.Eu7b2way _
                , PACCalculation.PACCalculationModeKeys.Eu7capa2way _
                , PACCalculation.PACCalculationModeKeys.Eu7b3way _
                , PACCalculation.PACCalculationModeKeys.Eu7capa3way _
                , PACCalculation.PACCalculationModeKeys.Asia7b2way _
                , PACCalculation.PACCalculationModeKeys.Asia7c2wayHE _
                , PACCalculation.PACCalculationModeKeys.Asia7c2waySS
                ' Computed entirely in Decimal, so no CDec is needed. The constants equal those of
                ' the 12 To 16 branch above, but there is no horsepower split and no zero guard,
                ' so volume 0 gives about 26.83.
                Formula_FanRPM = (volumeWindQuantity / fanCount + 7.91714964537576D) / 0.295099349634061D
            Case PACCalculation.PACCalculationModeKeys.Mini2fanb
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Example: volume 100 over 2 fans gives (50 + 9.208) / 0.1026 ≈ 577.08.
                    Formula_FanRPM = (volumeWindQuantity / fanCount + 9.208D) / 0.1026D
                End If
            ' R32UL6mini shares this speed curve with G1fanb and R32mini, but Formula_FanInput
            ' gives it a separate input curve.
            Case PACCalculation.PACCalculationModeKeys.G1fanb _
                , PACCalculation.PACCalculationModeKeys.R32mini _
                , PACCalculation.PACCalculationModeKeys.R32UL6mini
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    Formula_FanRPM = (volumeWindQuantity / fanCount + 6.69836337401505D) / 0.113664663654844D
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                ' The zero-volume check comes before the horsepower split, so volume 0 returns 0
                ' for any horsepower.
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Only the listed horsepower values have curves; anything else, such as 9 or
                    ' 10.5, returns 0 even for a nonzero volume.
                    Select Case horsePower
                        Case 8, 10, 12
                            ' Example: volume 100 on 2 fans at 8 horsepower gives (50 + 7.4925) /
                            ' 0.2375 ≈ 242.07.
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 7.4925) / 0.2375)
                        Case 14, 16
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 21.523) / 0.2884)
                        Case Else
                            Formula_FanRPM = 0
                    End Select
                End If

            ' Same structure as Ux5vrf, with its own intercepts and slopes for each horsepower
            ' band.
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    Select Case horsePower
                        Case 8, 10, 12
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 8.6552) / 0.28959)
                        Case 14, 16
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 15.405) / 0.26615)
                        Case Else
                            Formula_FanRPM = 0
                    End Select
                End If

            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Only 8 and 10 horsepower have a curve here.
                    Select Case horsePower
                        Case 8, 10
                            ' There is no intercept, so speed is directly proportional to volume
                            ' per fan; 20.21 over 1 fan gives exactly 100.
                            Formula_FanRPM = CDec(Convert.ToDouble(volumeWindQuantity / fanCount) / 0.2021)
                        Case Else
                            Formula_FanRPM = 0
                    End Select
                End If

            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Reuses the Uxpr5vrf curves with shifted bands: 6 and 8 horsepower take its
                    ' 8–12 curve, and 10 takes its 14–16 curve.
                    Select Case horsePower
                        Case 6, 8
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 8.6552) / 0.28959)
                        Case 10
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 15.405) / 0.26615)
                        Case Else
                            Formula_FanRPM = 0
                    End Select
                End If

            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' 8 To 10 is a range over a Decimal, so 9 and 8.5 match too. This band reuses
                    ' the Ux5vrf 14–16 curve, while 12 reuses the Uxpr5vrf 14–16 curve.
                    Select Case horsePower
                        Case 8 To 10
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 21.523) / 0.2884)
                        Case 12
                            Formula_FanRPM = CDec((Convert.ToDouble(volumeWindQuantity / fanCount) + 15.405) / 0.26615)
                        Case Else
                            Formula_FanRPM = 0
                    End Select
                End If

            ' Unlike most modes, speed here is a quadratic in the total volume rather than the
            ' per-fan volume, and the result is multiplied by fanCount instead of divided. There
            ' is no zero guard, so volume 0 gives the constant term times fanCount, and fanCount 0
            ' gives 0 without throwing.
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                Select Case horsePower
                    Case 8, 10
                        ' Example: volume 100 with 1 fan at 8 horsepower gives −28.532 + 469.427 +
                        ' 10.755 ≈ 451.65.
                        Formula_FanRPM = CDec((-0.00285320473630052 * Math.Pow(Convert.ToDouble(volumeWindQuantity), 2) + 4.69427259158894 * Convert.ToDouble(volumeWindQuantity) + 10.7548391945425) * fanCount)
                    Case 12
                        Formula_FanRPM = CDec((-0.00225579612740948 * Math.Pow(Convert.ToDouble(volumeWindQuantity), 2) + 4.56950922854837 * Convert.ToDouble(volumeWindQuantity) + 11.7688618767831) * fanCount)
                    Case 14, 16
                        Formula_FanRPM = CDec((-0.000304438188811712 * Math.Pow(Convert.ToDouble(volumeWindQuantity), 2) + 3.65548649728521 * Convert.ToDouble(volumeWindQuantity) + 28.8608601547734) * fanCount)
                    Case Else
                        Formula_FanRPM = 0
                End Select

            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Decimal-only inverted linear curve; 23.91 over 1 fan gives (23.91 + 5.6871)
                    ' / 0.2391 ≈ 123.79.
                    Formula_FanRPM = (volumeWindQuantity / fanCount + 5.6871D) / 0.2391D
                End If

            ' Same quadratic-times-fanCount shape as Ux6vrf, but with two horsepower bands instead
            ' of three.
            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                Select Case horsePower
                    Case 8, 10, 12
                        Formula_FanRPM = CDec((-0.00145387161075567 * Math.Pow(Convert.ToDouble(volumeWindQuantity), 2) + 3.92179436006563 * Convert.ToDouble(volumeWindQuantity) + 11.829434054744) * fanCount)
                    Case 14, 16
                        Formula_FanRPM = CDec((-0.000680408561654523 * Math.Pow(Convert.ToDouble(volumeWindQuantity), 2) + 2.28231676835322 * Convert.ToDouble(volumeWindQuantity) + 13.9711172404245) * fanCount)
                    Case Else
                        Formula_FanRPM = 0
                End Select
            Case Else
                If volumeWindQuantity = 0 Then
                    Formula_FanRPM = 0
                Else
                    ' Per-fan volume times about 3.876, plus 14.0 and 0.611. Volume 100 on 1 fan
                    ' gives ≈ 402.24.
                    Formula_FanRPM = CDec((3.876300578034682 * Convert.ToDouble(volumeWindQuantity) / fanCount + 14.0) + 0.6110019646365422)
                End If
        End Select

    End Function

    ''' <summary>
    ''' Formula_FanInput
    ''' </summary>
    Private Function Formula_FanInput(fanRPM As Decimal, fanCount As Integer, horsePower As Decimal, CalculationMode As PACCalculation.PACCalculationModeKeys) As Decimal

        ' Most curves compute a per-fan value, then scale it by fanCount and divide by 1000. The
        ' Ux6vrf, Uxp6vrf and fallback curves use coefficients small enough to skip the division.
        ' As in Formula_FanRPM, an unmatched horsepower leaves the default 0. fanCount is only
        ' ever a multiplier here, so fanCount 0 gives 0 instead of throwing.
        Select Case CalculationMode
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                Else
                    ' Two quadratics split at 400 RPM. Example: 500 RPM on 1 fan gives (100 −
                    ' 124.75 + 59.367) / 1000 = 0.034617.
                    If fanRPM < 400 Then
                        Formula_FanInput = CDec((0.0001 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 0.025 * Convert.ToDouble(fanRPM) + 6.0643) * fanCount / 1000)
                    Else
                        Formula_FanInput = CDec((0.0004 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 0.2495 * Convert.ToDouble(fanRPM) + 59.367) * fanCount / 1000)
                    End If

                End If
            Case PACCalculation.PACCalculationModeKeys.NorF2way _
               , PACCalculation.PACCalculationModeKeys.KanF2way
                ' Horsepower outside 6, 8, 10 and 12 To 16 returns 0. There is no zero-speed
                ' guard, so speed 0 gives the constant term, which for the 6–10 band is negative
                ' (−82.158 per fan before scaling).
                Select Case horsePower
                    Case 6, 8, 10
                        Formula_FanInput = CDec((0.00000251197607045239 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.00136332691849028 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.647379123558631 * Convert.ToDouble(fanRPM) - 82.1580183020366) * fanCount / 1000)
                    Case 12 To 16
                        ' This cubic uses the same coefficients as the upper branch of the group
                        ' below.
                        Formula_FanInput = CDec((-0.00000170238403769272 * Math.Pow(Convert.ToDouble(fanRPM), 3) + 0.00462308250693125 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 2.17771359446513 * Convert.ToDouble(fanRPM) + 338.219735193932) * fanCount / 1000)
                End Select
            Case PACCalculation.PACCalculationModeKeys.Oce7b2way _
                , PACCalculation.PACCalculationModeKeys.Oce7capa2way _
                , PACCalculation.PACCalculationModeKeys.Eu7b2way _
                , PACCalculation.PACCalculationModeKeys.Eu7capa2way _
                , PACCalculation.PACCalculationModeKeys.Eu7b3way _
                , PACCalculation.PACCalculationModeKeys.Eu7capa3way _
                , PACCalculation.PACCalculationModeKeys.Asia7b2way _
                , PACCalculation.PACCalculationModeKeys.Asia7c2wayHE _
                , PACCalculation.PACCalculationModeKeys.Asia7c2waySS
                ' Below 278.3 RPM, a straight line through the origin replaces the cubic, so speed
                ' 0 yields 0 without a separate guard. Example: 200 RPM on 2 fans gives
                ' 0.1923453793 × 200 / 1000 × 2 ≈ 0.07694.
                If fanRPM >= 278.3D Then
                    ' The linear term is multiplied in Decimal and converted before the sum. The
                    ' total is divided by 1000 before multiplying by fanCount, so the per-fan
                    ' value is formed first.
                    Formula_FanInput = CDec((-0.00000170238403769272 * Math.Pow(Convert.ToDouble(fanRPM), 3) + 0.00462308250693125 * Math.Pow(Convert.ToDouble(fanRPM), 2) - Convert.ToDouble(2.17771359446513D * fanRPM) + 338.219735193932) / 1000 * fanCount)
                Else
                    Formula_FanInput = 0.1923453793D * fanRPM / 1000 * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.Mini2fanb
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                Else
                    ' A quartic with no constant term, so the curve is already 0 at speed 0; the
                    ' explicit guard returns that 0 without the Double conversions.
                    Formula_FanInput = CDec((0.00000000009433426259397259 * Math.Pow(Convert.ToDouble(fanRPM), 4) + 0.000000580397715049287 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.0000209184331674273 * Math.Pow(Convert.ToDouble(fanRPM), 2) + Convert.ToDouble(0.0242854925921279D * fanRPM)) / 1000 * fanCount)
                End If
            ' R32UL6mini is not in this group even though it shares the speed curve; it has its
            ' own case further down.
            Case PACCalculation.PACCalculationModeKeys.G1fanb _
                 , PACCalculation.PACCalculationModeKeys.R32mini
                ' Same threshold and low-speed line as the group above, but a different cubic
                ' above it.
                If fanRPM >= 278.3D Then
                    Formula_FanInput = CDec((0.000000453763393170502 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000177391141981128 * Math.Pow(Convert.ToDouble(fanRPM), 2) + Convert.ToDouble(0.0936012439326332D * fanRPM) + 17.2090394844681) / 1000 * fanCount)
                Else
                    Formula_FanInput = 0.1923453793D * fanRPM / 1000 * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                Select Case horsePower
                    Case 8, 10, 12
                        ' Below 250 RPM a line through the origin is used; at or above 250, a
                        ' cubic. Example: 200 RPM on 2 fans at 8 horsepower gives 0.0956 × 200 × 2
                        ' / 1000 = 0.03824.
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.09559999999999999 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            ' Example: 300 RPM on 1 fan gives (18.9 + 38.7 − 6 − 10) / 1000 =
                            ' 0.0416.
                            Formula_FanInput = CDec((0.0000007 * Math.Pow(Convert.ToDouble(fanRPM), 3) + 0.00043 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 0.02 * Convert.ToDouble(fanRPM) - 10) * fanCount / 1000)
                        End If
                    Case 14, 16
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.112 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.0000007 * Math.Pow(Convert.ToDouble(fanRPM), 3) + 0.0003 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 0.0519 * Convert.ToDouble(fanRPM) + 10.133) * fanCount / 1000)
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select

            ' Same two-piece layout as Ux5vrf, with different coefficients.
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                Select Case horsePower
                    Case 8, 10, 12
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.13416 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.000001612 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000226 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.048667 * Convert.ToDouble(fanRPM) + 1.258671) * fanCount / 1000)
                        End If
                    Case 14, 16
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.097952 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.0000015649999999999998 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000108 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.058932 * Convert.ToDouble(fanRPM) + 1.103778) * fanCount / 1000)
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select

            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                Select Case horsePower
                    Case 8, 10
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.15631 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.0000009 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.0003521 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.1708384 * Convert.ToDouble(fanRPM) + 4.8053003) * fanCount / 1000)
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select

            ' Mirrors the speed mapping: 6 and 8 horsepower reuse the Uxpr5vrf 8–12 curves, and 10
            ' reuses its 14–16 curves.
            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                Select Case horsePower
                    Case 6, 8
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.13416 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.000001612 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000226 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.048667 * Convert.ToDouble(fanRPM) + 1.258671) * fanCount / 1000)
                        End If
                    Case 10
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.097952 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.0000015649999999999998 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000108 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.058932 * Convert.ToDouble(fanRPM) + 1.103778) * fanCount / 1000)
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select

            ' 8 To 10 reuses the Ux5vrf 14–16 curves and 12 reuses the Uxpr5vrf 14–16 curves,
            ' matching the speed mapping for this mode.
            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                Select Case horsePower
                    Case 8 To 10
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.112 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.0000007 * Math.Pow(Convert.ToDouble(fanRPM), 3) + 0.0003 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 0.0519 * Convert.ToDouble(fanRPM) + 10.133) * fanCount / 1000)
                        End If
                    Case 12
                        If fanRPM < 250 Then
                            Formula_FanInput = CDec(0.097952 * Convert.ToDouble(fanRPM) * fanCount / 1000)
                        Else
                            Formula_FanInput = CDec((0.0000015649999999999998 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000108 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.058932 * Convert.ToDouble(fanRPM) + 1.103778) * fanCount / 1000)
                        End If
                    Case Else
                        Formula_FanInput = 0
                End Select

            ' No 1000 divisor and no piecewise split; speed 0 gives the constant term times
            ' fanCount.
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                Select Case horsePower
                    Case 8, 10
                        Formula_FanInput = CDec((0.0000000017579367024410698 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.00000027835293734968004 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.000104106841555432 * Convert.ToDouble(fanRPM) + 0.000124264285714503) * fanCount)
                    Case 12
                        Formula_FanInput = CDec((0.0000000016505867372302301 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.00000020965066784008398 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.00008702383382783429 * Convert.ToDouble(fanRPM) + 0.00124761655874289) * fanCount)
                    Case 14, 16
                        Formula_FanInput = CDec((0.00000000124213534698479 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.0000000207839090420773 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.0000283767974864306 * Convert.ToDouble(fanRPM) + 0.00668272472526303) * fanCount)
                    Case Else
                        Formula_FanInput = 0
                End Select

            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                Else
                    ' Linear below 250 RPM and cubic from 250 up. The zero check above returns the
                    ' same 0 that the line would give.
                    If fanRPM < 250 Then
                        Formula_FanInput = 0.1962D * fanRPM * fanCount / 1000
                    Else
                        Formula_FanInput = CDec((0.00000145 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000067532 * Math.Pow(Convert.ToDouble(fanRPM), 2) + Convert.ToDouble(0.046964702D * fanRPM) + 11.299710607) * fanCount / 1000)
                    End If
                End If
            Case PACCalculation.PACCalculationModeKeys.R32UL6mini
                If fanRPM >= 278.3D Then
                    ' Effectively a quadratic, since the cubic term is multiplied by 0. Example:
                    ' 300 RPM on 1 fan gives (65.888758 − 104.502 + 54.9) / 1000 ≈ 0.016287.
                    Formula_FanInput = CDec((Convert.ToDouble(65.888758D - 0.34834D * fanRPM) + 0.00061 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0 * Math.Pow(Convert.ToDouble(fanRPM), 3)) / 1000 * fanCount)
                Else
                    ' Below 278.3 RPM this is a line through the origin, with its own slope rather
                    ' than the 0.1923453793 used by the other 278.3 threshold cases.
                    Formula_FanInput = 0.045472D * fanRPM / 1000 * fanCount
                End If
            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                Select Case horsePower
                    Case 8, 10, 12
                        ' Same coefficients as the Ux6vrf 8 and 10 curve, applied here to 8, 10
                        ' and 12 horsepower.
                        Formula_FanInput = CDec((0.00000000175793670244107 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.000000278352937349680 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.000104106841555432 * Convert.ToDouble(fanRPM) + 0.000124264285714503) * fanCount)
                    Case 14, 16
                        ' The constant term is negative, so speed 0 gives −0.0705 times fanCount.
                        Formula_FanInput = CDec((0.0000000044194448424797504 * Math.Pow(Convert.ToDouble(fanRPM), 3) - 0.0000031953968465127 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.000996679126540216 * Convert.ToDouble(fanRPM) + -0.0705106943021776) * fanCount)
                    Case Else
                        Formula_FanInput = 0
                End Select
            Case Else
                If fanRPM = 0 Then
                    Formula_FanInput = 0
                Else
                    ' Below 200 RPM, a quadratic with no constant, so the value falls to 0 as
                    ' speed does; at 200 and above, a cubic. Neither piece divides by 1000.
                    If fanRPM < 200 Then
                        Formula_FanInput = CDec((0.0000003 * Math.Pow(Convert.ToDouble(fanRPM), 2) + 0.00003 * Convert.ToDouble(fanRPM)) * fanCount)
                    Else
                        Formula_FanInput = CDec((0.00000000127140421327964 * Math.Pow(Convert.ToDouble(fanRPM), 3) + 0.000000190157016828787 * Math.Pow(Convert.ToDouble(fanRPM), 2) - 0.0000560138721752796 * Convert.ToDouble(fanRPM) + 0.012499467445012) * fanCount)
                    End If
                End If
        End Select

    End Function

#End Region


End Class
