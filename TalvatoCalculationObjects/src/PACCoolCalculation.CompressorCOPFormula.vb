' Maps a compressor's compression ratio to a Decimal performance value using piecewise polynomial
' curves, with the curve family chosen by the calculation mode passed in. The single private
' function reads no fields and keeps no state, so calls can come in any order and the same two
' arguments always give the same result. Each mode splits the ratio range at a threshold, with one
' fitted polynomial below it and another above it. The arithmetic runs in Double and is converted
' back to Decimal on return.
Partial Public Class PACCoolCalculation : Inherits PACCalculationBase

#Region " Formulas "

#Region " Compressor COP "
	''' <summary>
	''' Several modes share coefficient sets, so changing one curve means checking every Case that
	''' repeats it. The input is not range-checked: a ratio of 0 returns each branch's constant
	''' term. A ratio large enough to push the result outside Decimal's range makes the final CType
	''' throw OverflowException.
	''' </summary>
	Private Function Formula_CompCOP(ByVal compressionRatio As Decimal, ByVal CalculationMode As PACCalculation.PACCalculationModeKeys) As Decimal

		' Evaluate the compressor COP
		Select Case CalculationMode
			Case PACCalculation.PACCalculationModeKeys.MiniVRF
				If Convert.ToDouble(compressionRatio) <= 3.5 Then
					' Quartic fit for ratios up to and including 3.5; for example, a ratio of 3
					' gives -46.2024 + 149.9715 - 172.638 + 74.199 - 2.0523 ≈ 3.278.
					Return CType(-0.5704 * Math.Pow(Convert.ToDouble(compressionRatio), 4) + 5.5545 * Math.Pow(Convert.ToDouble(compressionRatio), 3) - 19.182 * Math.Pow(Convert.ToDouble(compressionRatio), 2) + 24.733 * Convert.ToDouble(compressionRatio) - 2.0523, Decimal)
				Else
					' Above 3.5 a different quartic takes over; at a ratio of 4 it gives 2.0224 -
					' 12.2176 + 28.44 - 31.5668 + 14.884 ≈ 1.562.
					Return CType(0.0079 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 0.1909 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 1.7775 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 7.8917 * Convert.ToDouble(compressionRatio) + 14.884, Decimal)
				End If
			Case PACCalculation.PACCalculationModeKeys.Renewal
				' Renewal uses the same two polynomials as Case Else but switches at 4.3 instead
				' of 4, so a ratio of 4.2 takes the sixth-degree curve here and the quadratic
				' there.
				If Convert.ToDouble(compressionRatio) <= 4.3 Then
					Return CType(0.144837811 * Math.Pow(Convert.ToDouble(compressionRatio), 6) - 2.86484088 * Math.Pow(Convert.ToDouble(compressionRatio), 5) + 23.6629394 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 104.804782 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 263.977262 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 362.535656 * Convert.ToDouble(compressionRatio) + 218.966178, Decimal)
				Else
					' At a ratio of 5 this quadratic gives 0.9927 - 4.7169 + 5.4630 ≈ 1.739.
					Return CType(0.039708513 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 0.943384012 * Convert.ToDouble(compressionRatio) + 5.46298886, Decimal)
				End If
			' These modes reuse the Renewal sixth-degree curve up to 4.3 but switch to a different
			' quadratic above it.
			Case PACCalculation.PACCalculationModeKeys.Nor6N3way, PACCalculation.PACCalculationModeKeys.Ren6N3way, PACCalculation.PACCalculationModeKeys.NorF2way, PACCalculation.PACCalculationModeKeys.Oce7b2way, PACCalculation.PACCalculationModeKeys.Oce7capa2way, PACCalculation.PACCalculationModeKeys.A2W6N3Way, PACCalculation.PACCalculationModeKeys.Mini2fanb, PACCalculation.PACCalculationModeKeys.Eu7b2way, PACCalculation.PACCalculationModeKeys.Eu7capa2way, PACCalculation.PACCalculationModeKeys.KanF2way, PACCalculation.PACCalculationModeKeys.Eu7b3way, PACCalculation.PACCalculationModeKeys.Eu7capa3way, PACCalculation.PACCalculationModeKeys.Ux5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5vrf, PACCalculation.PACCalculationModeKeys.Ulr5vrf, PACCalculation.PACCalculationModeKeys.Uxpr5yvrf, PACCalculation.PACCalculationModeKeys.Asia7b2way, PACCalculation.PACCalculationModeKeys.Asia7c2wayHE, PACCalculation.PACCalculationModeKeys.Asia7c2waySS, PACCalculation.PACCalculationModeKeys.Uxkr5vrf
				If Convert.ToDouble(compressionRatio) <= 4.3 Then
					Return CType(0.144837811 * Math.Pow(Convert.ToDouble(compressionRatio), 6) - 2.86484088 * Math.Pow(Convert.ToDouble(compressionRatio), 5) + 23.6629394 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 104.804782 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 263.977262 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 362.535656 * Convert.ToDouble(compressionRatio) + 218.966178, Decimal)
				Else
					' At a ratio of 5: 0.9229 - 4.0131 + 4.9396 ≈ 1.849.
					Return CType(0.036916746203 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 0.802627194565 * Convert.ToDouble(compressionRatio) + 4.939607565093, Decimal)
				End If
			Case PACCalculation.PACCalculationModeKeys.Ux6vrf, PACCalculation.PACCalculationModeKeys.Uxp6vrf
				' Both sides of the 3.85 threshold use cubic fits rather than the higher-degree
				' curves of other modes.
				If Convert.ToDouble(compressionRatio) <= 3.85 Then
					Return CType(-0.0530669024325052 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 1.36558983338465 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 8.71644544379397 * Convert.ToDouble(compressionRatio) + 19.0911535913191, Decimal)
				Else
					' At a ratio of 5 this cubic gives 0.2621 - 0.8485 - 0.5933 + 3.5839 ≈ 2.404.
					Return CType(0.00209677076275565 * Math.Pow(Convert.ToDouble(compressionRatio), 3) - 0.0339416909346541 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 0.118664483114978 * Convert.ToDouble(compressionRatio) + 3.583895217727, Decimal)
				End If
				'2Fan height g1fanb
			Case PACCalculation.PACCalculationModeKeys.G1fanb
				If Convert.ToDouble(compressionRatio) <= 3.4 Then
					' The linear term multiplies the Decimal ratio by a Decimal literal, so that
					' term is computed in Decimal and widened to Double when added to the other
					' terms.
					Return CType(0.0728331931479326 * Math.Pow(Convert.ToDouble(compressionRatio), 6) - 2.09865424981879 * Math.Pow(Convert.ToDouble(compressionRatio), 5) + 21.7019506330221 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 110.314976362362 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 299.61602780658 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 420.902217748568D * compressionRatio + 247.233196102758, Decimal)
				Else
					' At a ratio of 4: -0.4096 + 2.7552 - 6.668 + 6.9202 ≈ 2.598.
					Return CType(-0.0064 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 0.1722 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 1.667 * Convert.ToDouble(compressionRatio) + 6.9202, Decimal)
				End If
			Case PACCalculation.PACCalculationModeKeys.R32mini, PACCalculation.PACCalculationModeKeys.R32UL6mini
				If Convert.ToDouble(compressionRatio) <= 3.4 Then
					' Same threshold of 3.4 and the same mixed Decimal linear term as G1fanb, but
					' with its own coefficients.
					Return CType(0.00665 * Math.Pow(Convert.ToDouble(compressionRatio), 6) - 0.211615 * Math.Pow(Convert.ToDouble(compressionRatio), 5) + 2.66286 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 17.078659 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 59.528777 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 108.716003D * compressionRatio + 86.063415, Decimal)
				Else
					' At a ratio of 4: -0.3955 + 2.8417 - 7.1037 + 7.5272 ≈ 2.870.
					Return CType(-0.00618 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 0.177609 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 1.77592 * Convert.ToDouble(compressionRatio) + 7.527207, Decimal)
				End If
				'R32 line up
			Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
				If Convert.ToDouble(compressionRatio) <= 4.3 Then
					' Uses its own sixth-degree fit up to 4.3; above it, the quadratic carries the
					' shared multi-mode coefficients with the leading one rounded.
					Return CType(0.19924 * Math.Pow(Convert.ToDouble(compressionRatio), 6) - 3.76516 * Math.Pow(Convert.ToDouble(compressionRatio), 5) + 29.65203 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 125.22444 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 301.42582 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 397.28172D * compressionRatio + 231.52126, Decimal)
				Else
					Return CType(0.0369167462 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 0.802627194565D * compressionRatio + 4.939607565093, Decimal)
				End If
			Case Else
				' This comparison uses the Decimal directly, with no Double conversion, and
				' applies to any mode value not named in an earlier Case.
				If compressionRatio <= 4 Then
					Return CType(0.144837811 * Math.Pow(Convert.ToDouble(compressionRatio), 6) - 2.86484088 * Math.Pow(Convert.ToDouble(compressionRatio), 5) + 23.6629394 * Math.Pow(Convert.ToDouble(compressionRatio), 4) - 104.804782 * Math.Pow(Convert.ToDouble(compressionRatio), 3) + 263.977262 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 362.535656 * Convert.ToDouble(compressionRatio) + 218.966178, Decimal)
				Else
					Return CType(0.039708513 * Math.Pow(Convert.ToDouble(compressionRatio), 2) - 0.943384012 * Convert.ToDouble(compressionRatio) + 5.46298886, Decimal)
				End If
		End Select
	End Function
#End Region

#End Region

End Class
