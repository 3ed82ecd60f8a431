' Computes cooling capacity ratio, input ratio and COP for the two-way-valve modes by comparing a
' working condition against a rated baseline. Calculation_Oce7b2way is the entry point. It scales
' the connection ratio into _forCalcCapacityRatio, gives _resultBase1, _resultBase2 and _result
' one row per outdoor unit, fills the rated baseline in _resultBase1, and derives the _pre*
' fields. It then takes the final figures from whichever result the outside temperature selects.
' CalculationFinal_G1fanb is a correction pass that reads _resultBase1, _resultBase2 and the _pre*
' fields, so the baseline and preparation steps must run before it.
Imports Talvato.CalculationObjects.PACCalculation

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    ''' <summary>
    ''' Starts from the prepared saturation temperatures and the fan air flow at the actual outside
    ''' temperature. It rescales ΔTc and ΔTe, enforces a minimum compression ratio and runs the
    ''' two-way and MaxPressure flowcharts. It then caps and derates the capacity ratio and
    ''' recomputes the fan and compressor inputs. calcSubCapaRaito and calcSubInputRaito are the
    ''' ceilings used when the connection ratio exceeds 100 and inside WB is below 19.
    ''' </summary>
    Private Sub CalculationFinal_G1fanb(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
        With _result
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            .OutsideVolumeWindQuantity = 0
            For Each orr In .OutdoorUnitResults
                orr.VolumeWindQuantity = Formula_VolumeWindQuantity(orr.OutdoorUnit.CoolFanRPM, orr.OutdoorUnit.CoolFanCount, orr.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += orr.VolumeWindQuantity
            Next
            If .AirRatioCapacity <> 0 Then
                ' When AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it
                ' already had.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            'エラー条件３: 屋外側熱交換器から吐出される際の空気風量が０以下
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                ' ΔTc shrinks as air mass flow grows relative to the baseline. Example:
                ' _preHighPressureSaturationTemperature 53.9 with a default DB of 35 gives 18.9; a
                ' mass ratio of 1.2 then gives ΔTc 15.75.
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            If .DeltaTe <> 0 Then
                ' The ratio ΔTc/ΔTe is stored here so that later steps can rescale ΔTe whenever
                ' ΔTc changes while keeping this proportion.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Keeps the unclamped condensing temperature, which the low-side two-way flowchart
            ' reads much later.
            Dim bufSaveHSat As Decimal = .HighPressureSaturationTemperature
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            If _preLowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP <> 0 Then
                ' The first compressor input is based on the prepared capacity, not the rated one.
                ' Both this value and the input ratio below are recomputed at the end of the
                ' method.
                .CompInput = _preCapacity / .CompCOP
            End If
            .FanInput = 0
            For Each orr In .OutdoorUnitResults
                orr.FanInput = Formula_FanInput(orr.OutdoorUnit.CoolFanRPM, orr.OutdoorUnit.CoolFanCount, orr.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += orr.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' Lifts high pressure so the compression ratio is at least 2.1. Example: with
            ' _preHighPressure_Ratio2point1 2.0, a computed 1.8 becomes 2.0.
            If .HighPressure < _preHighPressure_Ratio2point1 Then .HighPressure = _preHighPressure_Ratio2point1
            ' SaveHighPressure holds the clamped value. It decides later whether the air mass flow
            ' is overridden from _resultBase2.
            .SaveHighPressure = .HighPressure
            If _preLowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)
            ' bufOT is the condensing temperature before the clamp, passed to the
            ' compression-ratio routine as its temperature argument.
            Dim bufOT As Decimal = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' bufSaveHSat2 is the post-clamp reference that later steps compare against to detect
            ' a change in HSat.
            Dim bufSaveHSat2 As Decimal = .HighPressureSaturationTemperature
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then
                '内部処理としてHSatを変化させる
                Dim workCPRSave = .CompressionRatio
                '圧縮比を再計算
                If .CompInput > _preCompInput Then
                    ' Runs only when this pass's compressor input exceeds the prepared one.
                    ' Otherwise the clamped compression ratio stands.
                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe,
                                               _resultBase1.DeltaTe, bufOT, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
                End If
                ' The flowchart runs only if the ratio actually moved, so an unchanged ratio
                ' leaves HSat as the clamp produced it.
                If .CompressionRatio <> workCPRSave Then
                    'hsatの再計算
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
                End If
            End If
            If .HighPressureSaturationTemperature <> bufSaveHSat2 Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' Keeps ΔTc/ΔTe constant. Example: ratio 1.5 and new ΔTc 12 give ΔTe 8.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' bufHPOld2Way freezes high pressure before the two-way adjustment. The low-side
            ' flowchart and the MaxPressure test both use it.
            Dim bufHPOld2Way As Decimal = .HighPressure
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(bufHPOld2Way, .HighPressureSaturationTemperature)
            ' Compares against the post-clamp reference rather than the value just before the
            ' flowchart. ΔTc is re-derived whenever HSat differs from that reference.
            If .HighPressureSaturationTemperature <> bufSaveHSat2 Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' The low-side flowchart receives the frozen pressure, the current HSat, the current
            ' LSat and the original unclamped HSat.
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(bufHPOld2Way, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, bufSaveHSat)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' A zero ratio here makes the later rescaling set ΔTe to zero rather than divide.
            If .DeltaTe = 0 Then
                .DeltaTcDivideDeltaTe = 0
            Else
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            'MaxPressureのクリップ対応
            If bufHPOld2Way >= _parent.MaxPressure Then
                ' Both MaxPressure steps test the pressure frozen before the two-way flowchart,
                ' not the current HighPressure.
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, .HighPressureSaturationTemperature,
                                               .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If
            If bufHPOld2Way >= _parent.MaxPressure Then
                Dim bufHSat As Decimal = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                If .HighPressureSaturationTemperature <> bufHSat Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If
            ' ΔTe is re-derived from ΔTc once more so the capacity ratio below reflects any
            ' MaxPressure correction.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If
            ' Capacity ratio is the ΔTe ratio to the baseline, evaluated left to right. Example:
            ' ΔTe 8, baseline 10 and _forCalcCapacityRatio 0.8 give 0.64. Above 1, the scale
            ' factor is applied only when inside WB is at or above the default.
            If _forCalcCapacityRatio <= 1 Then
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
                End If
            Else
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
                Else
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe
                End If
            End If
            ' BeforeRevisionCapacityRatio is captured before capping and derating. The COP below
            ' and the Asia7b2way result use this value.
            BeforeRevisionCapacityRatio = .CapacityRatio
            ' Example: 0.95 at a 120 connection ratio gives 1.14.
            Dim bufCapaRaito As Decimal = (BeforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100)
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 AndAlso calcSubCapaRaito > 0 Then
                ' Takes the smaller of the two. With a ceiling of 1.05, 1.14 becomes 1.05.
                If bufCapaRaito >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = bufCapaRaito
                End If
            End If
            ' High-ambient derating. At 52 °C the factor is 0.96 × (1 − 0.3958) ≈ 0.58. At 43 °C
            ' it is 1 − 0.02 = 0.98. Both bands give 0.96 at 46 °C.
            If _parent.OutsideTemperature.CoolDB > 46 Then
                Dim capaRTemp As Decimal = CDec(Convert.ToDouble(.CapacityRatio) * 0.96 * (1 - (((_parent.OutsideTemperature.CoolDB - 46) / 6) * 0.3958D)))
                .CapacityRatio = capaRTemp
            ElseIf _parent.OutsideTemperature.CoolDB > 40 Then
                Dim capaRTemp As Decimal = .CapacityRatio * (1 - (((_parent.OutsideTemperature.CoolDB - 40) / 6) * 0.04D))
                .CapacityRatio = capaRTemp
            End If
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            ' bufOMassQ keeps the pre-override mass flow so each unit's air flow can be scaled
            ' proportionally.
            Dim bufOMassQ As Decimal = .OutsideMassQuantity
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                ' Applies only when the 2.1 clamp raised the pressure. Mass flow then scales
                ' inversely with ΔT relative to _resultBase2.
                .OutsideMassQuantity = (_resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT))
            End If
            .OutsideVolumeWindQuantity = (.OutsideMassQuantity * .AirRatioCapacity)
            Dim outdoorUnitresultsRowCounter As Integer = 1
            For Each orr In .OutdoorUnitResults
                ' Each unit's wind quantity scales by the same new-to-old mass ratio. Fan RPM is
                ' then derived back from it.
                orr.WindQuantity = (orr.VolumeWindQuantity * .OutsideMassQuantity / bufOMassQ)
                orr.FanRPM = Formula_FanRPM(orr.WindQuantity, orr.OutdoorUnit.CoolFanCount, orr.OutdoorUnit.HorsePower, _parent.CalculationMode)
                outdoorUnitresultsRowCounter += 1
            Next
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP <> 0 Then
                ' Final compressor input uses rated capacity times the revised capacity ratio.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If
            .FanInput = 0
            For Each orr In .OutdoorUnitResults
                ' Fan input now comes from the recomputed RPM rather than the rated RPM.
                orr.FanInput = Formula_FanInput(orr.FanRPM, orr.OutdoorUnit.CoolFanCount, orr.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += orr.FanInput
            Next
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            ' If the capacity ratio reached its ceiling, the input ratio becomes
            ' calcSubInputRaito. Otherwise it is the smaller of the computed value and
            ' calcSubInputRaito.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
                Dim wkCapaRaito As Decimal = .InputRatio
                If bufCapaRaito >= calcSubCapaRaito Then
                    wkCapaRaito = calcSubInputRaito
                End If
                If wkCapaRaito <= calcSubInputRaito Then
                    .InputRatio = wkCapaRaito
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP uses the capacity ratio before capping and derating, divided by the revised
                ' input.
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * BeforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns True with _inputRatio, _capacityRatio and _COP set. It returns False only if the
    ''' nested reference calculation throws.
    ''' </summary>
    Private Function Calculation_Oce7b2way() As Boolean
        ' Clamps at 130, then compresses values above 100 onto 100–107.5 and divides by 100.
        ' Examples: 120 gives 1.05, 130 gives 1.075, 80 gives 0.8.
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        _forCalcCapacityRatio /= 100
        ' Each result object receives its own row per outdoor unit, so per-unit values in one
        ' result never overwrite another.
        For Each orobj In _parent.OutdoorUnits
            Dim orr As New PACResultOutdoorUnit
            orr.OutdoorUnit = orobj
            _resultBase1.OutdoorUnitResults.Add(orr)
            orr = New PACResultOutdoorUnit
            orr.OutdoorUnit = orobj
            _resultBase2.OutdoorUnitResults.Add(orr)
            orr = New PACResultOutdoorUnit
            orr.OutdoorUnit = orobj
            _result.OutdoorUnitResults.Add(orr)
        Next
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Inside-temperature correction measured from 4. Example: default WB 19 and WB 22 give
            ' 18/15 = 1.2.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        '内部処理
        CalculationST_Oce7b2Way()

        ' At exactly rated conditions the ratios are 1 and COP is the baseline COP, with no
        ' further passes.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            If _parent.CalculationMode = PACCalculationModeKeys.Asia7b2way Then
                _result.CapacityRatio = _capacityRatio
                _result.OutsideInput = _resultBase1.OutsideInput
            End If
            Return True
        End If
        Dim cBufBHCR As Decimal = 0
        Dim cBufIRat As Decimal = 0
        '内部処理
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then
            ' Runs a separate calculation at inside WB 19. Its BeforeRevisionCapacityRatio and
            ' _inputRatio become the ceilings passed to the later passes; both stay 0 if it does
            ' not succeed.
            Dim bufCal As New PACCalculation(_parent)
            bufCal.InsideTemperature.CoolWB = 19
            bufCal.CalculationMode = PACCalculationModeKeys.Oce7b2way
            bufCal.HeatCapacityRatioIndoorAndOutdoorUnits = 0
            Try
                If bufCal.StartCalculation() Then
                    cBufBHCR = bufCal.Cool.BeforeRevisionCapacityRatio
                    cBufIRat = bufCal.Cool._inputRatio
                End If
            Catch ex As Exception
                Return False
            End Try
        End If

        ' Must follow the baseline, since every _pre* value is derived from _resultBase1.
        CalculationPreparation_Oce7b2Way()

        '３．２　２方弁の外気温度35度時の計算
        CalculationOutsideTemperature35_Oce7b2Way(cBufBHCR, cBufIRat)
        '設備定格と異なる温度条件での計算の場合にここで終了
        If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
            ' At the default outside temperature, _resultBase2 already holds the answer.
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            If _parent.CalculationMode = PACCalculationModeKeys.Asia7b2way Then
                _result.CapacityRatio = Me._beforeRevisionCapacityRatio
                _result.OutsideInput = _resultBase2.OutsideInput
            End If
            Return True
        End If

        '外気温度に対し、補正計算を行う
        CalculationFinal_Oce7b2Way(cBufBHCR, cBufIRat)
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        ' In Asia7b2way mode, the reported capacity ratio is replaced with the pre-revision value,
        ' while _capacityRatio keeps the revised one.
        If _parent.CalculationMode = PACCalculationModeKeys.Asia7b2way Then
            _result.CapacityRatio = Me._beforeRevisionCapacityRatio
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills _resultBase1 at the default temperatures from the rated high and low pressures and
    ''' rated fan speeds. Everything later is a ratio to this.
    ''' </summary>
    Private Sub CalculationST_Oce7b2Way()
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        _resultBase1.OutsideVolumeWindQuantity = 0
        Dim vpar As New Dictionary(Of Integer, Decimal)
        Dim idxP As Integer = 1
        For Each orobj In _parent.OutdoorUnits
            Dim outputp As Decimal = Formula_VolumeWindQuantity(orobj.CoolFanRPM, orobj.CoolFanCount, orobj.HorsePower, _parent.CalculationMode)
            vpar.Add(idxP, outputp)
            _resultBase1.OutsideVolumeWindQuantity += outputp
            idxP += 1
        Next
        If _resultBase1.AirRatioCapacity <> 0 Then
            ' Baseline air mass flow. It is the denominator of the mass ratio in
            ' CalculationFinal_G1fanb.
            _resultBase1.OutsideMassQuantity = _resultBase1.OutsideVolumeWindQuantity / _resultBase1.AirRatioCapacity
        End If
        Dim OTwk As Decimal
        OTwk = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
        ' Baseline ΔTc and ΔTe come from the rated pressures converted to saturation temperatures
        ' and measured against the default temperatures.
        _resultBase1.DeltaTc = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        _resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB - _resultBase1.LowPressureSaturationTemperature
        If _resultBase1.DeltaTe <> 0 Then
            _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe
        End If
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        OTwk = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        _resultBase1.HighPressure = Formula_HighPressure(OTwk)
        ' Compression ratio uses the same +0.1 offset on both pressures as elsewhere in this
        ' class.
        _resultBase1.CompressionRatio = (_resultBase1.HighPressure + 0.1D) / (Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature) + 0.1D)
        _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)
        If _resultBase1.CompCOP <> 0 Then
            ' Baseline compressor input is rated capacity divided by compressor COP, so a zero COP
            ' leaves it unset.
            _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP
        End If
        _resultBase1.FanInput = 0
        Dim fpar As New Dictionary(Of Integer, Decimal)
        Dim idxF As Integer = 1
        For Each orobj In _parent.OutdoorUnits
            Dim outputF As Decimal = Formula_FanInput(orobj.CoolFanRPM, orobj.CoolFanCount, orobj.HorsePower, _parent.CalculationMode)
            fpar.Add(idxF, outputF)
            _resultBase1.FanInput += outputF
            idxF += 1
        Next
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput
        If _resultBase1.OutsideInput <> 0 Then
            ' Baseline COP is rated capacity over total outdoor input, compressor plus fans.
            _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput
        End If
    End Sub

    ''' <summary>
    ''' Derives the prepared capacity, saturation temperatures, pressures and inputs from the
    ''' baseline and the inside-temperature and connection-ratio scales.
    ''' </summary>
    Private Sub CalculationPreparation_Oce7b2Way()
        '冷却能力の入口部の補正
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' Scales only the part of the condensing temperature above 35. Example: baseline 50, Qi
        ' 1.2 and scale 1.05 give 15 × 1.26 + 35 = 53.9.
        _preHighPressureSaturationTemperature = ((_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio) + 35
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        ' Evaporating temperature keeps the baseline gap below 19, scaled by Qi. Example: WB 22,
        ' baseline 9 and Qi 1.2 give 22 − 12 = 10.
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - ((19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi)
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        ' The prepared compressor input is the PiRatio-scaled total input minus the baseline fan
        ' input.
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
        ' The high pressure at which (HP + 0.1)/(LP + 0.1) equals 2.1. Example: LP 0.9 gives 2.0.
        _preHighPressure_Ratio2point1 = (2.1D * (_preLowPressure + 0.1D)) - 0.1D
    End Sub

End Class
