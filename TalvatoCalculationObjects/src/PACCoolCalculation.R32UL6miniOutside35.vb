''' <summary>
''' PACの冷房の計算処理を提供します。
''' </summary>
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "Declarations"

#End Region

    ''' <summary>
    ''' 外気温度が35℃以下、かつ、R32UL6馬力以下の場合の計算処理を行います。
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_R32UL6mini(calcSubCapaRaito As Decimal, calcSubInputRaito As Decimal)
        With _resultBase2
            ' The air ratio comes from the default outdoor dry bulb, not the actual one. It is the
            ' divisor that turns total volume wind into mass quantity here, and the multiplier
            ' that turns mass back into volume near the end of the Sub.
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            .OutsideVolumeWindQuantity = 0D
            ' Each unit's volume wind is taken at its rated cooling fan RPM. The sum is the
            ' airflow that the mass quantity below is based on.
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorResult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorResult.OutdoorUnit.CoolFanRPM, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += outdoorResult.VolumeWindQuantity
            Next
            ' When the air ratio is zero, OutsideMassQuantity keeps whatever value it already had.
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' DeltaTc is measured against the default outdoor dry bulb. The high-side saturation
            ' temperature set below adds the same value back, so it starts equal to
            ' _preHighPressureSaturationTemperature.
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            ' This first DeltaTc is kept so it can be restored when the later flowchart step
            ' leaves the saturation temperature unchanged.
            Dim __tmp_DeltaTc As Decimal = .DeltaTc
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                ' This ratio is held fixed through the following steps. Each later recalculation
                ' of DeltaTe divides the current DeltaTc by it.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc
            ' The starting saturation temperature is kept for the compression-ratio recalculation
            ' and for the low-side flowchart step further down.
            Dim __tmp_HighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            If _preLowPressure + 0.1D <> 0 Then
                ' Example: HighPressure 2.9 and _preLowPressure 0.9 give 3.0 / 1.0 = 3.0.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP <> 0 Then
                ' Compressor input is the pre-stage capacity divided by the COP that this
                ' compression ratio yields. If the COP is zero, CompInput is left unchanged.
                .CompInput = _preCapacity / .CompCOP
            End If

            .FanInput = 0D
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                outdoorResult.FanInput = Formula_FanInput(outdoorResult.OutdoorUnit.CoolFanRPM, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += outdoorResult.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput

            ' The input ratio is relative to the first base result's outside input. It is left as
            ' is when that input is zero.
            If _resultBase1.OutsideInput <> 0 Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput

            If .HighPressure < _preHighPressure_Ratio2point1 Then .HighPressure = _preHighPressure_Ratio2point1
            ' High pressure is floored at _preHighPressure_Ratio2point1. SaveHighPressure keeps
            ' the floored value, which is compared with the same floor before the mass quantity
            ' step.
            .SaveHighPressure = .HighPressure

            If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then
                ' The ratio is recomputed because the floor above may have raised HighPressure.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            ' 修正 2014/04/23 ---------------------------------------Start
            If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
                ' The saturation temperature is re-derived from the possibly floored pressure only
                ' when the indoor wet bulb differs from its default. Otherwise it stays at the
                ' pre-stage value.
                .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)
            End If
            ' 修正 2014/04/23 ---------------------------------------End

            Dim __tmp_operation = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' This snapshot is the reference that later steps use to decide whether the saturation
            ' temperature was changed.
            Dim __tmp_HighPressureSaturationTemperature2 As Decimal = .HighPressureSaturationTemperature

            ' The correction block runs only when both temperature differences are nonzero.
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then  ''Revision  2015/11/24
                Dim preCompressionRatio = .CompressionRatio

                ' The compression ratio is recalculated only when this pass needs more compressor
                ' input than the pre-stage result.
                If (.CompInput > _preCompInput) Then
                    ''Revision  2015/11/09
                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                                                                           .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, __tmp_HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)

                End If
                ' The saturation temperature is re-derived only if the ratio actually changed.
                If preCompressionRatio <> .CompressionRatio Then
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                                                                              .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
                End If

            End If  ''Revision   2015/11/24

            If .HighPressureSaturationTemperature <> __tmp_HighPressureSaturationTemperature2 Then .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

            ' This keeps the DeltaTc/DeltaTe ratio fixed. Example: ratio 1.5 and DeltaTc 12 give
            ' DeltaTe 8, so with an indoor wet bulb of 19 the low-side saturation temperature
            ' becomes 11.
            If .DeltaTcDivideDeltaTe <> 0 Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            Dim __tmp_HighPressure As Decimal = .HighPressure
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' The flowchart receives the high pressure saved just before. A changed result
            ' re-derives DeltaTc; an unchanged one restores the first DeltaTc.
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(__tmp_HighPressure, .HighPressureSaturationTemperature)
            If .HighPressureSaturationTemperature <> __tmp_HighPressureSaturationTemperature2 Then
                .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            Else
                .DeltaTc = __tmp_DeltaTc
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' The low-side flowchart step then adjusts the low saturation temperature. The low
            ' pressure and compression ratio follow from it.
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(__tmp_HighPressure, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, __tmp_HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 再計算（2013/02/13 作業No.46)
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' The ratio is now taken from the final low-side temperature. A zero DeltaTe gives 0,
            ' which forces DeltaTe to 0 below and leaves a capacity ratio of 0.
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0D, .DeltaTc / .DeltaTe)

            ' The compression ratio is recalculated at or above the maximum pressure.
            If __tmp_HighPressure >= _parent.MaxPressure Then
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, _
                                                                      .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If  ''Revision  2015/11/09

            ' The saturation temperature is re-derived only when the maximum pressure is strictly
            ' exceeded. At exactly the maximum, only the ratio changes.
            If __tmp_HighPressure > _parent.MaxPressure Then
                Dim preHighPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                If .HighPressureSaturationTemperature <> preHighPressureSaturationTemperature Then .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If

            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0D
            End If

            If _forCalcCapacityRatio <= 1D Then
                ' Capacity scales with DeltaTe against the first base result. Example: 9 / 10 ×
                ' 0.8 = 0.72.
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            Else
                ' 修正 2014/04/23 ---------------------------------------Start
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                Else
                    ' 修正 2014/04/23 ---------------------------------------End
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe
                End If
            End If
            ' This value is taken before the indoor/outdoor clamp and the outdoor temperature
            ' derating. It is reused for capaRatio and for COP.
            _beforeRevisionCapacityRatio = .CapacityRatio
        End With

        ' The unit-combination percentage scales the ratio. Example: 0.95 × 120 / 100 = 1.14.
        Dim capaRatio As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100

        ''Revision  2016/04/07
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
           _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso calcSubCapaRaito > 0 Then

            ' capaRatio is capped at calcSubCapaRaito. Example: 1.14 against 1.1 gives 1.1.
            If capaRatio >= calcSubCapaRaito Then
                _resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                _resultBase2.CapacityRatio = capaRatio
            End If

            ' 再計算（2013/02/13 作業No.46)
        End If

        Dim capaRatio2 As Decimal
        Dim capaRatio3 As Decimal
        If _parent.OutsideTemperature.CoolDB > 46D Then
            ' Example above 46: at 49, (49 − 46) / 6 × 0.228 = 0.114, so the ratio is multiplied
            ' by 0.93 × 0.886 = 0.82398.
            capaRatio2 = (_resultBase2.CapacityRatio * 0.93D) * (1 - (((_parent.OutsideTemperature.CoolDB - 46) / 6) * 0.228D))
            _resultBase2.CapacityRatio = capaRatio2
        ElseIf _parent.OutsideTemperature.CoolDB > 40D Then
            ' Example between 40 and 46: at 43, (43 − 40) / 6 × 0.03 = 0.015, giving a factor of
            ' 0.985.
            capaRatio3 = (_resultBase2.CapacityRatio * (1 - ((_parent.OutsideTemperature.CoolDB - 40D) / 6 * 0.03D)))
            _resultBase2.CapacityRatio = capaRatio3
        End If

        With _resultBase2

            .DeltaT = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            ' The earlier mass quantity is the reference for rescaling each unit's wind quantity.
            Dim preOutsideMassQuantity As Decimal = .OutsideMassQuantity

            '' Revision  2016/04/07
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                .OutsideMassQuantity = .OutsideMassQuantity * (.DeltaTc / .DeltaTc)
            End If

            ' The total volume wind is converted back from mass quantity using the same air ratio
            ' as at the start.
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            For Each outdoorUnitResult In .OutdoorUnitResults
                ' Each unit's wind quantity is its own share of the earlier airflow, scaled by the
                ' new-to-old mass ratio. Fan RPM is then derived from that wind quantity.
                outdoorUnitResult.WindQuantity = (outdoorUnitResult.VolumeWindQuantity * .OutsideMassQuantity) / preOutsideMassQuantity
                outdoorUnitResult.FanRPM = Formula_FanRPM(outdoorUnitResult.WindQuantity,
                                                          outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                          outdoorUnitResult.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)
            Next

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' Compressor input now uses the rated capacity times the final capacity ratio. If the
            ' COP is zero, the first-pass input remains.
            If .CompCOP <> 0 Then .CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP

            ''Revision  2015/11/09
            ''  Fan Input calculated for the Outdoor Unit
            ''  since .CapacityRatio value is changed  

            .FanInput = 0D
            For Each outdoorResult As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Fan input now uses the recalculated RPM instead of the rated cooling fan RPM
                ' used in the first pass.
                outdoorResult.FanInput = Formula_FanInput(outdoorResult.FanRPM, outdoorResult.OutdoorUnit.CoolFanCount, outdoorResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += outdoorResult.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput


            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
               _parent.InsideTemperature.CoolWB < 19 Then '' Revision 2016/04/07
                Dim iptInveter = .InputRatio
                ' If capaRatio reached the cap, the input ratio becomes calcSubInputRaito.
                ' Otherwise the smaller of the current ratio and calcSubInputRaito is used.
                If capaRatio >= calcSubCapaRaito Then
                    iptInveter = calcSubInputRaito
                End If

                If iptInveter <= calcSubInputRaito Then
                    .InputRatio = iptInveter
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            If (_resultBase1.OutsideInput * .InputRatio) <> 0 Then
                ' COP uses the capacity ratio saved before clamping and derating. Its denominator
                ' equals OutsideInput unless the input ratio was clamped above.
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

End Class
