' Computes cooling capacity ratio, input ratio and COP for a Ux5vrf outdoor-unit group under
' off-rated temperatures and indoor/outdoor capacity ratios. Calculation_Ux5vrf drives the
' sequence: it caps and rescales the capacity ratio, builds per-unit result entries in
' _resultBase1, _resultBase2 and _result, fills the rated baseline in _resultBase1, and may run a
' nested calculation at 19 indoor WB to get caps. It then derives the _pre* working values and
' moves on to the 35 degree and final stages. Each later stage scales its airflow, pressures and
' inputs against _resultBase1, so CalculationST_Ux5vrf must run before
' CalculationPreparation_Ux5vrf and every final pass.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region " Members "

#End Region

#Region " Methods "
    ''' <summary>
    ''' Final stage at the actual outdoor temperature. It estimates condensing and evaporating
    ''' temperature differences from the _pre* values, holds the compression ratio at 2.1 or more,
    ''' runs several high/low pressure correction passes, then derives capacity ratio, fan speed,
    ''' inputs and COP relative to _resultBase1. calcSubCapaRaito and calcSubInputRaito act only as
    ''' caps when the capacity ratio exceeds 100 and indoor WB is below 19.
    ''' </summary>
    Private Sub CalculationFinal_R32mini(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
        With _result

            ' Air ratio capacity is taken at the actual outdoor DB; dividing total volume by it
            ' gives the mass quantity that is compared with the rated-condition mass in
            ' _resultBase1.
            .AirRatioCapacity = Me.Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            .OutsideVolumeWindQuantity = Decimal.Zero
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                result.VolumeWindQuantity = Me.Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += result.VolumeWindQuantity
            Next result
            If .AirRatioCapacity <> Decimal.Zero Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            If .OutsideMassQuantity <> Decimal.Zero And _resultBase1.OutsideMassQuantity <> Decimal.Zero Then

                ' Scales the pre-stage condensing rise above the default outdoor DB inversely with
                ' airflow. For example, a rise of 15 with mass at 1.2 times the rated mass gives
                ' DeltaTc = 12.5.
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If

            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

            If .DeltaTe <> Decimal.Zero Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc

            Dim temp1 As Decimal

            ' temp1 keeps the unclamped condensing temperature; the low-side F2WAY correction
            ' further down still needs it.
            temp1 = .HighPressureSaturationTemperature
            '20090227 起動時の圧縮比の上限を見直し(２．３ => ２．１)
            .HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
            ' Both pressures get a 0.1 offset before the ratio is taken, here and in every
            ' compression ratio in this class.
            If _preLowPressure + 0.1D <> Decimal.Zero Then

                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)

            End If

            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If .CompCOP <> Decimal.Zero Then
                ' This first compressor input is based on the pre-stage capacity. It is only
                ' compared with _preCompInput below, and the final input is rebuilt from
                ' CapacityRatio later.
                .CompInput = _preCapacity / .CompCOP
            End If

            .FanInput = Decimal.Zero
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                result.FanInput = Me.Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += result.FanInput
            Next result

            .OutsideInput = .CompInput + .FanInput

            ' This InputRatio is provisional; it is overwritten after the fan speeds are
            ' recomputed.
            If _resultBase1.OutsideInput <> Decimal.Zero Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Raises high pressure to the value that gives exactly a 2.1 compression ratio against
            ' the pre-stage low pressure, so the ratio never falls below 2.1 here.
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                .HighPressure = _preHighPressure_Ratio2point1
            End If

            ' SaveHighPressure records the clamped value before the later corrections; it later
            ' decides whether airflow is rescaled from _resultBase2.
            .SaveHighPressure = .HighPressure

            If _preLowPressure + 0.1D <> Decimal.Zero Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            .HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(.HighPressure)

            Dim temp2 As Decimal, temp3 As Decimal

            ' temp2 is the unclamped condensing temperature passed to the compression ratio
            ' routine. temp3 is the clamped one and marks whether any later step moved
            ' HighPressureSaturationTemperature.
            temp2 = _parent.OutsideTemperature.CoolDB + .DeltaTc
            temp3 = .HighPressureSaturationTemperature

            If .DeltaTc <> Decimal.Zero And .DeltaTe <> Decimal.Zero Then
                Dim temp As Decimal, _compIn As Decimal
                temp = .CompressionRatio

                _compIn = .CompInput

                ' Only when the compressor would draw more than the pre-stage limit is the
                ' compression ratio recomputed. A changed ratio then feeds the flowchart that
                ' moves the condensing temperature.
                If _compIn > _preCompInput Then
                    .CompressionRatio = Me.Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, temp2, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
                End If

                If .CompressionRatio <> temp Then

                    .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(
                        _parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)

                End If
            End If

            ' When the condensing temperature has moved, DeltaTc follows it, and DeltaTe is
            ' rebuilt from the stored DeltaTc/DeltaTe ratio so both sides shift together.
            If .HighPressureSaturationTemperature <> temp3 Then

                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            End If

            If .DeltaTcDivideDeltaTe <> Decimal.Zero Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If


            ' Evaporating temperature is rebuilt from the indoor WB and the new DeltaTe, then both
            ' pressures and the ratio are refreshed from the saturation temperatures.
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            .HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)

            ' highPressure keeps this pass's high pressure. The F2WAY flowcharts and the
            ' MaxPressure checks below use it instead of the later recomputed value.
            Dim highPressure As Decimal = .HighPressure

            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)

            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' Second correction pass: the F2WAY flowchart may change the condensing temperature,
            ' and the same DeltaTc, DeltaTe and pressure updates are repeated with the result.
            .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature_F2WAY(highPressure, .HighPressureSaturationTemperature)

            If .HighPressureSaturationTemperature <> temp3 Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            If .DeltaTcDivideDeltaTe <> Decimal.Zero Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            .HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)


            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)

            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' Low-side F2WAY correction, given the saved high pressure and the original temp1.
            ' Afterwards DeltaTe and the ratio are taken directly from the new evaporating
            ' temperature, and the ratio becomes zero when DeltaTe is zero.
            .LowPressureSaturationTemperature = Me.Flowchart_LowPressureSaturationTemperature_F2WAY(
                highPressure, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, temp1)

            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)

            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature

            If .DeltaTe = Decimal.Zero Then
                .DeltaTcDivideDeltaTe = Decimal.Zero
            Else
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If


            ' When the saved high pressure reaches the parent's MaxPressure, the compression ratio
            ' is recomputed with the current temperatures. The next block then moves the
            ' condensing temperature and DeltaTc to match.
            If highPressure >= _parent.MaxPressure Then

                .CompressionRatio = Me.Calculation_CompressionRatioUnder130Percent(
                    _parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)

            End If

            If highPressure >= _parent.MaxPressure Then

                Dim temp As Decimal

                temp = .HighPressureSaturationTemperature

                .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)

                If .HighPressureSaturationTemperature <> temp Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If

            ' A zero DeltaTc/DeltaTe ratio forces DeltaTe to zero, which makes the capacity ratio
            ' below zero as well.
            If .DeltaTcDivideDeltaTe <> Decimal.Zero Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = Decimal.Zero
            End If

            ' Capacity ratio is the evaporating difference relative to rated, scaled by the
            ' clamped capacity factor. Above a factor of 1, the factor is dropped when indoor WB
            ' is below the default.
            If _forCalcCapacityRatio <= Decimal.One Then

                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> Decimal.Zero Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If

            Else

                '20090221 KX3がR32mini => R32に戻ったため、KX5vrfのみの機能になった
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    ' For example, DeltaTe 10 against a rated 12 with factor 1.05 gives 0.875.
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                Else
                    .CapacityRatio = .DeltaTe / _resultBase1.DeltaTe
                End If

            End If

            ' The unrevised ratio is kept for the COP numerator and for scaledCapacityRatio,
            ' before the sub-calculation cap and high-ambient reductions change CapacityRatio.
            Me._beforeRevisionCapacityRatio = .CapacityRatio

            ' Scales by the raw indoor/outdoor capacity percentage. For example, 0.95 at 120 gives
            ' 1.14.
            Dim scaledCapacityRatio As Decimal = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100

            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
                _parent.InsideTemperature.CoolWB < 19 AndAlso
                calcSubCapaRaito > 0 Then
                ' Takes the smaller of the scaled ratio and the passed cap. For example, 1.14
                ' against a cap of 1.05 gives 1.05.
                If scaledCapacityRatio >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = scaledCapacityRatio
                End If
            End If

            ' Above 46 DB the ratio is multiplied by 0.93 and then by a linear factor. For
            ' example, 52 DB gives 1 - 0.6237 = 0.376, and above 40 DB a 2.5% drop per 6 degrees
            ' applies, so 43 DB gives 0.9875.
            If _parent.OutsideTemperature.CoolDB > 46 Then
                Dim temp As Decimal
                temp = (.CapacityRatio * 0.93D) * (1D - ((_parent.OutsideTemperature.CoolDB - 46) / 6) * 0.623655913978495D)
                .CapacityRatio = temp
            ElseIf _parent.OutsideTemperature.CoolDB > 40 Then
                Dim temp As Decimal
                temp = (.CapacityRatio) * (1D - ((_parent.OutsideTemperature.CoolDB - 40) / 6) * 0.025D)
                .CapacityRatio = temp
            End If

            ' DeltaT is the final condensing temperature above outdoor DB; when the compression
            ' ratio was held at 2.1, airflow scales inversely with it against _resultBase2.
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB


            ' The mass quantity before rescaling is kept so each unit's airflow can be scaled by
            ' the same new/old ratio.
            Dim tempOutsideMassQuantity As Decimal = .OutsideMassQuantity

            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If

            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            Dim j As Integer = 1
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Each unit keeps its share of airflow: its volume times new mass over old mass.
                ' Its fan speed, and from that its fan input, is then derived from that volume.
                result.WindQuantity = result.VolumeWindQuantity * .OutsideMassQuantity / tempOutsideMassQuantity
                result.FanRPM = Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
                j += 1
            Next

            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If .CompCOP <> Decimal.Zero Then
                ' Compressor input now follows the revised capacity ratio and the final
                ' compression ratio.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If

            .FanInput = Decimal.Zero
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                result.FanInput = Me.Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += result.FanInput
            Next result

            .OutsideInput = .CompInput + .FanInput

            If _resultBase1.OutsideInput <> Decimal.Zero Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            ' Under the same high-ratio, low-WB condition, InputRatio is set to calcSubInputRaito
            ' when the capacity cap was hit; otherwise it is limited to at most calcSubInputRaito.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
                _parent.InsideTemperature.CoolWB < 19 Then
                Dim _tempIR As Decimal
                _tempIR = .InputRatio
                If scaledCapacityRatio >= calcSubCapaRaito Then
                    _tempIR = calcSubInputRaito
                End If

                If _tempIR <= calcSubInputRaito Then
                    .InputRatio = _tempIR
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            ' COP uses the unrevised capacity ratio over the revised input, so capacity caps and
            ' high-ambient reductions lower only the input side.
            If _resultBase1.OutsideInput * .InputRatio <> Decimal.Zero Then
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) _
                        / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Runs the whole cooling sequence and stores _inputRatio, _capacityRatio and _COP. Returns
    ''' False only when the nested 19 WB calculation throws.
    ''' </summary>
    Private Function Calculation_Ux5vrf() As Boolean

        ' The capacity percentage is capped at 130, and above 100 only a quarter of the excess
        ' counts. For example, 120 becomes 105, then 1.05 after the division by 100.
        Me._forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        If Me._forCalcCapacityRatio > 130 Then Me._forCalcCapacityRatio = 130

        If Me._forCalcCapacityRatio > 100 Then Me._forCalcCapacityRatio = (0.25 * Me._forCalcCapacityRatio + 75)

        Me._forCalcCapacityRatio /= 100

        ' Every outdoor unit gets its own result entry in each of the three result sets, so later
        ' loops can pair per-unit airflow and fan values.
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim resultOutdoorUnit1 As New PACResultOutdoorUnit
            resultOutdoorUnit1.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(resultOutdoorUnit1)
            Dim resultOutdoorUnit2 As New PACResultOutdoorUnit
            resultOutdoorUnit2.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(resultOutdoorUnit2)
            Dim result As New PACResultOutdoorUnit
            result.OutdoorUnit = outdoorUnit
            Me._result.OutdoorUnitResults.Add(result)
        Next

        ' Qi compares indoor WB with the default, both measured from 4. For example, 16 against 19
        ' gives 12/15 = 0.8.
        If (_defaultInsideTemperature.CoolWB - 4) <> Decimal.Zero Then

            Me._preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) _
                                        / (_defaultInsideTemperature.CoolWB - 4)

        End If

        Me.CalculationST_Ux5vrf()

        ' At exactly 100% and default indoor and outdoor temperatures, the rated baseline is the
        ' answer.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso
            _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso
            _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then

            Me._inputRatio = 1.0D
            Me._capacityRatio = 1
            Me._COP = _resultBase1.COP
            Return True
        End If

        '20090221 KX3がR32mini => R32に戻ったため、KX5vrfのみの機能になった
        'ここから
        Dim _R32miniCapacity As Decimal = 0D
        Dim _R32miniInput As Decimal = 0D

        ' Above 100% with indoor WB below default, a separate calculation at 19 WB supplies the
        ' capacity and input caps passed to the later stages; they stay zero otherwise.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then

            Dim ccal_ As New PACCalculation(Me._parent)
            ccal_.InsideTemperature.CoolWB = 19
            ccal_.CalculationMode = PACCalculation.PACCalculationModeKeys.Ux5vrf
            ccal_.HeatCapacityRatioIndoorAndOutdoorUnits = 0
            Try
                If ccal_.StartCalculation Then
                    _R32miniCapacity = ccal_.Cool.BeforeRevisionCapacityRatio
                    _R32miniInput = ccal_.Cool._inputRatio
                End If
            Catch ex As Exception
                ' Any failure of the nested calculation aborts this one with False.
                Return False
            End Try
        End If
        'ここまで追加部分

        Me.CalculationPreparation_Ux5vrf()

        Me.CalculationOutsideTemperature35_Ux5vrf(_R32miniCapacity, _R32miniInput)

        ' At the default outdoor DB, the results of the 35 degree stage held in _resultBase2 are
        ' final.
        If _defaultOutsideTemperature.CoolDB = _parent.OutsideTemperature.CoolDB Then
            Me._inputRatio = Me._resultBase2.InputRatio
            Me._capacityRatio = Me._resultBase2.CapacityRatio
            Me._COP = Me._resultBase2.COP
            Return True
        End If
        Me.CalculationFinal_Ux5vrf(_R32miniCapacity, _R32miniInput)
        Me._inputRatio = Me._result.InputRatio
        Me._capacityRatio = Me._result.CapacityRatio
        Me._COP = Me._result.COP
        Return True
    End Function

    ''' <summary>
    ''' Fills _resultBase1 with rated-condition values from the units' rated high and low pressures,
    ''' default temperatures and rated fan speeds. This is the reference every ratio is measured
    ''' against.
    ''' </summary>
    Private Sub CalculationST_Ux5vrf()

        With Me._resultBase1

            .AirRatioCapacity = Me.Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            .OutsideVolumeWindQuantity = Decimal.Zero

            Dim volumeWindQuantities As New Dictionary(Of Integer, Decimal)
            Dim i As Integer = 1
            For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

                ' Each unit's airflow comes from its rated cooling fan speed, count and
                ' horsepower, and the total feeds the mass quantity below.
                Dim temp As Decimal = Me.Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
                volumeWindQuantities.Add(i, temp)
                .OutsideVolumeWindQuantity += temp
                i += 1
            Next
            For key As Integer = 1 To 4
                If volumeWindQuantities.ContainsKey(key) = False Then
                    Continue For
                End If
            Next

            If .AirRatioCapacity <> Decimal.Zero Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            Dim highPressureSaturationTemperature As Decimal = _defaultOutsideTemperature.CoolDB + .DeltaTc
            ' The condensing and evaporating temperatures come from the whole group's rated
            ' cooling pressures, and the differences are taken against the default outdoor DB and
            ' indoor WB.
            .HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolHighPressure)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

            .LowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolLowPressure)
            .DeltaTe = _defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature

            If .DeltaTe <> Decimal.Zero Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc

            highPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc

            .HighPressure = Me.Formula_HighPressure(highPressureSaturationTemperature)

            ' The compression ratio uses the same 0.1 offset on both pressures as the later
            ' stages, so ratios stay comparable.
            .CompressionRatio = (.HighPressure + 0.1D) / (Me.Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            If .CompCOP <> Decimal.Zero Then
                ' Rated capacity over compressor COP gives the rated compressor input; together
                ' with summed fan input this forms the baseline OutsideInput.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If

            .FanInput = Decimal.Zero
            Dim fanInputs As New Dictionary(Of Integer, Decimal)
            Dim j As Integer = 1
            For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
                Dim temp As Decimal = Me.Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
                fanInputs.Add(j, temp)
                .FanInput += temp
                j += 1
            Next
            For key As Integer = 1 To 4
                If fanInputs.ContainsKey(key) = False Then
                    Continue For
                End If
            Next

            .OutsideInput = .CompInput + .FanInput

            If .OutsideInput <> Decimal.Zero Then
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If

        End With

    End Sub

    ''' <summary>
    ''' Derives the _pre* estimates that CalculationFinal_R32mini starts from. It needs _resultBase1
    ''' from CalculationST_Ux5vrf and _forCalcCapacityRatio from Calculation_Ux5vrf.
    ''' </summary>
    Private Sub CalculationPreparation_Ux5vrf()

        If (_defaultInsideTemperature.CoolWB - 4) <> Decimal.Zero Then

            Me._preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) _
                                        / (_defaultInsideTemperature.CoolWB - 4)

        End If

        Me._preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity _
                            * Me._preCapacityRatioQi _
                            * Me._forCalcCapacityRatio

        ' Scales the rated condensing temperature's rise above 35. For example, 50 with Qi 1 and
        ' factor 1.05 gives 15 × 1.05 + 35 = 50.75.
        Me._preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) _
                                                    * Me._preCapacityRatioQi _
                                                    * Me._forCalcCapacityRatio + 35

        Me._preHighPressure = Me.Formula_HighPressure(Me._preHighPressureSaturationTemperature)
        ' Scales the rated evaporating temperature's gap below 19 by Qi and subtracts it from the
        ' actual indoor WB.
        Me._preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB _
                                                    - ((19 - _resultBase1.LowPressureSaturationTemperature) _
                                                    * Me._preCapacityRatioQi)
        Me._preLowPressure = Me.Formula_LowPressure(Me._preLowPressureSaturationTemperature)
        ' The rated total input is scaled by PiRatio, and removing the rated fan input leaves the
        ' compressor limit used in the final stage.
        Me._preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        Me._preCompInput = Me._preOutsideInput - _resultBase1.FanInput
        ' This is the high pressure that gives a compression ratio of exactly 2.1. For example, a
        ' pre low pressure of 0.8 gives 2.1 × 0.9 - 0.1 = 1.79, and 1.89/0.9 = 2.1.
        Me._preHighPressure_Ratio2point1 = 2.1D * (Me._preLowPressure + 0.1D) - 0.1D

    End Sub

#End Region

End Class
