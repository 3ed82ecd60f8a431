' Adds to PACCoolCalculation a cooling pass that fills _resultBase2 for the outside-temperature
' case. It starts from the precomputed _pre values and compares against _resultBase1 and, when
' present, the reference calculation in _parent.StCalc. It first derives airflow and mass
' quantity, then temperature differences, pressures, compression ratio and inputs. Mode-dependent
' correction passes may then raise the high pressure, recalculate the compression ratio or
' re-derive saturation temperatures, and DeltaTe is repeatedly rescaled from DeltaTc through their
' first-pass quotient, so the order of these updates matters. It finishes with the capacity ratio,
' per-unit fan speeds, compressor and fan input, input ratio and COP; _resultBase1 and the _pre
' fields must already be filled before it runs.
Partial Public Class PACCoolCalculation
	Inherits PACCalculationBase

#Region " Fields "


#End Region

#Region " Methods "

			''' <summary>
			''' Overwrites _resultBase2 in place. Early quantities and DeltaTc are measured against
			''' _defaultOutsideTemperature, while the mode selection and one correction use
			''' _parent.OutsideTemperature, so the two temperatures matter at different steps.
			''' </summary>
			Private Sub CalculationOutsideTemperature35()

					' These save variables snapshot _resultBase2 fields before later passes
					' overwrite them; later steps compare against them to tell whether a
					' correction actually changed a value, or restore from them.
					Dim saveDeltaTc As Decimal
					Dim saveHighPressureSaturationTemperature As Decimal
					Dim saveHighPressureSaturationTemperature2 As Decimal
					Dim saveHighPressure As Decimal
					Dim outsideHighPressureSaturationTemperature As Decimal
					Dim saveCompressionRatio As Decimal
					Dim saveOutsideMassQuantity As Decimal

					' Air capacity follows the default outside dry bulb, and each unit's airflow
					' from its rated cool fan speed is summed into a total that is reset first, so
					' a repeated call does not accumulate.
					_resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
					_resultBase2.OutsideVolumeWindQuantity = 0
					For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
							result.VolumeWindQuantity = Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
							_resultBase2.OutsideVolumeWindQuantity += result.VolumeWindQuantity
					Next

					' When AirRatioCapacity is zero, the mass quantity keeps whatever value it
					' already held.
					If _resultBase2.AirRatioCapacity <> 0 Then
							_resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
					End If

					' DeltaTc is the gap between the precomputed high-side saturation temperature
					' and the outside dry bulb, and DeltaTe is the gap between indoor wet bulb and
					' the low-side saturation temperature. Their quotient is kept so later steps
					' can rescale DeltaTe whenever DeltaTc moves.
					_resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
					saveDeltaTc = _resultBase2.DeltaTc
					_resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
					If _resultBase2.DeltaTe <> 0 Then
							_resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
					End If
					' Adding DeltaTc back gives the same value as
					' _preHighPressureSaturationTemperature; the saved copy is later passed to the
					' compression-ratio calculation and the F2way low-side correction.
					_resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
					saveHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature
					_resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
					' Both pressures are offset by 0.1 before dividing; when the guard fails, the
					' ratio keeps its old value.
					If _preLowPressure + 0.1D <> 0 Then
							_resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
					End If
					' Compressor input here is the precomputed capacity over the COP for the
					' first-pass ratio, and it is compared with _preCompInput below to decide
					' whether the ratio is recalculated.
					_resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
					If _resultBase2.CompCOP <> 0 Then
							_resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
					End If
					_resultBase2.FanInput = 0
					For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
							result.FanInput = Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
							_resultBase2.FanInput += result.FanInput
					Next
					_resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput




					'１２４－５　電流比
					If _resultBase1.OutsideInput <> 0 Then
							_resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
					End If
					' Raises the high pressure to at least _preHighPressure_Ratio2point1, and
					' SaveHighPressure records the raised value for the mass-quantity check
					' further down.
					If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
							_resultBase2.HighPressure = _preHighPressure_Ratio2point1
					End If
					_resultBase2.SaveHighPressure = _resultBase2.HighPressure

					'高圧－５−１１６　圧縮比
					If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then
							_resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
					End If

					'高圧－５−１１８　飽和温度
					If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
							_resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
					Else
							_resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
					End If
					outsideHighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
					' This is the reference for detecting whether any later correction altered the
					' high-side saturation temperature.
					saveHighPressureSaturationTemperature2 = _resultBase2.HighPressureSaturationTemperature

					' Corrections run only when both differences are nonzero. If compressor input
					' exceeds _preCompInput, the ratio is recalculated. The saturation temperature
					' is then re-derived always for the four listed modes, and for the other modes
					' only when the ratio actually changed.
					If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
							saveCompressionRatio = _resultBase2.CompressionRatio
							If _resultBase2.CompInput > _preCompInput Then
									_resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe,
							saveHighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
							End If

							If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Renewal _
											Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.MiniVRF _
											Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Nor6N3way _
											Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Ren6N3way _
											Or _resultBase2.CompressionRatio <> saveCompressionRatio Then
									_resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
							End If
					End If
					' When the temperature moved, DeltaTc follows it and DeltaTe is rescaled by
					' the stored quotient, keeping the first-pass proportion. For example, DeltaTc
					' 15 and DeltaTe 10 give 1.5, so a new DeltaTc of 18 yields DeltaTe 12, and
					' with indoor wet bulb 19 the low-side saturation becomes 7.
					If _resultBase2.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
							_resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
					End If
					If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
							_resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
					End If

					'高圧－５−１２６　低圧の飽和温度
					_resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

					If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
							_resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
					Else
							_resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
					End If
					' saveHighPressure keeps the pressure from before the optional pass below; the
					' F2way steps later use it and compare it with MaxPressure.
					saveHighPressure = _resultBase2.HighPressure
					_resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
					' For these modes the ratio is rebuilt from the new high and low pressures,
					' while in Normal mode it stays as set above.
					If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Renewal _
									Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.MiniVRF _
									Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Nor6N3way _
									Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Ren6N3way _
									Or _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
							_resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
					End If


					Dim bOK As Boolean
					bOK = False

					' bOK selects a second correction pass. Normal takes it only above 43 degrees
					' actual outside dry bulb, Renewal never takes it, and MiniVRF, Nor6N3way,
					' Ren6N3way and NorF2way always do; any other mode keeps False.
					Select Case _parent.CalculationMode
							Case PACCalculation.PACCalculationModeKeys.Normal
									If _parent.OutsideTemperature.CoolDB > 43 Then
											bOK = True
									End If
							Case PACCalculation.PACCalculationModeKeys.Renewal
									bOK = False

							Case PACCalculation.PACCalculationModeKeys.MiniVRF
									bOK = True

							Case PACCalculation.PACCalculationModeKeys.Nor6N3way
									bOK = True

							Case PACCalculation.PACCalculationModeKeys.Ren6N3way
									bOK = True

							Case PACCalculation.PACCalculationModeKeys.NorF2way
									bOK = True
					End Select
					If bOK = True Then

							' NorF2way corrects from the pre-pass pressure, while the other modes
							' use the actual outside dry bulb and the current temperature
							' differences.
							If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
									_resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(saveHighPressure, _resultBase2.HighPressureSaturationTemperature)
							Else
									_resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature2(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature)
							End If

							' If the temperature came back unchanged, DeltaTc is restored to the
							' first value derived from the precomputed saturation temperature,
							' undoing the earlier update.
							If _resultBase2.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
									_resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
							Else
									_resultBase2.DeltaTc = saveDeltaTc
							End If
							If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
									_resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
							End If

							'低圧の飽和温度
							_resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

							If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
									_resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
							Else
									_resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
							End If

							' This F2way low-side correction runs after HighPressure is derived,
							' so it affects LowPressure and the ratio but not HighPressure.
							If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
									_resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(saveHighPressure, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, saveHighPressureSaturationTemperature)
							End If

							_resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
							_resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)


					End If

					' After the F2way low-side adjustment the stored quotient no longer matches,
					' so DeltaTe and the quotient are rebuilt from the actual low-side
					' temperature; a zero DeltaTe sets the quotient to zero.
					If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
							_resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
							If _resultBase2.DeltaTe = 0 Then
									_resultBase2.DeltaTcDivideDeltaTe = 0
							Else
									_resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
							End If


							' At exactly MaxPressure only the ratio is recalculated; the
							' saturation temperature is re-derived only when the pre-pass pressure
							' is strictly above it.
							If saveHighPressure >= _parent.MaxPressure Then
									_resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe,
							_resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
							End If

							If saveHighPressure > _parent.MaxPressure Then
									Dim savedeltaTk As Decimal = _resultBase2.HighPressureSaturationTemperature


									'５２－１３１　高圧の飽和温度を計算する
									_resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)
									If _resultBase2.HighPressureSaturationTemperature <> savedeltaTk Then
											_resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
									End If
							End If

							' A zero quotient forces DeltaTe to zero, which makes the capacity
							' ratio computed below zero whenever its reference is nonzero.
							If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
									_resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
							Else
									_resultBase2.DeltaTe = 0
							End If


					End If

					' CapacityRatio scales this pass's DeltaTe against a reference DeltaTe, times
					' _forCalcCapacityRatio. With StCalc present, the reference is its cooling
					' ResultBase1 when the factor is 1 and its ResultBase2 otherwise; without it,
					' the reference is this object's _resultBase1. For example, DeltaTe 12 over 10
					' with factor 1 gives 1.2, and a zero reference or factor leaves the previous
					' value.
					If _parent.StCalc Is Nothing = False Then
							If _forCalcCapacityRatio = 1 Then
									If _parent.StCalc.Cool.ResultBase1.DeltaTe <> 0 And Me._forCalcCapacityRatio <> 0 Then
											_resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _parent.StCalc.Cool.ResultBase1.DeltaTe) * Me._forCalcCapacityRatio
									End If
							Else
									If _parent.StCalc.Cool.ResultBase2.DeltaTe <> 0 And Me._forCalcCapacityRatio <> 0 Then
											_resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _parent.StCalc.Cool.ResultBase2.DeltaTe) * Me._forCalcCapacityRatio
									End If
							End If
					Else
							If _resultBase1.DeltaTe <> 0 And Me._forCalcCapacityRatio <> 0 Then
									_resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * Me._forCalcCapacityRatio
							End If
					End If

					' For NorF2way with a factor above 100 and indoor wet bulb below 19, the ratio
					' is recomputed without the factor, replacing the value above.
					If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way AndAlso _
									(Me._forCalcCapacityRatio > 100 And _parent.InsideTemperature.CoolWB < 19) Then
							If _parent.StCalc Is Nothing = False Then
									If _parent.StCalc.Cool.ResultBase2.DeltaTe <> 0 Then
											_resultBase2.CapacityRatio = (_resultBase2.DeltaTe) / _parent.StCalc.Cool.ResultBase2.DeltaTe
									End If
									If _parent.StCalc.Cool.ResultBase2.DeltaTe <> 0 Then
											_resultBase2.CapacityRatio = (_resultBase2.DeltaTe) / _parent.StCalc.Cool.ResultBase2.DeltaTe
									End If
							Else
									If _resultBase1.DeltaTe <> 0 Then
											_resultBase2.CapacityRatio = (_resultBase2.DeltaTe) / _resultBase1.DeltaTe
									End If
							End If
					End If

					' DeltaT uses the final saturation temperature, so it can differ from DeltaTc
					' when a restore left DeltaTc at its saved value.
					_resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

					'１３５　Mass Quantity for all Outdoor Units
					saveOutsideMassQuantity = _resultBase2.OutsideMassQuantity
					' SaveHighPressure was raised to at least the floor, so this holds only when
					' it sits exactly at _preHighPressure_Ratio2point1.
					If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
							_resultBase2.OutsideMassQuantity = (_resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc))
					End If

					'１３６　Volume quantity sum for all Outdoor units

					_resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity
					' Each unit's airflow is scaled by the new total mass over the saved total
					' mass, so every unit keeps its share; for example, a unit at 40 of 100 stays
					' at 40 when the mass is unchanged. Fan speed is then derived back from that
					' airflow.
					For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
							result.WindQuantity = (result.VolumeWindQuantity * _resultBase2.OutsideMassQuantity) / saveOutsideMassQuantity
							result.FanRPM = Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
					Next


					' Final compressor input uses rated capacity times CapacityRatio rather than
					' _preCapacity, and fan input now uses the derived fan speeds instead of the
					' rated ones.
					_resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
					If _resultBase2.CompCOP <> 0 Then
							_resultBase2.CompInput = ((_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / _resultBase2.CompCOP)
					End If
					_resultBase2.FanInput = 0
					For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
							result.FanInput = Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
							_resultBase2.FanInput += result.FanInput
					Next
					_resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

					'１２４－５　電流比
					If _resultBase1.OutsideInput <> 0 Then
							_resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
					End If
					' Once InputRatio is set, this denominator equals this pass's OutsideInput, so
					' COP is capacity over total outdoor input; a zero base input leaves COP
					' unchanged.
					If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0 Then
							_resultBase2.COP = ((_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / (_resultBase1.OutsideInput * _resultBase2.InputRatio))
					End If

			End Sub


#End Region

	End Class
