' Works out the cooling-mode result of the outdoor side: outdoor airflow, condensing and
' evaporating temperature differences, pressures, compression ratio, compressor and fan input,
' capacity ratio and COP, all written into the shared _result object. Calculation_Asia7c2way
' drives one series of steps. It builds one result row per outdoor unit in each of _resultBase1,
' _resultBase2 and _result, and runs the start-up and preparation steps. It then either returns
' rated values, takes the _resultBase2 figures, or runs a final step, and in the last two cases
' corrects the input ratio. CalculationFinal_Uxpr5yvrf is a separate final step that reads the
' base results and the _pre* fields, so those must already be filled when it runs.
Option Strict On
Option Explicit On
Imports Talvato.Framework

Partial Public Class PACCoolCalculation
    Inherits Talvato.CalculationObjects.PACCalculationBase

#Region "Fields"

#End Region


#Region "Methods"

#Region "計算"

    ''' <summary>
    ''' The two arguments act as caps only when the indoor/outdoor capacity ratio is above 100 and
    ''' the inside wet bulb is below 19. The work runs in stages: a first pass from the
    ''' pre-calculated figures, a floor on high pressure, then flowchart corrections of condensing
    ''' and evaporating temperature that keep DeltaTc/DeltaTe fixed, then capacity, airflow, inputs
    ''' and COP.
    ''' </summary>
    Private Sub CalculationFinal_Uxpr5yvrf(calcSubCapaRaito As Decimal, calcSubInputRaito As Decimal)
        With _result
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            ' The total is reset first because the loop adds each unit's volume flow, taken from
            ' its rated cooling fan speed, fan count and horsepower.
            .OutsideVolumeWindQuantity = 0
            For Each row As PACResultOutdoorUnit In .OutdoorUnitResults
                row.VolumeWindQuantity = Formula_VolumeWindQuantity(row.OutdoorUnit.CoolFanRPM, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += row.VolumeWindQuantity
            Next


            ' Mass flow is volume flow divided by AirRatioCapacity; when that factor is zero,
            ' OutsideMassQuantity keeps its earlier value.
            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = CDec(.OutsideVolumeWindQuantity / .AirRatioCapacity)
            End If


            ' The pre-calculated condensing rise over the default outside dry bulb is divided by
            ' the mass flow ratio against _resultBase1, e.g. a rise of 10 with 1.25 times the base
            ' mass flow gives DeltaTc 8. If either mass flow is zero, DeltaTc is left as it was.
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                .DeltaTc = CDec((_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity))
            End If

            ' The ratio DeltaTc/DeltaTe taken below is held fixed by the later corrections, which
            ' rebuild DeltaTe as DeltaTc divided by that ratio.
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' recal_tc keeps this first condensing temperature for the low-side flowchart further
            ' down.
            Dim recal_tc As Decimal = .HighPressureSaturationTemperature
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' Both pressures are offset by 0.1 before dividing, e.g. high 2.9 and low 0.9 give
            ' 3.0/1.0 = 3.
            If _preLowPressure + CType(0.1, Decimal) <> 0 Then
                .CompressionRatio = (.HighPressure + CType(0.1, Decimal)) / (_preLowPressure + CType(0.1, Decimal))
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' A zero compressor COP leaves CompInput unchanged.
            If .CompCOP <> 0 Then
                .CompInput = _preCapacity / .CompCOP
            End If

            .FanInput = 0
            For Each row As PACResultOutdoorUnit In .OutdoorUnitResults
                row.FanInput = Formula_FanInput(row.OutdoorUnit.CoolFanRPM, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += row.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput

            ' This first InputRatio is replaced when inputs are recalculated near the end.
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = CDec(.OutsideInput / _resultBase1.OutsideInput)
            End If
            ' High pressure has a floor of _preHighPressure_Ratio2point1. SaveHighPressure records
            ' the floored value and later decides whether mass flow is rescaled.
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                .HighPressure = _preHighPressure_Ratio2point1
            End If
            .SaveHighPressure = .HighPressure
            If _preLowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            ' recal_tcSat2 keeps this temperature so the later steps can tell whether a flowchart
            ' moved it.
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)

            Dim recal_tc2 As Decimal = _parent.OutsideTemperature.CoolDB + .DeltaTc
            Dim recal_tcSat2 As Decimal = .HighPressureSaturationTemperature


            ' Compression ratio is recalculated only when both differences are nonzero and
            ' compressor input rose above _preCompInput. The condensing temperature is re-solved
            ' only if that ratio actually changed.
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then
                Dim saveCompRatio As Decimal = .CompressionRatio
                If .CompInput > _preCompInput Then
                    .CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe,
                                                                                recal_tc2, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
                End If
                If .CompressionRatio <> saveCompRatio Then
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)
                End If
            End If
            ' When condensing temperature moved, DeltaTc follows it, and DeltaTe comes from the
            ' fixed ratio, e.g. DeltaTc 9 with ratio 0.9 gives DeltaTe 10, so low saturation
            ' temperature is inside wet bulb minus 10.
            If .HighPressureSaturationTemperature <> recal_tcSat2 Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' recal_HP fixes the high pressure of this pass. The F2WAY flowcharts and both
            ' MaxPressure checks use it, not later pressures.
            Dim recal_HP As Decimal = .HighPressure
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' This is a second pass of the same update. The comparison below is still against
            ' recal_tcSat2, not the value just before this flowchart.
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(recal_HP, .HighPressureSaturationTemperature)

            If .HighPressureSaturationTemperature <> recal_tcSat2 Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' Evaporating temperature is adjusted from recal_HP, the current condensing
            ' temperature and the first-pass recal_tc. DeltaTe and the ratio are then rebuilt from
            ' it, with the ratio set to zero when DeltaTe is zero.
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(recal_HP, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, recal_tc)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0, .DeltaTc / .DeltaTe)
            ' At or above MaxPressure, compression ratio is recomputed first, then condensing
            ' temperature is re-solved with it; DeltaTc changes only if that temperature moved.
            If recal_HP >= _parent.MaxPressure Then
                .CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe,
                                                                                .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If
            If recal_HP >= _parent.MaxPressure Then
                Dim saveTc As Decimal = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                If .HighPressureSaturationTemperature <> saveTc Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If

            ' A zero ratio forces DeltaTe to zero, which makes the capacity ratio below zero.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If

            ' Capacity ratio is DeltaTe against base DeltaTe, times _forCalcCapacityRatio, e.g. 9
            ' against 10 at 0.8 gives 0.72. Above 1, that factor applies only when inside wet bulb
            ' is at or above the default.
            If _forCalcCapacityRatio <= 1 Then
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            Else
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                Else
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe)
                End If
            End If

            ' The value before capping and derating is kept because the COP at the end is based on
            ' it.
            _beforeRevisionCapacityRatio = .CapacityRatio

            ' Example: a capacity ratio of 0.9 at 120 percent gives 1.08. When the cap applies,
            ' capacity ratio becomes the lower of this and calcSubCapaRaito.
            Dim maxRateOfinput As Decimal = _beforeRevisionCapacityRatio * (_parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100

            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 _
                AndAlso calcSubCapaRaito > 0 Then

                If maxRateOfinput >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = maxRateOfinput
                End If
            End If

            ' Derating factor 1 - 0.006*(DB-43)^2, computed in Double: 45 gives 1 - 0.024 = 0.976.
            If _parent.OutsideTemperature.CoolDB >= 43 Then
                .CapacityRatio = CType((CType(.CapacityRatio, Double) * (1 - 0.006 * Math.Pow(CType((_parent.OutsideTemperature.CoolDB - 43), Double), 2))), Decimal)
            End If

            ' When the saved high pressure is at or below the floor, mass flow is rescaled
            ' inversely to DeltaT against _resultBase2, e.g. base mass 100 at DeltaT 10 with
            ' DeltaT now 12.5 gives 80.
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            ' The mass flow before rescaling is held so each unit's wind quantity scales by new
            ' over old mass flow.
            Dim saveMassQuantity As Decimal = .OutsideMassQuantity
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then

                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)

            End If

            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity
            Dim index As Integer = 1
            ' Fan speed is derived from each unit's scaled wind quantity, so the fan input below
            ' uses these speeds instead of the rated ones.
            For Each row As PACResultOutdoorUnit In .OutdoorUnitResults
                row.WindQuantity = (row.VolumeWindQuantity * .OutsideMassQuantity) / saveMassQuantity
                row.FanRPM = Formula_FanRPM(row.WindQuantity, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                index += 1
            Next

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            If .CompCOP <> 0 Then
                ' The second compressor input uses rated capacity times the revised capacity ratio
                ' instead of _preCapacity.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If

            .FanInput = 0
            For Each row As PACResultOutdoorUnit In .OutdoorUnitResults
                row.FanInput = Formula_FanInput(row.FanRPM, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += row.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = CDec(.OutsideInput / _resultBase1.OutsideInput)
            End If

            ' Here InputRatio becomes calcSubInputRaito when maxRateOfinput reached
            ' calcSubCapaRaito; otherwise it becomes the lower of InputRatio and
            ' calcSubInputRaito. This check does not require calcSubCapaRaito > 0 as the capacity
            ' cap does.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
                Dim limitInputRatio As Decimal = .InputRatio
                If maxRateOfinput >= calcSubCapaRaito Then
                    limitInputRatio = calcSubInputRaito
                End If
                If limitInputRatio <= calcSubInputRaito Then
                    .InputRatio = limitInputRatio
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            ' COP is rated capacity times the capacity ratio before revision, divided by base
            ' outside input times InputRatio.
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub


#End Region

#Region "Asia7c2WAY系の計算"

    ''' <summary>
    ''' Returns True on every path. Above 100 percent, this series gives no result and zeroes the
    ''' ratios and COP.
    ''' </summary>
    Private Function Calculation_Asia7c2way() As Boolean
        Dim saveDBOut As Decimal
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 Then
            _inputRatio = 0
            _capacityRatio = 0
            _COP = 0
            _reviceInputRatio = 0
            Return True
        End If

        ' Stored as a fraction, e.g. 80 becomes 0.8.
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        _forCalcCapacityRatio /= 100

        '室外0ｷﾛﾜｰｸ用室外機固有結果インスタンス生成
        For Each item As PACOutdoorUnit In _parent.OutdoorUnits
            ' Each result gets its own row per unit, all pointing at the same unit. Rows follow
            ' OutdoorUnits order, so index 0 is the first unit.
            Dim outdoorRow As PACResultOutdoorUnit = New PACResultOutdoorUnit
            outdoorRow.OutdoorUnit = item
            _resultBase1.OutdoorUnitResults.Add(outdoorRow)
            outdoorRow = New PACResultOutdoorUnit
            outdoorRow.OutdoorUnit = item
            _resultBase2.OutdoorUnitResults.Add(outdoorRow)
            outdoorRow = New PACResultOutdoorUnit
            outdoorRow.OutdoorUnit = item
            _result.OutdoorUnitResults.Add(outdoorRow)
        Next

        '室内機Qi設定
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Example: inside wet bulb 16 against a default of 19 gives 12/15 = 0.8.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        CalculationST_Asia7c2way()

        ' At exactly rated conditions, ratios are 1 and figures come from _resultBase1. Only the
        ' base2 airflow and fan speeds are computed.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB And _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _inputRatio = 1
            _capacityRatio = 1

            _result.LowPressureSaturationTemperature_Recalculation = _resultBase1.LowPressureSaturationTemperature
            _result.HighPressureSaturationTemperature_Recalculation = _resultBase1.HighPressureSaturationTemperature
            _result.HighPressure = _resultBase1.HighPressure
            _result.CapacityRatio = _capacityRatio

            '外気流量計算
            _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            _resultBase2.OutsideVolumeWindQuantity = 0
            For Each row As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
                row.VolumeWindQuantity = Formula_VolumeWindQuantity(row.OutdoorUnit.CoolFanRPM, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                _resultBase2.OutsideVolumeWindQuantity += row.VolumeWindQuantity
            Next
            If _resultBase2.AirRatioCapacity <> 0 Then
                _resultBase2.OutsideMassQuantity = CDec(_resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity)
            End If
            '16KW●起動時の優先順位修正 Asia7C2-WAYファンR.P.Mの丸め	Date 2011/11/18----------------------------
            For Each row As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
                ' The mass flow factor cancels, so wind quantity equals volume flow. The derived
                ' fan speed is capped at the unit's rated CoolFanRPM.
                row.WindQuantity = (row.VolumeWindQuantity * _resultBase2.OutsideMassQuantity) / _resultBase2.OutsideMassQuantity
                row.FanRPM = Formula_FanRPM(row.WindQuantity, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                If row.FanRPM > row.OutdoorUnit.CoolFanRPM Then row.FanRPM = row.OutdoorUnit.CoolFanRPM
            Next
            '16KW●起動時の優先順位修正 Asia7C2-WAYファンR.P.Mの丸め	Date 2011/11/18----------------------------

            _result.OutdoorUnitResults(0).FanRPM = _resultBase2.OutdoorUnitResults(0).FanRPM

            ' All three corrected input ratios are 1, and the input correction routine is not run
            ' on this path.
            _result.InputRatio_Correct1 = _inputRatio
            _result.InputRatio_Correct2 = _inputRatio
            _result.InputRatio_Correct3 = _inputRatio
            _result.COP = _resultBase1.COP
            _COP = _result.COP


            Return True
        End If

        ' saveDBOut holds the inside wet bulb. When it differs from the default, the preparation
        ' steps first run at the default, then again at the actual value. _parent is changed in
        ' place, so the restore must come before the second run.
        saveDBOut = _parent.InsideTemperature.CoolWB
        If saveDBOut <> _defaultInsideTemperature.CoolWB Then
            _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB

            CalculationPreparation_Asia7c2way()
            CalculationOutsideTemperature35_Asia7c2way()

        End If
        _parent.InsideTemperature.CoolWB = saveDBOut

        CalculationPreparation_Asia7c2way()
        CalculationOutsideTemperature35_Asia7c2way()


        ' At the default outside dry bulb, the _resultBase2 figures are the answer and the final
        ' step is skipped. Fan speeds and input correction are still computed.
        If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            _result.HighPressure = _resultBase2.HighPressure
            _result.CapacityRatio = _capacityRatio


            '外気流量計算
            _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            _resultBase2.OutsideVolumeWindQuantity = 0
            For Each row As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
                row.VolumeWindQuantity = Formula_VolumeWindQuantity(row.OutdoorUnit.CoolFanRPM, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                _resultBase2.OutsideVolumeWindQuantity += row.VolumeWindQuantity
            Next
            If _resultBase2.AirRatioCapacity <> 0 Then
                _resultBase2.OutsideMassQuantity = CDec(_resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity)
            End If
            '16KW●起動時の優先順位修正 Asia7C2-WAYファンR.P.Mの丸め	Date 2011/11/18----------------------------
            For Each row As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
                row.WindQuantity = (row.VolumeWindQuantity * _resultBase2.OutsideMassQuantity) / _resultBase2.OutsideMassQuantity
                row.FanRPM = Formula_FanRPM(row.WindQuantity, row.OutdoorUnit.CoolFanCount, row.OutdoorUnit.HorsePower, _parent.CalculationMode)
                If row.FanRPM > row.OutdoorUnit.CoolFanRPM Then row.FanRPM = row.OutdoorUnit.CoolFanRPM
            Next
            '16KW●起動時の優先順位修正 Asia7C2-WAYファンR.P.Mの丸め	Date 2011/11/18----------------------------

            _result.OutdoorUnitResults(0).FanRPM = _resultBase2.OutdoorUnitResults(0).FanRPM

            _result.COP = _COP
            CalcReviceInputRatio_Asia7c2way()
            Return True
        End If

        ' Otherwise the final step's InputRatio, CapacityRatio and COP become the fields, and the
        ' input ratio is then corrected.
        CalculationFinal_Asia7c2way()
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        CalcReviceInputRatio_Asia7c2way()
        Return True
    End Function

    ''' <summary>
    ''' Writes three stages of correction into InputRatio_Correct1 to 3. At exactly 100 percent, all
    ''' three equal _inputRatio.
    ''' </summary>
    Private Sub CalcReviceInputRatio_Asia7c2way()
        Dim cal_a As Decimal = _inputRatio
        Dim cal_winput As Decimal = _inputRatio
        Dim cal_inputRatio As Decimal = _inputRatio
        Dim IsUnderSingle As Boolean = False

        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits <> 100 Then
            ' Cubic correction computed in Double; an input ratio of 1 gives about 1.0002.
            cal_a = CDec(0.1186219205 * (_inputRatio ^ 3) - 0.4140193152 * (_inputRatio ^ 2) + 1.3847539233D * _inputRatio - 0.0891683585)
            cal_inputRatio = cal_a

            ' Above 30, the factor is linear in outside dry bulb, e.g. 32 gives about 0.97776. At
            ' or below 30, the constant equals that line's value at 30, so the two branches meet.
            If _parent.OutsideTemperature.CoolDB < _defaultOutsideTemperature.CoolDB Then
                If _parent.OutsideTemperature.CoolDB > 30 Then
                    cal_inputRatio = (0.0074130672D * _parent.OutsideTemperature.CoolDB + 0.7405426496D) * cal_a
                Else
                    cal_inputRatio = 0.962934664228612D * cal_a
                End If
            End If

            ' For HE mode, IsUnderSingle is set by one unit that is not 16 HP or by two units
            ' totalling 20 HP or less; three or more units leave it False. For SS mode, it is set
            ' by one unit under 16 HP; other modes leave it False.
            Select Case _parent.CalculationMode
                Case PACCalculation.PACCalculationModeKeys.Asia7c2wayHE
                    Select Case True
                        Case _parent.OutdoorUnits.Count = 1
                            If _parent.OutdoorUnits(0).HorsePower <> 16 Then IsUnderSingle = True
                        Case _parent.OutdoorUnits.Count = 2
                            Dim hpTotal As Integer = 0
                            For Each row As PACOutdoorUnit In _parent.OutdoorUnits
                                hpTotal = CInt(hpTotal + row.HorsePower)
                            Next
                            If hpTotal <= 20 Then IsUnderSingle = True
                    End Select
                Case PACCalculation.PACCalculationModeKeys.Asia7c2waySS
                    If _parent.OutdoorUnits.Count = 1 AndAlso _parent.OutdoorUnits(0).HorsePower < 16 Then IsUnderSingle = True
            End Select

            ' The quadratic's coefficients sum to 1, so 1 stays 1, while 0.5 gives about 0.4904.
            If IsUnderSingle = True Then
                cal_winput = cal_inputRatio
            Else
                cal_winput = CDec(0.0384831427 * (cal_inputRatio ^ 2) + 0.9615168573D * cal_inputRatio)
            End If


        End If
        _result.InputRatio_Correct1 = cal_a
        _result.InputRatio_Correct2 = cal_inputRatio
        _result.InputRatio_Correct3 = cal_winput
    End Sub

#End Region

#End Region

End Class
