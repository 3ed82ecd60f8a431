' Turns temperatures, enthalpies and fan speeds into the values the heat calculation needs, using
' fitted polynomials. It converts saturation temperature to pressure, low-side saturation
' temperature to and from enthalpy, outside temperature to enthalpy and to air specific heat, and
' fan speed to effective airflow. The two pressure formulas pick their coefficients from
' _parent.CalculationMode. The airflow formula takes the mode as an argument instead. None of the
' functions writes state. Every polynomial uses the ^ operator, which works in Double, so each
' result is computed in Double and narrowed to Decimal on return.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "蒸発温度 - 飽和圧力　換算式"
    ''' <summary>
    ''' Returns the high-side pressure for a saturation temperature. It uses a piecewise quadratic
    ''' whose pieces depend on the parent's calculation mode. Modes not listed fall through to a
    ''' single quadratic.
    ''' </summary>
    Private Function Formula_HighPressure(highPressureSaturationTemperature As Decimal) As Decimal   '高圧側
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
                ' The split at 13.5 keeps the two quadratics close where they meet. At 13.5 this
                ' branch gives about 1.13312, and the lower branch would give about 1.13306.
                ' Exactly 13.5 takes this branch.
                If highPressureSaturationTemperature >= 13.5 Then
                    Return 0.000565 * highPressureSaturationTemperature ^ 2 + 0.016848D * highPressureSaturationTemperature + 0.802704 'R32mini
                Else
                    Return 0.000289 * highPressureSaturationTemperature ^ 2 + 0.026894D * highPressureSaturationTemperature + 0.717316 'R32mini
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf
                ' Four pieces are tested in order. The tests compare Doubles against Decimal
                ' literals. A value exactly on a boundary, such as -20.3, 9.8 or 31.5, belongs to
                ' the higher piece.
                If Convert.ToDouble(highPressureSaturationTemperature) < -20.3D Then
                    Return 0.0001607 * highPressureSaturationTemperature ^ 2 + 0.021017 * highPressureSaturationTemperature + 0.65879
                ElseIf -20.3D <= Convert.ToDouble(highPressureSaturationTemperature) AndAlso Convert.ToDouble(highPressureSaturationTemperature) < 9.8D Then
                    Return 0.0002931 * highPressureSaturationTemperature ^ 2 + 0.026163 * highPressureSaturationTemperature + 0.71263
                ElseIf 9.8D <= Convert.ToDouble(highPressureSaturationTemperature) AndAlso Convert.ToDouble(highPressureSaturationTemperature) < 31.5D Then
                    Return 0.0004313 * highPressureSaturationTemperature ^ 2 + 0.023714 * highPressureSaturationTemperature + 0.72628
                Else
                    Return 0.0006364 * highPressureSaturationTemperature ^ 2 + 0.0093113 * highPressureSaturationTemperature + 0.98365
                End If
            ' This mode uses the same two quadratics and the same 13.5 split as the R32mini branch
            ' above.
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf 'MZ1B
                If highPressureSaturationTemperature >= 13.5 Then
                    Return 0.000565 * highPressureSaturationTemperature ^ 2 + 0.016848D * highPressureSaturationTemperature + 0.802704 'R32mini
                Else
                    Return 0.000289 * highPressureSaturationTemperature ^ 2 + 0.026894D * highPressureSaturationTemperature + 0.717316 'R32mini
                End If
            Case Else
                ' Example: at 10 this gives 0.0497087 + 0.18507726 + 0.767150948 ≈ 1.00194.
                Return 0.000497087 * highPressureSaturationTemperature ^ 2 _
                            + 0.018507726 * highPressureSaturationTemperature _
                            + 0.767150948
        End Select
    End Function

    ''' <summary>
    ''' Returns the low-side pressure for a saturation temperature. The mode-specific branches are
    ''' identical to Formula_HighPressure's. Only the fallback case differs, using a cubic instead
    ''' of a quadratic, so a change to a shared branch must be made in both functions to keep them
    ''' equal.
    ''' </summary>
    Private Function Formula_LowPressure(lowPressureSaturationTemperature As Decimal) As Decimal      '低圧側
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
                If lowPressureSaturationTemperature >= 13.5 Then
                    Return 0.000565 * lowPressureSaturationTemperature ^ 2 + 0.016848D * lowPressureSaturationTemperature + 0.802704 'R32mini
                Else
                    Return 0.000289 * lowPressureSaturationTemperature ^ 2 + 0.026894D * lowPressureSaturationTemperature + 0.717316 'R32mini
                End If
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf
                If Convert.ToDouble(lowPressureSaturationTemperature) < -20.3D Then
                    Return 0.0001607 * lowPressureSaturationTemperature ^ 2 + 0.021017 * lowPressureSaturationTemperature + 0.65879
                ElseIf -20.3D <= Convert.ToDouble(lowPressureSaturationTemperature) AndAlso Convert.ToDouble(lowPressureSaturationTemperature) < 9.8D Then
                    Return 0.0002931 * lowPressureSaturationTemperature ^ 2 + 0.026163 * lowPressureSaturationTemperature + 0.71263
                ElseIf 9.8D <= Convert.ToDouble(lowPressureSaturationTemperature) AndAlso Convert.ToDouble(lowPressureSaturationTemperature) < 31.5D Then
                    Return 0.0004313 * lowPressureSaturationTemperature ^ 2 + 0.023714 * lowPressureSaturationTemperature + 0.72628
                Else
                    Return 0.0006364 * lowPressureSaturationTemperature ^ 2 + 0.0093113 * lowPressureSaturationTemperature + 0.98365
                End If
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf 'MZ1B
                If lowPressureSaturationTemperature >= 13.5 Then
                    Return 0.000565 * lowPressureSaturationTemperature ^ 2 + 0.016848D * lowPressureSaturationTemperature + 0.802704 'R32mini
                Else
                    Return 0.000289 * lowPressureSaturationTemperature ^ 2 + 0.026894D * lowPressureSaturationTemperature + 0.717316 'R32mini
                End If
            Case Else
                ' Example: at 0 only the constant remains, giving 0.69469. At 10 the result is
                ' about 0.0014 + 0.0302 + 0.2536 + 0.6947 ≈ 0.9799.
                Return 0.00000139984196792812 * lowPressureSaturationTemperature ^ 3 _
                        + 0.000301810683585306 * lowPressureSaturationTemperature ^ 2 _
                        + 0.0253639327176059 * lowPressureSaturationTemperature _
                        + 0.6946940401574
        End Select
    End Function
#End Region

#Region "低圧側飽和温度 - エンタルピー　換算式"
    Private Function Formula_LowPressureSaturationEnthalpy(saturationTemperature As Decimal) As Decimal
        ' Cubic in the saturation temperature, with no mode dependence. At 0 it returns 9.41351.
        ' At 10 it returns about 0.2955 + 2.3721 + 17.3341 + 9.4135 ≈ 29.415. The coefficients are
        ' the same as Formula_OutsideTemperatureEnthalpy's.
        Return 0.000295465 * saturationTemperature ^ 3 _
                    + 0.02372061 * saturationTemperature ^ 2 _
                    + 1.733412246 * saturationTemperature + 9.41350948
    End Function
#End Region

#Region "低圧側飽和温度 - エンタルピー　逆関数"
    Private Function Formula_LowPressureSaturationTemperatureFromEnthalpy(enthalpy As Decimal) As Decimal
        ' Separately fitted cubic, not an algebraic inverse of the function above, so a round trip
        ' is approximate. Feeding in 29.415, the enthalpy for 10, returns about 10.16. Feeding in
        ' 9.4135, the enthalpy for 0, returns about -0.08.
        Return 0.000004212 * enthalpy ^ 3 _
                   - 0.004427395 * enthalpy ^ 2 _
                   + 0.678701684 * enthalpy - 6.07886029
    End Function
#End Region

#Region "外気温度 - エンタルピー　換算式"
    Private Function Formula_OutsideTemperatureEnthalpy(outsideTemperature As Decimal) As Decimal
        ' Same cubic and coefficients as Formula_LowPressureSaturationEnthalpy, applied to outside
        ' air temperature. Editing one does not change the other.
        Return 0.000295465 * outsideTemperature ^ 3 _
                    + 0.02372061 * outsideTemperature ^ 2 _
                    + 1.733412246 * outsideTemperature + 9.41350948
    End Function
#End Region

#Region "外気温度 - 空気比熱(kj/kg・℃)　換算式"
    Private Function Formula_AirRateCapacity(outsideTemperature As Decimal) As Decimal
        ' Linear in outside temperature. At 0 it returns about 0.77804, and at 20 about 0.0645 +
        ' 0.7780 ≈ 0.8426.
        Return 0.0032258064516129032 * outsideTemperature + 0.7780429594272077
    End Function
#End Region

#Region "有効風量"
    ''' <summary>
    ''' Computes effective airflow as a per-fan value from fan speed, multiplied by fanCount. The
    ''' coefficients depend on the mode passed in and, for some modes, on horsePower. A horsePower
    ''' that matches no listed case returns 0 rather than raising an error. Nonzero low speeds can
    ''' give a negative result wherever the per-fan formula has a negative intercept. For example,
    ''' MiniVRF at 50 rpm gives 0.0865 × 50 − 4.8614 ≈ −0.54 per fan.
    ''' </summary>
    Private Function Formula_CapacityWindQuantity(fanRPM As Decimal, fanCount As Integer, horsePower As Decimal, CalculationMode As PACCalculation.PACCalculationModeKeys) As Decimal
        Select Case CalculationMode
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                ' Every branch guards zero speed first. Without it, the negative intercepts would
                ' make a stopped fan report negative airflow.
                If fanRPM = 0D Then Return 0D
                Return (0.0865 * fanRPM - 4.8614) * fanCount
            Case PACCalculation.PACCalculationModeKeys.NorF2way,
                PACCalculation.PACCalculationModeKeys.KanF2way
                If fanRPM = 0D Then Return 0D
                ' horsePower is a Decimal, so an inclusive range such as 12 To 16 also matches
                ' fractional values like 13.5. A value such as 7 matches nothing and yields 0.
                ' Example: mode NorF2way, 8 hp, 800 rpm, 2 fans gives (214.977 − 10.540) × 2 ≈
                ' 408.87.
                Select Case horsePower
                    Case 6, 8, 10 '標準ファン
                        Return (0.268721836571163 * fanRPM - 10.5400988773275) * fanCount
                    Case 12 To 16 '大風量ファン
                        Return (0.295099349634061 * fanRPM - 7.91714964537576) * fanCount
                    Case Else
                        Return 0
                End Select
            ' These modes ignore horsePower and always use the same line as the 12 To 16 branch of
            ' NorF2way.
            Case PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Oce7capa2way, PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.Eu7capa2way,
                 PACCalculation.PACCalculationModeKeys.Eu7b3way, PACCalculation.PACCalculationModeKeys.Eu7capa3way
                If fanRPM = 0D Then Return 0D
                Return (0.295099349634061D * fanRPM - 7.91714964537576D) * fanCount
            Case PACCalculation.PACCalculationModeKeys.Mini2fanb
                If fanRPM = 0D Then Return 0D
                Return (0.1026D * fanRPM - 9.208D) * fanCount 'V1.44
            Case PACCalculation.PACCalculationModeKeys.G1fanb,
                PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
                If fanRPM = 0D Then Return 0D
                Return (0.113664663654844D * fanRPM - 6.69836337401505D) * fanCount 'V1.18
            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    Case 8, 10, 12
                        Return (0.2375 * fanRPM - 7.4925) * fanCount
                    Case 14, 16
                        Return (0.2884 * fanRPM - 21.523) * fanCount
                    Case Else
                        Return 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    Case 8, 10, 12
                        Return (0.28959 * fanRPM - 8.6552) * fanCount
                    Case 14, 16
                        Return (0.26615 * fanRPM - 15.405) * fanCount
                    Case Else
                        Return 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    Case 8, 10
                        ' This line has no intercept, so its per-fan airflow is directly
                        ' proportional to speed.
                        Return (0.2021 * fanRPM) * fanCount
                    Case Else
                        Return 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    Case 6, 8
                        ' These coefficients repeat Uxpr5vrf's 8–12 hp line, and the 10 hp case
                        ' below repeats its 14–16 hp line.
                        Return (0.28959 * fanRPM - 8.6552) * fanCount
                    Case 10
                        Return (0.26615 * fanRPM - 15.405) * fanCount
                    Case Else
                        Return 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    ' The range 8 To 10 includes 9 and fractional values. It uses the same line as
                    ' Ux5vrf's 14 and 16 hp case, while 12 hp uses Uxpr5vrf's 14–16 hp line.
                    Case 8 To 10
                        Return (0.2884 * fanRPM - 21.523) * fanCount
                    Case 12
                        Return (0.26615 * fanRPM - 15.405) * fanCount
                    Case Else
                        Return 0
                End Select
                '2012/8/13 Ux6 追加
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    '    Y = 0.000040483X^2 + 0.207392070×X - 1.93469137710441
                    Case 8, 10
                        ' Quadratic in speed. Example: 8 hp at 1000 rpm with one fan gives 40.483
                        ' + 207.392 − 1.935 ≈ 245.94.
                        Return (0.0000404829210257334 * _
                            (fanRPM ^ 2) + 0.207392070262747 * _
                            fanRPM - 1.93469137710441) * fanCount
                    'Y = 0.00003353X^2 + 0.2140×X - 2.2407
                    Case 12
                        Return (0.0000335330932083012 * _
                            fanRPM ^ 2 + 0.214038564644745 * _
                            fanRPM - 2.24065706389924) * fanCount
                    'Y = 0.00000671321X^2 + 0.2730×X - 7.85819051359695
                    Case 14, 16
                        Return (0.0000067132102394122195 * _
                             (fanRPM ^ 2) + 0.272953258976384 * _
                             (fanRPM) - 7.85819051359695) * fanCount
                    Case Else
                        Return 0
                End Select
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf 'MZ1BL
                If fanRPM = 0D Then Return 0D
                Return (0.2391D * fanRPM - 5.6871D) * fanCount
                '2013/1/11 Uxp6 追加
            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                If fanRPM = 0D Then Return 0D
                Select Case horsePower
                    'Y = 0.0000323999367499099X^2 + 0.250778030877402×X - 2.6992400662706
                    Case 8, 10, 12
                        Return (0.0000323999367499099 * _
                            fanRPM ^ 2 + 0.250778030877402 * _
                            fanRPM - 2.6992400662706) * fanCount
                    'Y = 0.0000839842651041211X^2 + 0.425686807061767×X - 5.27321123435107
                    Case 14, 16
                        ' For 14 and 16 hp the squared term is larger than in the 8–12 hp line, so
                        ' this branch grows faster at high speeds.
                        Return (0.0000839842651041211 * fanRPM ^ 2 + 0.425686807061767 * fanRPM - 5.27321123435107) * fanCount
                    Case Else
                        Return 0
                End Select
            Case Else
                If fanRPM = 0D Then Return 0D
                ' Fallback for any mode not listed above. For example, 600 rpm with one fan gives
                ' 154.787 − 3.769 ≈ 151.02.
                Return (0.2579787234042553 * fanRPM - 3.769345238095238) * fanCount
        End Select
    End Function
#End Region

End Class
