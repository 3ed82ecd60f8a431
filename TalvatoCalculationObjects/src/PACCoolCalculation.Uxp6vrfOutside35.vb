' Works out cooling performance at the default outside temperature into _resultBase2, starting
' from the earlier stage's pressures and saturation temperatures (the _pre* fields) and comparing
' against the baseline in _resultBase1, which must already be filled in. A first pass finds air
' flow, compression ratio and compressor and fan input. The high pressure is then raised to a
' lower bound, and the condensing and evaporating temperature differences are worked again through
' the Flowchart_* helpers, which keep the DeltaTc/DeltaTe ratio between passes. Last, the capacity
' ratio is capped and derated, fan air flow and RPM are rescaled, and input ratio and COP are
' worked out.
Imports Talvato.BusinessObjects.Piping

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase


    ' 変数名変更（AU_改版）

#Region "計算ロジック"

#Region "35℃計算"
    ''' <summary>
    ''' Writes into _resultBase2 and _beforeRevisionCapacityRatio and returns nothing.
    ''' calcSubCapaRaito and calcSubInputRaito act only as upper caps on the capacity ratio and
    ''' input ratio, and only when the indoor/outdoor capacity ratio is over 100 and the indoor
    ''' wet-bulb is low.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_Uxp6vrf(calcSubCapaRaito As Decimal, calcSubInputRaito As Decimal)

        ' This value is the divisor that turns the summed volume air flow into
        ' OutsideMassQuantity, and later the factor that turns it back.
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' The total is reset before the loop adds each unit's share, so a value from an earlier
        ' run is not carried over.
        _resultBase2.OutsideVolumeWindQuantity = Decimal.Zero
        For Each outdoorUnitResult In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorUnitResult.OutdoorUnit.CoolFanRPM,
                                                                              outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                                              outdoorUnitResult.OutdoorUnit.HorsePower,
                                                                              _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
        Next

        ' If AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it already had.
        If _resultBase2.AirRatioCapacity <> Decimal.Zero Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        ' Example: with an earlier saturation temperature of 50 and a default outside dry-bulb of
        ' 35, DeltaTc is 15. bufDeltaTc keeps this first value so it can be put back further down
        ' if the saturation temperature ends up unchanged.
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Dim bufDeltaTc As Decimal = _resultBase2.DeltaTc
        '//20170412 add 前位置に移動↓
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        ' The DeltaTc/DeltaTe ratio is kept so that later steps can rebuild DeltaTe from an
        ' adjusted DeltaTc. Example: 15 / 12 = 1.25. The ratio stays as it was when DeltaTe is
        ' zero.
        If _resultBase2.DeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        ' By construction this equals the earlier saturation temperature. The copy in
        ' bufHighPressureSaturationTemperature is passed later as the reference value to the
        ' compression-ratio and low-side flowchart helpers.
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        Dim bufHighPressureSaturationTemperature As Decimal = _resultBase2.HighPressureSaturationTemperature

        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' 0.1 is added to both pressures before dividing. Example: high 2.9 and low 0.9 give 3.0 /
        ' 1.0 = 3.0.
        If _preLowPressure + 0.1D <> Decimal.Zero Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        If _resultBase2.CompCOP <> Decimal.Zero Then
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = Decimal.Zero
        For Each outdoorUnitResult In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.CoolFanRPM,
                                                          outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                          outdoorUnitResult.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        If (_resultBase1.OutsideInput) <> Decimal.Zero Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' 高圧計算 add start
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure
        ' 高圧計算 add end

        '低圧計算
        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> Decimal.Zero Then
            ' The compression ratio is worked again with the possibly raised high pressure.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If


        Dim bufDeltaT As Decimal = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
        Dim bufHighPressureSaturationTemperature2 As Decimal = _resultBase2.HighPressureSaturationTemperature

        If _resultBase2.DeltaTc <> Decimal.Zero And _resultBase2.DeltaTe <> Decimal.Zero Then
            Dim bufCompressionRatio As Decimal = _resultBase2.CompressionRatio

            ' The correction is applied only when first-pass compressor input exceeds the earlier
            ' stage's input. Its last argument is the rated capacity scaled by
            ' _forCalcCapacityRatio.
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB,
                                                                                        _parent.InsideTemperature.CoolWB,
                                                                                        _resultBase2.DeltaTc,
                                                                                        _resultBase2.DeltaTe,
                                                                                        _resultBase1.DeltaTe,
                                                                                        bufHighPressureSaturationTemperature,
                                                                                        _preLowPressureSaturationTemperature,
                                                                                        _preCompInput,
                                                                                        _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If

            If bufCompressionRatio <> _resultBase2.CompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB,
                                                                                                         _parent.InsideTemperature.CoolWB,
                                                                                                         _resultBase2.DeltaTc,
                                                                                                         _resultBase2.DeltaTe,
                                                                                                         _resultBase2.HighPressureSaturationTemperature,
                                                                                                         _preLowPressureSaturationTemperature,
                                                                                                         _resultBase2.CompressionRatio)
            End If
        End If

        '//20170412 add ↑
        If _resultBase2.HighPressureSaturationTemperature <> bufHighPressureSaturationTemperature2 Then
            ' DeltaTc follows the saturation temperature whenever that temperature moved from the
            ' snapshot.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If


        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            ' DeltaTe is rebuilt from the kept ratio. Example: DeltaTc 16 with a ratio of 1.25
            ' gives DeltaTe 12.8, so the low saturation temperature becomes wet-bulb minus 12.8.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        Dim bufHighPressure As Decimal = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' The F2WAY step may adjust the saturation temperature based on that pressure.
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(bufHighPressure, _resultBase2.HighPressureSaturationTemperature)


        If _resultBase2.HighPressureSaturationTemperature <> bufHighPressureSaturationTemperature2 Then

            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = bufDeltaTc
        End If


        ' This is the second rebuild of DeltaTe and the low side, using the same kept ratio,
        ' before the low-side F2WAY adjustment.
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe


        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(bufHighPressure,
                                                                                                     _resultBase2.HighPressureSaturationTemperature,
                                                                                                     _resultBase2.LowPressureSaturationTemperature,
                                                                                                     bufHighPressureSaturationTemperature)



        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature

        If _resultBase2.DeltaTe = Decimal.Zero Then
            _resultBase2.DeltaTcDivideDeltaTe = Decimal.Zero
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' 20180519 圧縮比計算処理追加 start
        If bufHighPressure >= _parent.MaxPressure Then
            _resultBase2.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB,
                                                                            _parent.InsideTemperature.CoolWB,
                                                                            _resultBase2.DeltaTc,
                                                                            _resultBase2.DeltaTe,
                                                                            _resultBase1.DeltaTe,
                                                                            _resultBase2.HighPressureSaturationTemperature,
                                                                            _resultBase2.LowPressureSaturationTemperature,
                                                                            _preCompInput,
                                                                            _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
        End If
        ' 20180519 圧縮比計算処理追加 end


        ' 高圧異常フロー start
        If bufHighPressure > _parent.MaxPressure Then
            Dim bufHighPressureSaturationTemperature3 = _resultBase2.HighPressureSaturationTemperature
            ' When the pressure is over MaxPressure, the saturation temperature is worked again.
            ' DeltaTc is updated only if the temperature actually changed.
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB,
                                                                                                         _parent.InsideTemperature.CoolWB,
                                                                                                         _resultBase2.DeltaTc,
                                                                                                         _resultBase2.DeltaTe,
                                                                                                         _resultBase2.HighPressureSaturationTemperature,
                                                                                                         _resultBase2.LowPressureSaturationTemperature,
                                                                                                         _resultBase2.CompressionRatio)
            If _resultBase2.HighPressureSaturationTemperature <> bufHighPressureSaturationTemperature3 Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If

        End If
        ' 高圧異常フロー end


        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            ' DeltaTe is rebuilt once more from the final DeltaTc, and this value drives the
            ' capacity ratio.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = Decimal.Zero
        End If


        ' 能力比計算
        If _forCalcCapacityRatio <= 1 Then

            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> Decimal.Zero Then
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            End If
        Else
            If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            Else
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
            End If
        End If

        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio
        ' Example: a ratio of 0.9 with an indoor/outdoor capacity ratio of 120 gives 0.9 × 120 /
        ' 100 = 1.08.
        Dim bufCapacityRatio1 As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100

        ' Under these conditions the capacity ratio becomes the smaller of bufCapacityRatio1 and
        ' calcSubCapaRaito. Example: 1.08 against a cap of 1.0 gives 1.0.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
            _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso
            calcSubCapaRaito > 0 Then
            If bufCapacityRatio1 >= calcSubCapaRaito Then
                _resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                _resultBase2.CapacityRatio = bufCapacityRatio1
            End If
        End If

        ' This derating is done in Double, because 0.006 and ^ are Double, and the result is then
        ' converted back to Decimal. Example: at a dry-bulb of 50, 1 − 0.006 × 5² = 0.85, so the
        ' ratio is multiplied by 0.85.
        If _parent.OutsideTemperature.CoolDB >= 45 Then
            Dim bufCapacityRatio As Decimal = CType(_resultBase2.CapacityRatio * (1 - 0.006 * (_parent.OutsideTemperature.CoolDB - 45) ^ 2), Decimal)
            _resultBase2.CapacityRatio = bufCapacityRatio
        End If
        ' 背景色赤判定
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        Dim bufOutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity

        ' 質量風量設定
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity *= _resultBase2.DeltaTc / _resultBase2.DeltaTc
        End If

        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity

        For Each outdoorUnitResult In _resultBase2.OutdoorUnitResults
            ' Each unit's air flow is its first-pass volume flow times the change in mass flow.
            ' Example: 100 × 1.1 / 1.0 = 110. The fan RPM is then taken back from that air flow.
            outdoorUnitResult.WindQuantity = outdoorUnitResult.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / bufOutsideMassQuantity
            outdoorUnitResult.FanRPM = Formula_FanRPM(outdoorUnitResult.WindQuantity, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> Decimal.Zero Then
            ' Final compressor input is the rated capacity times the final capacity ratio, divided
            ' by the COP for the final compression ratio. It is left unchanged when that COP is
            ' zero.
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = Decimal.Zero
        For Each outdoorUnitResult In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.FanRPM,
                                                          outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                          outdoorUnitResult.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        If _resultBase1.OutsideInput <> Decimal.Zero Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' When bufCapacityRatio1 reached the capacity cap, the input ratio is set to
        ' calcSubInputRaito. Otherwise it becomes the smaller of the worked ratio and
        ' calcSubInputRaito.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
            Dim bufInputRatio As Decimal = _resultBase2.InputRatio
            If bufCapacityRatio1 >= calcSubCapaRaito Then
                bufInputRatio = calcSubInputRaito
            End If

            If bufInputRatio <= calcSubInputRaito Then
                _resultBase2.InputRatio = bufInputRatio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If


        'COP計算
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> Decimal.Zero Then
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If


    End Sub
#End Region
#End Region

End Class
